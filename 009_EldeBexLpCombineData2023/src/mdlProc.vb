' Carries table data from one database into another and supplies the helpers around that: path and
' string utilities, conversions that tolerate null input, file copying and dated backups, XML
' settings, grid border drawing and shortcut creation. Table data moves through CopyTable or
' CopyTableCriInd, then MakeLinkTable, which attaches the source table to the target as
' LinkHikitugi, then a private GetFieldList that pairs the two tables' columns, and finally
' delete-then-insert SQL inside one transaction on the target. The version helpers compare a
' "major,minor,revision" value held in each database's Version table. HikitugiUserDataBefore must
' run before a target table is refreshed and HikitugiUserDataAfter afterwards, because the second
' reads and then drops the copy the first creates. Most routines trap errors with On Error Resume
' Next and return a default instead of raising.
Imports System.IO
Imports System.Xml

Module mdlProc

    ''' <summary>
    ''' Tries %SystemRoot%, then %windir%, then the parent of the system folder.
    ''' ExpandEnvironmentVariables returns an unknown variable's text unchanged, which is why each
    ''' result is compared with its own token. Example: a system folder of C:\Windows\System32 gives
    ''' C:\Windows, returned as C:\Windows\.
    ''' </summary>
    Friend Function GetPathWindows() As String
        Const sSYS1 As String = "%SystemRoot%"
        Const sSYS2 As String = "%windir%"
        On Error Resume Next
        Dim sRet As String
        sRet = System.Environment.ExpandEnvironmentVariables(sSYS1)
        If sRet.Length = 0 OrElse sRet = sSYS1 Then
            sRet = System.Environment.ExpandEnvironmentVariables(sSYS2)
            If sRet.Length = 0 OrElse sRet = sSYS2 Then
                sRet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
                ' Cuts at the last backslash, so the result is the folder that holds the system
                ' directory.
                sRet = sRet.Substring(0, sRet.LastIndexOf("\"))
            End If
        End If
        If Err.Number Then
            Err.Clear()
        End If
        Return AddYenMark(sRet)
    End Function

    ''' <summary>
    ''' Returns the system folder with a trailing separator; ToRealPath uses it for $(WinSysPath).
    ''' </summary>
    Friend Function GetPathWindowsSys() As String
        On Error Resume Next
        Dim sRet As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
        If Err.Number Then
            Err.Clear()
        End If
        Return AddYenMark(sRet)
    End Function

    ''' <summary>
    ''' Trims trailing spaces, then appends a backslash unless the path already ends in "\" or "/".
    ''' Example: "C:\tmp " gives "C:\tmp\" and "D:/x/" stays as it is; Nothing or an empty string
    ''' gives "", so a lone separator is never produced.
    ''' </summary>
    Friend Function AddYenMark(ByVal sPath As String) As String
        On Error Resume Next


        'Preset
        sPath = RTrim(ThatsNull(sPath))


        'Substance
        AddYenMark = sPath
        ' The length test keeps an empty path empty, which lets callers such as
        ' GetPathCommonApplicationData detect a missing folder by its length.
        If sPath.Length > 0 Then
            If Right(sPath, 1) = "\" Or Right(sPath, 1) = "/" Then
                AddYenMark = sPath
            Else
                AddYenMark = sPath & "\"
            End If
        End If


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function


    ''' <summary>
    ''' Inverse of AddYenMark: trims trailing spaces and removes exactly one trailing "\" or "/".
    ''' Example: "C:\tmp\" gives "C:\tmp", while "C:\tmp\\" gives "C:\tmp\" because only the last
    ''' character is checked.
    ''' </summary>
    Friend Function DeleteYenMark(ByVal sPath As String) As String
        On Error Resume Next


        'Preset
        sPath = RTrim(ThatsNull(sPath))


        'Substance
        DeleteYenMark = sPath
        If sPath.Length > 0 Then
            If Right(sPath, 1) = "\" Or Right(sPath, 1) = "/" Then
                DeleteYenMark = Left(sPath, Len(sPath) - 1)
            Else
                DeleteYenMark = sPath
            End If
        End If


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Turns Nothing and DBNull into "" and anything else into its ToString text; if ToString
    ''' throws, the result is "". Callers can therefore use .Length on the result without a null
    ''' check.
    ''' </summary>
    Friend Function ThatsNull(ByVal vValue As Object) As String
        Try
            If vValue Is Nothing OrElse IsDBNull(vValue) Then
                ThatsNull = ""
            Else
                ThatsNull = vValue.ToString
            End If
        Catch
            ThatsNull = ""
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Returns the value as Decimal when IsNumeric accepts it, else 0; a value that passes
    ''' IsNumeric but does not fit in Decimal also ends in the Catch and gives 0.
    ''' </summary>
    Friend Function ThatsNullNum(ByVal vValue As Object) As Decimal
        ThatsNullNum = 0
        Try
            If Not IsNumeric(vValue) Then
                ThatsNullNum = 0
            Else
                ThatsNullNum = CDec(vValue)
            End If
        Catch
            ThatsNullNum = 0
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Int rounds down rather than to the nearest whole number, so "3.7" gives 3 and "-3.7" gives
    ''' -4; non-numeric input and values outside Integer range give 0.
    ''' </summary>
    Friend Function ThatsNullInt(ByVal vValue As Object) As Integer
        ThatsNullInt = 0
        Try
            If Not IsNumeric(vValue) Then
                ThatsNullInt = 0
            Else
                ThatsNullInt = Int(vValue)
            End If
        Catch
            ThatsNullInt = 0
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Nothing and DBNull give bInitValue, and a real Boolean is returned as it is. The strings
    ''' "true" and "false" are matched in any case after upper-casing. Anything else goes through
    ''' CBool, so "1" gives True, while text such as "yes" makes CBool throw and falls back to
    ''' bInitValue.
    ''' </summary>
    Friend Function ThatsNullBln(ByVal vValue As Object, Optional ByVal bInitValue As Boolean = False) As Boolean
        Try
            If vValue Is Nothing Then
                ThatsNullBln = bInitValue
            ElseIf IsDBNull(vValue) Then
                ThatsNullBln = bInitValue
            ElseIf vValue.GetType Is System.Type.GetType("System.Boolean") Then
                ThatsNullBln = CBool(vValue)
            ElseIf ThatsNull(vValue).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = "TRUE" Then
                ThatsNullBln = True
            ElseIf ThatsNull(vValue).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = "FALSE" Then
                ThatsNullBln = False
            Else
                ThatsNullBln = CBool(vValue)
            End If
        Catch
            ThatsNullBln = bInitValue
            Err.Clear()
        End Try
    End Function

    Friend Function FormatVersion(ByVal sVersion As String) As Integer
        Dim sTempVer As String
        Dim sTemp As String
        Dim sSokuti As String = ""
        Dim i As Integer
        Dim n As Integer
        Dim ArrVer(3) As Integer

        On Error Resume Next
        i = 0
        For n = 1 To Len(sVersion)
            sTemp = Mid(sVersion, n, 1)
            Select Case sTemp
                Case "0" To "9"
                    sSokuti &= sTemp
                Case ".", ","
                    ' An empty part, as in "1..3", leaves its slot at 0 but still advances i, so
                    ' "1..3" gives 1000300.
                    If sSokuti.Length > 0 Then
                        ArrVer(i) = sSokuti
                    End If
                    sSokuti = ""
                    i += 1
                Case ";"
                    Exit For
            End Select
        Next
        ' The last part has no separator after it, so it is stored here, after the loop.
        If sSokuti.Length > 0 Then
            ArrVer(i) = sSokuti
        End If
        sTempVer = Format(ArrVer(0), "0000") & Format(ArrVer(1), "00") & Format(ArrVer(2), "00") & Format(ArrVer(3), "00")
        FormatVersion = CInt(sTempVer)

        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Returns the directory part of a path without its trailing separator by scanning backward for
    ''' the last "\" or "/". Example: "C:\dir\file.txt" gives "C:\dir".
    ''' </summary>
    Friend Function GetFilePath(ByRef sFileName As String) As String
        On Error Resume Next


        'Variables
        Dim i As Integer
        Dim sChar As String
        Dim n As Integer


        'Substance
        n = Len(sFileName)
        For i = n To 1 Step -1
            sChar = Mid(sFileName, i, 1)
            If sChar = "\" Or sChar = "/" Then
                Exit For
            End If
        Next i
        ' When no separator is found the loop ends with i = 0, and the input comes back unchanged.
        ' i = 3 is a drive root such as "C:\file.txt"; there the separator is kept to give "C:\".
        Select Case i
            Case Is < 1
                'Can not specify, so original:
                GetFilePath = sFileName
            Case 3
                'C:\ The top level is an exception.
                GetFilePath = Left(sFileName, i)
            Case Else
                GetFilePath = Left(sFileName, i - 1)
        End Select


        'Error
        If Err.Number Then
            Err.Clear()
        End If

    End Function


    ''' <summary>
    ''' Returns everything after the last "\" or "/", or the whole input when there is none.
    ''' Example: "C:\dir\a.txt" gives "a.txt", and "C:\dir\" gives "".
    ''' </summary>
    Friend Function GetFileName(ByRef sFileName As String) As String
        On Error Resume Next


        'Variables
        Dim i As Integer
        Dim sChar As String
        Dim n As Integer


        'Substance
        n = Len(sFileName)
        For i = n To 1 Step -1
            sChar = Mid(sFileName, i, 1)
            If sChar = "\" Or sChar = "/" Then
                Exit For
            End If
        Next i
        Select Case i
            Case Is < 1
                GetFileName = sFileName
            Case Else
                GetFileName = Right(sFileName, Len(sFileName) - i)
        End Select


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function


    ''' <summary>
    ''' Replaces the files in sSakiFileFullDir with the files in sMotoFileFullName's folder that
    ''' match its file-name part. That part is passed to Directory.GetFiles as a search pattern, so
    ''' a name such as "*.dll" copies every match. With bSubDir set, each source subfolder is
    ''' handled the same way into a subfolder of the same name by recursion. Errors are passed over
    ''' until the end, where one message box shows the most recent one.
    ''' </summary>
    Friend Sub MultiFileCopy(ByVal sMotoFileFullName As String, ByVal sSakiFileFullDir As String, ByVal bSubDir As Boolean, Optional ByVal bShowMessage As Boolean = True)

        'Dir is The trailing "\" can also be specified.
        On Error Resume Next


        'Variables
        Dim i As Integer
        Dim nUpper As Integer
        Dim sFiles() As String
        Dim sMotoFileSubDirs() As String
        Dim sSakiFileSubDirs() As String
        Dim sMotoPath As String
        Dim sMotoFileName As String


        'Variables for the storage destination
        If Not Directory.Exists(sSakiFileFullDir) Then
            Directory.CreateDirectory(sSakiFileFullDir)
        End If


        'Substance
        sMotoPath = GetFilePath(sMotoFileFullName)
        sMotoPath = AddYenMark(sMotoPath)
        sMotoFileName = GetFileName(sMotoFileFullName)


        'Preset
        ReDim sMotoFileSubDirs(0)
        ReDim sSakiFileSubDirs(0)


        'Deleting Previous Files
        nUpper = 0
        sFiles = Directory.GetFiles(sSakiFileFullDir)
        If Not sFiles Is Nothing Then
            For i = 0 To sFiles.GetUpperBound(0)
                If sFiles(i) <> "." And sFiles(i) <> ".." Then
                    If Directory.Exists(sFiles(i)) Then

                    Else
                        File.Delete(sFiles(i))
                    End If
                End If
            Next i
            Erase sFiles
        End If

        'File Copy
        sFiles = Directory.GetFiles(sMotoPath, sMotoFileName)
        If Not sFiles Is Nothing Then
            For i = 0 To sFiles.GetUpperBound(0)
                Dim sDummy As String
                sDummy = GetFileName(sFiles(i))
                ' File names are appended directly to sSakiFileFullDir, so that path is expected
                ' to end with a separator; the recursive calls below pass subfolders that already
                ' end with one.
                If Not Directory.Exists(sSakiFileFullDir & sDummy) Then
                    If bShowMessage = True Then
                        ' The label text ends with Japanese for "installing..."; Refresh repaints
                        ' the form so the label updates before the copy blocks.
                        frmCombine3.ProgressLabel.Text = sFiles(i) & "をインストール中..."
                        frmCombine3.Refresh()
                    End If
                    File.Copy(sMotoPath & sDummy, sSakiFileFullDir & sDummy, True)
                End If
            Next i
        End If
        Erase sFiles

        ' Subfolder pairs are collected first and recursed into after the loop. Each array keeps
        ' one empty slot at its end, which is why the recursion loop stops at UBound - 1.
        If bSubDir = True Then
            'When specified:
            '        Then copy the subdirectory of the previous.
            '        To "multi-file copy"
            '        Additional copy of the sub-directory
            '        And call this procedure recursively.
            sFiles = Directory.GetDirectories(sMotoPath)
            If Not sFiles Is Nothing Then
                For i = 0 To sFiles.GetUpperBound(0)
                    Dim sDummy As String
                    sDummy = GetFileName(sFiles(i))
                    If Not Directory.Exists(sSakiFileFullDir & sFiles(i)) Then
                        ' Example: a source of "C:\src\*.dll" with a subfolder C:\src\bin and a
                        ' destination of "D:\dst\" give the pair "C:\src\bin\*.dll" and
                        ' "D:\dst\bin\".
                        sMotoFileSubDirs(nUpper) = sMotoPath & AddYenMark(sDummy) & sMotoFileName
                        sSakiFileSubDirs(nUpper) = sSakiFileFullDir & AddYenMark(sDummy)
                        ReDim Preserve sMotoFileSubDirs(nUpper + 1)
                        ReDim Preserve sSakiFileSubDirs(nUpper + 1)
                        nUpper = nUpper + 1
                    End If
                Next i
            End If
            Erase sFiles

            'In excess of the folder, copy the missing files.
            For i = 0 To UBound(sMotoFileSubDirs) - 1
                MultiFileCopy(sMotoFileSubDirs(i), sSakiFileSubDirs(i), bSubDir, bShowMessage)
            Next i
        End If
        Erase sMotoFileSubDirs
        Erase sSakiFileSubDirs

        'Error
        If Err.Number Then
            MsgBox(Err.Description, , "エラーメッセージ")
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Deletes every file under sSakiFileFullDir, descending into each subfolder; the folders
    ''' themselves are left in place and only files are removed. A missing folder jumps straight to
    ''' the end without any message.
    ''' </summary>
    Friend Sub MultiRmDir(ByVal sSakiFileFullDir As String)
        'Dir is The trailing "\" can also be specified.

        On Error Resume Next


        'Variables
        Dim i As Integer
        Dim sFiles() As String
        Dim sSubDirs() As String
        Dim nUpper As Integer


        'Preset
        ReDim sSubDirs(0)


        'Substance
        If Not Directory.Exists(sSakiFileFullDir) Then
            GoTo MULTIRMDIR_EXIT1
        End If

        ' Subfolders are gathered before this folder's files are deleted and recursed into
        ' afterwards. As in MultiFileCopy, the array has a spare last slot, so the recursion stops
        ' at UBound - 1.
        nUpper = 0
        ReDim sSubDirs(nUpper)
        sFiles = Directory.GetDirectories(sSakiFileFullDir)
        For i = 0 To sFiles.GetUpperBound(0)
            If Directory.Exists(sFiles(i)) Then
                sSubDirs(nUpper) = AddYenMark(sFiles(i))
                ReDim Preserve sSubDirs(nUpper + 1)
                nUpper = nUpper + 1
            End If
        Next i
        Erase sFiles

        'Delete No Longer Existing Files
        sFiles = Directory.GetFiles(sSakiFileFullDir)
        For i = 0 To sFiles.GetUpperBound(0)
            If File.Exists(sFiles(i)) Then
                File.Delete(sFiles(i))
            End If
        Next i
        Erase sFiles

        'Delete sub-folder
        For i = 0 To UBound(sSubDirs) - 1
            MultiRmDir(sSubDirs(i))
        Next i

        Erase sSubDirs


        'Error
        If Err.Number Then
            MsgBox(Err.Description, , "エラーメッセージ")
            Err.Clear()
        End If
MULTIRMDIR_EXIT1:
    End Sub

    ''' <summary>
    ''' Replaces every occurrence of s2 in s1 with s3 and returns the result; s3 may be "" to delete
    ''' the matches. Example: s1 "a-b-c", s2 "-" and s3 "+" give "a+b+c". s1 itself is not modified,
    ''' even though it is passed ByRef.
    ''' </summary>
    Friend Function GS_Tikan(ByRef s1 As String, ByRef s2 As String, ByRef s3 As String) As String
        'Target String S1
        'Target Before String S2
        'Based on the replacement string s3 (including for changing to NULL string)


        'Variables
        Dim kakikae_sakihead As String 'The head portion of the string will change.
        Dim kakikaeato As String       'Portion of the back of the string is changed.
        Dim s1dummy As String
        Dim loc As Integer


        'Preset
        s1dummy = s1


        'Substance
        loc = InStr(1, s1, s2)
        Do Until loc = 0
            ' loc is 1-based: the head is the text before the match, and the tail is what follows
            ' the Len(s2) matched characters.
            kakikae_sakihead = Left(s1dummy, loc - 1)
            kakikaeato = Right(s1dummy, Len(s1dummy) - loc - Len(s2) + 1)
            s1dummy = kakikae_sakihead & s3 & kakikaeato
            ' Searching resumes after the inserted text, not at its start.
            loc = InStr(loc + Len(s3), s1dummy, s2)
        Loop
        GS_Tikan = s1dummy
    End Function


    ''' <summary>
    ''' Splits a command line into arguments. Without any double quote it is a plain split on single
    ''' spaces, so two spaces in a row give an empty element. With quotes, each odd-numbered quote
    ''' starts a new element, spaces are kept only between a quote pair, and other characters
    ''' outside quotes are appended to the current element. Any error returns Nothing.
    ''' </summary>
    Friend Function GS_CommandArray(ByRef sCommand As String) As String()
        On Error GoTo LINE_2


        'Variables
        Dim sChar As String
        Dim i, nLen As Integer
        Dim nP As Integer        'The position of the sArray
        Dim nDQuote As Integer
        Dim sArray(0) As String


        'Substance

        If InStr(sCommand, Chr(34), vbBinaryCompare) = 0 Then
            sArray = Split(sCommand, " ", , vbBinaryCompare)
            Return sArray
        End If


        'Preset
        nP = -1

        nLen = Len(sCommand)
        For i = 1 To nLen
            sChar = Mid(sCommand, i, 1)

            Select Case sChar
                ' Example: "C:\a b\x.exe" "y z" (each part in quotes) gives two elements, C:\a
                ' b\x.exe and y z; the space between the pairs is dropped because the quote count
                ' is even there.
                Case """"
                    nDQuote = nDQuote + 1

                    '-- 奇数番目の'"'は開始または終端とみなす。
                    If (nDQuote Mod 2) = 1 Then
                        '-- 位置をひとつ進めると同時に、配列の要素をひとつ増やす
                        nP = nP + 1
                        ReDim Preserve sArray(nP)
                    End If
                Case " "
                    If (nDQuote Mod 2) = 1 Then
                        sArray(nP) = sArray(nP) & sChar
                    End If
                Case Else
                    sArray(nP) = sArray(nP) & sChar
            End Select
        Next
        GS_CommandArray = sArray
        Exit Function


LINE_2:
        'Error
        Err.Clear()
    End Function

    ''' <summary>
    ''' Creates sLinkPath\sLinkName.lnk pointing at sExePath through the late-bound WScript.Shell
    ''' COM object, using the exe's first icon (index 0). Under On Error Resume Next, a failed
    ''' CreateObject leaves cShell as Nothing, which routes control to MakeShortCut2.
    ''' </summary>
    Friend Sub MakeShortCut(ByVal sExePath As String, ByVal sLinkPath As String, ByVal sLinkName As String)

        On Error Resume Next


        'Variables
        Dim cShell As Object
        Dim cShortcut As Object


        'Substance
        cShell = CreateObject("WScript.Shell")
        If Not cShell Is Nothing Then
            ' AddYenMark ensures exactly one separator between the folder and the shortcut name.
            cShortcut = cShell.CreateShortcut(AddYenMark(sLinkPath) & sLinkName & ".lnk")
            cShortcut.TargetPath = sExePath
            cShortcut.IconLocation = sExePath & ",0"
            cShortcut.Save()
            cShortcut = Nothing
            cShell = Nothing
        Else
            MakeShortCut2(sExePath, sLinkPath, sLinkName)
        End If


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Friend Sub MakeShortCut2(ByVal sExePath As String, ByVal sLinkPath As String, ByVal sLinkName As String)

    End Sub

    ''' <summary>
    ''' The returned text is "L", then GetPNumString's result, then a fixed suffix.
    ''' </summary>
    Friend Function GetLongP() As String
        Dim s As String


        On Error Resume Next


        'Substance
        s = "abcdefgh"
        s = GetPNumString(s)
        s = CStr("L" & s & "<LONG_PASSWORD_SUFFIX>")


        'Error
        If Err.Number Then
            Err.Clear()
        End If
        Return s
    End Function

    ''' <summary>
    ''' Built the same way as GetLongP, with a different fixed suffix.
    ''' </summary>
    Friend Function GetShortP() As String
        Dim s As String


        On Error Resume Next


        'Substance
        s = "abcde"
        s = GetPNumString(s)
        s = CStr("L" & s & "<SHORT_PASSWORD_SUFFIX>")


        'Error
        If Err.Number Then
            Err.Clear()
        End If
        Return s
    End Function

    ''' <summary>
    ''' Builds two comma-separated lists naming the dt1 columns that have a partner in dt2 by
    ''' caption, compared case-insensitively, with the first partner in dt2 taken. If every dt1
    ''' column matches at the same position, list 1 becomes "*", and list 2 does too when both
    ''' tables have the same column count. Any error gives "*" for both.
    ''' </summary>
    Private Sub GetFieldList(ByVal dt1 As DataTable, ByVal dt2 As DataTable, ByRef spFieldList1 As String, ByRef spFieldList2 As String)
        On Error GoTo GETFIELDLIST_ERROR1

        Dim i, j As Integer
        Dim same As Integer


        'Substance
        spFieldList1 = ""
        spFieldList2 = ""
        'normal
        For i = 0 To dt1.Columns.Count - 1
            '重複筆所をカットする処理
            For j = 0 To dt2.Columns.Count - 1
                If UCase(dt1.Columns(i).Caption) = UCase(dt2.Columns(j).Caption) Then
                    Exit For
                Else
                    '先方に+1 がついている場合
                    If UCase(dt1.Columns(i).Caption) = UCase(dt2.Columns(j).Caption) & "1" And Right(dt1.Columns(i).Caption, 1) <> "1" Then
                        Exit For
                    Else
                        '自分に+1 がついている場合
                        If UCase(dt1.Columns(i).Caption) & "1" = UCase(dt2.Columns(j).Caption) And Right(dt2.Columns(j).Caption, 1) <> "1" Then
                            Exit For
                        End If
                    End If
                End If
            Next
            ' The inner loop leaves j equal to dt2.Columns.Count when nothing matched, so a j
            ' inside the range means a partner was found at j.
            If j <= dt2.Columns.Count - 1 Then
                '同名と見做してヨシ。
                If i = j Then
                    same = same + 1
                End If
                If Len(spFieldList1) = 0 Then
                    spFieldList1 = dt1.Columns(i).Caption
                Else
                    spFieldList1 = spFieldList1 & "," & dt1.Columns(i).Caption
                End If
                If Len(spFieldList2) = 0 Then
                    spFieldList2 = dt2.Columns(j).Caption
                Else
                    spFieldList2 = spFieldList2 & "," & dt2.Columns(j).Caption
                End If
            End If
        Next
        ' same grows only for matches at equal positions, so reordered columns never produce "*".
        If same = dt1.Columns.Count Then
            spFieldList1 = "*"
            If dt1.Columns.Count = dt2.Columns.Count Then
                spFieldList2 = "*"
            End If
        End If
        Exit Sub

GETFIELDLIST_ERROR1:
        '重複筆所をカットする処理、から全部通過してきたので
        spFieldList1 = "*"
        spFieldList2 = "*"
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Prefixes each occurrence of every comma-separated key in sWhere with sTable and a period,
    ''' unless the occurrence already follows "." or "!". Example: sWhere "WHERE Code=1", sTable
    ''' "LinkHikitugi" and sKey "Code" give "WHERE LinkHikitugi.Code=1". Any error returns sWhere
    ''' unchanged.
    ''' </summary>
    Friend Function MS_WhereNormalize(ByRef sWhere As String, ByRef sTable As String, ByRef sKey As String) As String
        ' sWhere内の各キーフィールド(複合キー対応)について、
        ' ピリオド、エクスクラメーションマークの後でないすべての出現に、
        ' sTable+ピリオドを加算する。

        '処理手順
        'Buf　　←sWhere
        'For i←0 to キーフィールドの個数 - 1
        '　Loc←InStr(Buf, キーフィールド(i))
        '　While Loc＞0
        '　　Buf内の、Loc-1に挿入「sTable+ピリオド」
        '　　Loc←InStr(Loc, Buf, キーフィールド(i))
        '　End While
        'Next
        '　戻り値　＝　Buf

        On Error GoTo MS_WHERENORMALIZE_ERROR1
        Dim Buf As String
        'Variables
        Dim Loc As Integer
        Dim Keys() As String
        Dim i As Integer

        'Substance
        Buf = sWhere
        Keys = Split(sKey, ",")
        For i = 0 To UBound(Keys)
            Loc = InStr(Buf, Keys(i))
            While Loc > 0
                '前に来てるの、ピリオド、!は問題にしない
                Dim sPrevChar As String = Mid(Buf, Loc - 1, 1)
                If sPrevChar = "." Or sPrevChar = "!" Then
                    'OK
                    Loc = Loc + 1
                Else
                    Buf = Left(Buf, Loc - 1) + sTable + "." + Right(Buf, Len(Buf) - Loc + 1)
                    ' After an insert the key has moved right by Len(sTable + "."), and the extra
                    ' 1 starts the next search one character past the key's new start, so the same
                    ' key is not found again. Example: in "WHERE Code=1", Loc goes from 7 to 21,
                    ' just past the "C" that now sits at 20.
                    Loc = Loc + Len(sTable + ".") + 1
                End If
                Loc = InStr(Loc, Buf, Keys(i))
            End While
        Next

        MS_WhereNormalize = Buf

        Exit Function
MS_WHERENORMALIZE_ERROR1:
        MS_WhereNormalize = sWhere
        Err.Clear()
    End Function

    ''' <summary>
    ''' Expands $(AppPath), $(WinPath) and $(WinSysPath) to gsAppPath, the Windows folder and the
    ''' system folder. Each is inserted without its trailing separator, so a following "\" in the
    ''' template is not doubled, and the result always gets a trailing separator. Example: with
    ''' gsAppPath "C:\App\", "$(AppPath)\Data" gives "C:\App\Data\".
    ''' </summary>
    Friend Function ToRealPath(ByRef sFancyPath As String) As String

        'AppPath as of fancy path By replacing the Windows directory
        '  The return value is the Real_Path.


        On Error Resume Next


        'Variables
        Dim sTemp As String


        'Substance
        sTemp = sFancyPath

        'Main Application Directory
        sTemp = GS_Tikan(sTemp, "$(AppPath)", DeleteYenMark(gsAppPath))

        'Windows directory
        sTemp = GS_Tikan(sTemp, "$(WinPath)", DeleteYenMark(GetPathWindows))

        'Windows System Directory
        sTemp = GS_Tikan(sTemp, "$(WinSysPath)", DeleteYenMark(GetPathWindowsSys))

        ToRealPath = AddYenMark(sTemp)


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Calls gclsHandleDao.CloneTable with both connection paths and the table name, then CopyTable
    ''' with an empty where and key. If the source table has rows, that clears every row of the
    ''' target table and inserts all source rows.
    ''' </summary>
    Friend Sub MakeTableAndCopy(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase, ByVal sTableName As String)
        On Error Resume Next
        'テーブルの複製
        gclsHandleDao.CloneTable(clsDbSource.ConnectionPath, clsDbTarget.ConnectionPath, sTableName, sTableName)
        'テーブルの中身複製
        CopyTable(clsDbSource, clsDbTarget, sTableName, "", "")

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Passes "source,target" as one string because CopyTable splits a comma in its table argument
    ''' into the source and target names.
    ''' </summary>
    Friend Sub MakeTableAndCopy2(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase, ByVal sSourceTableName As String, ByVal sTargetTableName As String)
        On Error Resume Next
        'テーブルの複製
        gclsHandleDao.CloneTable(clsDbSource.ConnectionPath, clsDbTarget.ConnectionPath, sSourceTableName, sTargetTableName)
        'テーブルの中身複製
        CopyTable(clsDbSource, clsDbTarget, sSourceTableName & "," & sTargetTableName, "", "")

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Makes target table sTables(1) receive the rows of source table sTables(0) that match sWhere,
    ''' inside one transaction on the target. The source table is linked into the target as
    ''' LinkHikitugi, matching target rows are deleted, and the linked rows are inserted. sKey names
    ''' one key column or several joined by ",". sWhere is ByRef, so the "WHERE " prefix added below
    ''' is also seen by the caller.
    ''' </summary>
    Friend Sub CopyTable(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase, ByRef sTable As String, ByRef sWhere As String, ByRef sKey As String)
        'Rev.10にて追加、条件にて、レコードの削除ができる
        'Rev.9:
        '先方(Source)及び自分(Target)の双方が存在しないテーブル名をCopyTable
        'を呼ぶと、エラーメッセージが表示されるので、処理を見直した。アプリ
        'ケーション・エラーでそのままプログラムが強制終了してしまう。
        '本来、読み込み前処理にて先方にしか存在しないテーブルが発見した場合、
        'クローンして追加するようなっているが、それにも関わらず自分にしか
        'テーブルが存在しない場合は反応しないのも問題あり。保留にした。


        'Variables
        Dim i As Integer
        Dim sDeleteCriteria As String = ""
        Dim nRecordCountB As Integer
        Dim sTables() As String

        Dim sFieldList(1) As String


        'キーは複合の場合は、,で連結
        On Error GoTo COPYTABLE_ERROR1


        'Substance
        'Rev.10 先行処理
        If InStr(sTable, ",") Then
            ' "A,B" reads from source table A and writes to target table B; a single name is used
            ' for both sides.
            sTables = Split(sTable, ",")
        Else
            ReDim sTables(1)
            sTables(0) = sTable
            sTables(1) = sTable
        End If

        'Rev.9 追加
        '先方テーブルがなければ、リターンする（何もなし）
        If clsDbSource.IsExistTable(sTables(0)) = False Then
            Exit Sub
        End If

        '自分テーブルがなければ、リターンする
        If clsDbTarget.IsExistTable(sTables(1)) = False Then
            Exit Sub
        End If

        'まず、先方テーブルからテーブルをリンクする
        MakeLinkTable(clsDbSource, clsDbTarget, sTables(0), "LinkHikitugi")

        'Rev.10
        If Len(Trim(sWhere)) > 0 Then
            'keyによる重複削除処理のためのwhereを設定:主キーが複合の場合を考慮
            If UCase(Left(sWhere, 6)) <> "WHERE " Then
                ' The test is case-insensitive, so "where x=1" is kept as it is and "x=1" becomes
                ' "WHERE x=1".
                sWhere = "WHERE " & sWhere
            End If
        End If

        '存在した場合も重複データー削除処理を行う。
        Using dtTargetMst As DataTable = clsDbTarget.DataTable("SELECT * FROM " & sTables(1) & ";")
            ' The linked rows are read through the same sWhere that the insert uses later, so
            ' nRecordCountB counts the rows to be inserted; when it is 0, nothing is deleted or
            ' inserted.
            Using dtTargetLnk As DataTable = clsDbTarget.DataTable("SELECT * FROM LinkHikitugi " & sWhere & ";")
                ' Target columns go first and unprefixed and linked columns are prefixed with
                ' "LinkHikitugi.", so list 0 names the insert columns and list 1 the SELECT
                ' expressions.
                GetFieldList("", "LinkHikitugi", dtTargetMst, dtTargetLnk, sFieldList(0), sFieldList(1))
                nRecordCountB = dtTargetLnk.Rows.Count
            End Using
        End Using

        'Rev 10
        If nRecordCountB <> 0 Then
            ' The recorded error is cleared first because failures are checked only once, through
            ' GetLastErrNumber, after the insert.
            clsDbTarget.ClearErr()
            clsDbTarget.BeginTrans()
            '(削除処理)
            '  前処理（重複削除）
            If sKey.Length > 0 Then
                'keyにコンマが含まれればSQLが変わる
                Dim sKeys() As String = Split(sKey, ",")
                ' Example: sTables(1) "T" and sKey "Code,Sub" give
                ' "([T].[Code]=[LinkHikitugi].[Code]) AND ([T].[Sub]=[LinkHikitugi].[Sub])".
                For i = 0 To UBound(sKeys)
                    If Len(sDeleteCriteria) = 0 Then
                        sDeleteCriteria = "([" & sTables(1) & "].[" & sKeys(i) & "]=[LinkHikitugi].[" & sKeys(i) & "])"
                    Else
                        sDeleteCriteria &= " AND " & "([" & sTables(1) & "].[" & sKeys(i) & "]=[LinkHikitugi].[" & sKeys(i) & "])"
                    End If
                Next
            End If
            If Len(sDeleteCriteria) = 0 Then
                ' Without a key, sWhere is applied to the target table itself, so its columns must
                ' exist there.
                clsDbTarget.Execute("DELETE * FROM " & "[" & sTables(1) & "] " & sWhere & ";")

            Else
                ' With a single key, the IN subquery reads all of LinkHikitugi and sWhere only
                ' narrows the target side. With several keys, the join form is used, and
                ' MS_WhereNormalize prefixes the key names in sWhere with LinkHikitugi so that
                ' they are not ambiguous between the joined tables.
                If sKey.IndexOf(",") = -1 Then
                    'keyが単一の場合
                    Dim sWhereDelete As String = ""
                    sWhereDelete = " [" & sTables(1) & "].[" & sKey & "] IN " & "(SELECT [" & sKey & "] FROM LinkHikitugi)"
                    If Len(Trim(sWhere)) = 0 Then
                        sWhereDelete = "WHERE " & sWhereDelete
                    Else
                        sWhereDelete = sWhere & " AND" & sWhereDelete
                    End If

                    clsDbTarget.Execute("DELETE [" & sTables(1) & "].* FROM [" & sTables(1) & "] " & sWhereDelete & ";")
                Else
                    ' 複合キーの場合
                    clsDbTarget.Execute("DELETE [" & sTables(1) & "].* FROM [" & sTables(1) & "] INNER JOIN [LinkHikitugi] ON " & sDeleteCriteria & " " & MS_WhereNormalize(sWhere, "LinkHikitugi", sKey) & ";")
                End If
            End If

            'LinkHikitugiからTargetTableへの更新系(LinkHikitugiがデータの新しい方)
            '(追加処理)
            If sFieldList(0) = "*" Then
                ' When list 0 is "*", every target column matched in order, so the insert names no
                ' target columns and relies on the SELECT order.
                clsDbTarget.Execute("INSERT INTO " & "[" & sTables(1) & "] " & "SELECT " & sFieldList(1) & " FROM [LinkHikitugi] " & sWhere & ";")
            Else
                clsDbTarget.Execute("INSERT INTO " & "[" & sTables(1) & "] (" & sFieldList(0) & ") SELECT " & sFieldList(1) & " FROM [LinkHikitugi] " & sWhere & ";")
            End If
            ' clsDbTarget records a failed statement instead of raising it; it stays recorded for the caller.
            If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
            ' Commit is reached only when nothing was raised; the linked table is then dropped so
            ' that the next call can link it again.
            clsDbTarget.CommitTrans()
        End If
        If clsDbTarget.IsExistTable("LinkHikitugi") = True Then
            clsDbTarget.Execute("DROP Table LinkHikitugi;")
        End If

COPYTABLE_ERROR1:
        If Err.Number Then
            ' The rows deleted above come back when the copy fails.
            clsDbTarget.Rollback()
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Variant of CopyTable without key columns, where source and target share one table name. It
    ''' deletes every target row matching sWhere and inserts the matching linked rows, shifting
    ''' their ID values into a block of ten thousand above the target's remaining maximum.
    ''' </summary>
    Friend Sub CopyTableCriInd(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase, ByRef sTable As String, ByRef sWhere As String)
        'Variables
        Dim i As Integer
        Dim sCriteria As String = ""
        Dim nBuf As Integer
        Dim nBuf1 As Integer
        Dim nRecordCountB As Integer
        Dim sFieldList(1) As String


        'キーは複合の場合は、,で連結
        On Error GoTo COPYTABLE_ERROR1


        'Substance
        '先方テーブルがなければ、リターンする（何もなし）
        If clsDbSource.IsExistTable(sTable) = False Then
            Exit Sub
        End If

        '自分テーブルがなければ、リターンする（何もなし, 構造更新しないから）
        '但し、フィールドの有無については、別途対処が必要。
        If clsDbTarget.IsExistTable(sTable) = False Then
            Exit Sub
        End If

        'まず、先方テーブルからテーブルをリンクする
        MakeLinkTable(clsDbSource, clsDbTarget, sTable, "LinkHikitugi")

        If Len(Trim(sWhere)) > 0 Then
            'keyによる重複削除処理のためのwhereを設定:主キーが複合の場合を考慮
            If UCase(Left(sWhere, 6)) <> "WHERE " Then
                sWhere = "WHERE " & sWhere
            End If
        End If

        '存在した場合も重複データー削除処理を行う。
        '制約項目は別途連結する
        Dim sConstraint As String = ""
        ' Only the linked table's column names are used here; each name is added with a leading
        ' comma, which is cut off just below.
        Using dtTargetLnk As DataTable = clsDbTarget.DataTable("SELECT * FROM LinkHikitugi;")
            For i = 0 To dtTargetLnk.Columns.Count - 1
                sConstraint &= ",[" & dtTargetLnk.Columns(i).Caption & "]"
            Next
        End Using
        'sConstraintの1文字目文字を取り除く
        sConstraint = sConstraint.Substring(1, sConstraint.Length - 1)
        ' The [IDDUMMY] copy adds a column to the linked query, changing its column count and
        ' positions as GetFieldList sees them. The offset replacement below takes effect only when
        ' the SELECT list names LinkHikitugi.[ID] explicitly rather than "*".
        sConstraint = Replace(sConstraint, "[ID]", "[ID] AS [IDDUMMY],[ID]")
        Using dtTargetMst As DataTable = clsDbTarget.DataTable("SELECT * FROM " & sTable & ";")
            Using dtTargetLnk As DataTable = clsDbTarget.DataTable("SELECT " & sConstraint & " FROM LinkHikitugi " & sWhere & ";")
                GetFieldList("", "LinkHikitugi", dtTargetMst, dtTargetLnk, sFieldList(0), sFieldList(1))
                nRecordCountB = dtTargetLnk.Rows.Count
            End Using
        End Using

        If nRecordCountB <> 0 Then
            clsDbTarget.ClearErr()
            clsDbTarget.BeginTrans()
            ' Here sWhere is applied to the target table, and the delete runs before the offset is
            ' computed, so MAX([ID]) below sees only the rows that remain.
            clsDbTarget.Execute("DELETE * FROM " & "[" & sTable & "] " & sWhere & ";")

            'LinkHikitugiからTargetTableへの更新系(LinkHikitugiがデータの新しい方)
            '(追加処理)
            nBuf = clsDbTarget.ExecuteScalarInteger("SELECT MAX([ID]) FROM " & sTable & ";")
            ' Worked example: a remaining target maximum ID of 23456 rounds down to 20000, and a
            ' linked minimum ID of 10005 rounds down to 10000. The offset is then 20000 - 10000 +
            ' 10000 = 20000, so linked ID 10005 is inserted as 30005, in the block just above the
            ' target's.
            nBuf = Int(nBuf * 0.0001) * 10000
            nBuf1 = clsDbTarget.ExecuteScalarInteger("SELECT MIN([ID]) FROM [LinkHikitugi] " & sWhere & ";")
            nBuf1 = Int(nBuf1 * 0.0001) * 10000
            nBuf = nBuf - nBuf1 + 10000
            ' An offset of 0 arises only when the linked minimum's block is exactly one block
            ' above the target maximum's; the IDs are then inserted unchanged.
            If nBuf <> 0 Then
                sFieldList(1) = Replace(sFieldList(1), "LinkHikitugi.[ID]", "LinkHikitugi.[ID]+" & nBuf.ToString)
            End If
            If sFieldList(0) = "*" Then
                clsDbTarget.Execute("INSERT INTO " & "[" & sTable & "] " & "SELECT " & sFieldList(1) & " FROM [LinkHikitugi] " & sWhere & ";")
            Else
                clsDbTarget.Execute("INSERT INTO " & "[" & sTable & "] (" & sFieldList(0) & ") SELECT " & sFieldList(1) & " FROM [LinkHikitugi] " & sWhere & ";")
            End If
            ' clsDbTarget records a failed statement instead of raising it; it stays recorded for the caller.
            If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
            clsDbTarget.CommitTrans()

        End If
        If clsDbTarget.IsExistTable("LinkHikitugi") = True Then
            clsDbTarget.Execute("DROP Table LinkHikitugi;")
        End If

COPYTABLE_ERROR1:
        If Err.Number Then
            ' The rows deleted above come back when the copy fails.
            clsDbTarget.Rollback()
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same column matching as the four-argument overload, but wraps each entry in
    ''' brackets and prefixes it with sTable1 or sTable2 plus "." when that name is non-empty.
    ''' Example: target columns ID, Name and linked columns ID, Name, Extra with prefixes "" and
    ''' "LinkHikitugi" give "*" and "LinkHikitugi.[ID],LinkHikitugi.[Name]".
    ''' </summary>
    Private Sub GetFieldList(ByVal sTable1 As String, ByVal sTable2 As String, ByVal dt1 As DataTable, ByVal dt2 As DataTable, ByRef spFieldList1 As String, ByRef spFieldList2 As String)
        Dim i, j As Integer
        Dim nCommonCount As Integer
        Dim nField(1) As Integer
        Dim bDoubleField As Boolean
        Dim bAddMarunuki As Boolean

        Dim sFieldName As String


        On Error GoTo GETFIELDLIST_ERROR1


        'Substance
        spFieldList1 = ""
        spFieldList2 = ""

        bDoubleField = False

        If Len(sTable1) <> 0 Then
            sTable1 = sTable1 & "."
        End If

        If Len(sTable2) <> 0 Then
            sTable2 = sTable2 & "."
        End If

        'normal
        For i = 0 To dt1.Columns.Count - 1
            '重複筆所をカットする処理
            For j = 0 To dt2.Columns.Count - 1
                If UCase(dt1.Columns(i).Caption) = UCase(dt2.Columns(j).Caption) Then
                    'OK
                    Exit For
                Else
                    '先方に+1 がついている場合
                    If UCase(dt1.Columns(i).Caption) = UCase(dt2.Columns(j).Caption) & "1" And Right(dt1.Columns(i).Caption, 1) <> "1" Then
                        Exit For
                    Else
                        '自分に+1 がついている場合
                        If UCase(dt1.Columns(i).Caption) & "1" = UCase(dt2.Columns(j).Caption) And Right(dt2.Columns(j).Caption, 1) <> "1" Then
                            Exit For
                        End If
                    End If
                End If
            Next
            ' j stays in range only when the inner loop exited on a match; a target column with no
            ' partner is left out of both lists, so an explicit insert leaves it to the column's
            ' default.
            If j <= dt2.Columns.Count - 1 Then
                If i = j Then
                    nCommonCount += 1
                End If

                '-----------合併する日付データが型の定義と異なる事象への対処---------
                bAddMarunuki = False
                ' Where the target column is Double and the linked one Single, the linked entry is
                ' wrapped in CCur. bDoubleField then blocks the "*" shortcut below so that the
                ' conversion stays in the SELECT list.
                If dt1.Columns(i).DataType Is GetType(Double) And dt2.Columns(j).DataType Is GetType(Single) Then
                    bDoubleField = True
                    bAddMarunuki = True

                    sFieldName = sTable1 & "[" & dt1.Columns(i).Caption & "]"
                Else
                    sFieldName = sTable1 & "[" & dt1.Columns(i).Caption & "]"
                End If

                If spFieldList1.Length = 0 Then
                    spFieldList1 = sFieldName
                Else
                    spFieldList1 = spFieldList1 & "," & sFieldName
                End If

                If bAddMarunuki = False Then
                    sFieldName = sTable2 & "[" & dt2.Columns(j).Caption & "]"
                Else
                    sFieldName = sTable2 & "[" & dt2.Columns(j).Caption & "]"
                End If
                If bAddMarunuki = False Then
                    If spFieldList2.Length = 0 Then
                        spFieldList2 = sFieldName
                    Else
                        spFieldList2 = spFieldList2 & "," & sFieldName
                    End If
                Else
                    If spFieldList2.Length = 0 Then
                        spFieldList2 = "CCur(" & sFieldName & ")"
                    Else
                        spFieldList2 = spFieldList2 & ",CCur(" & sFieldName & ")"
                    End If
                End If
                '--------------------------------------------------------------------
            End If
        Next

        If bDoubleField = False Then
            If nCommonCount = dt1.Columns.Count Then
                spFieldList1 = "*"
                If dt1.Columns.Count = dt2.Columns.Count Then
                    spFieldList2 = "*"
                End If
            End If
        End If

        Exit Sub

        '重複筆所をカットする処理、から全部通過してきたので
GETFIELDLIST_ERROR1:
        spFieldList1 = "*"
        spFieldList2 = "*"
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns True when the Version table's Ver value, "major,minor,revision", is at least
    ''' lMaj.lMin.lRev, comparing part by part. Example: a stored "2,1,0" against (2, 0, 5) gives
    ''' True because minor 1 &gt; 0, while "2,0,4" against the same gives False.
    ''' </summary>
    Friend Function CheckDBVersion(ByRef db As ClassHandleDatabase, ByVal lMaj As Integer, ByVal lMin As Integer, ByVal lRev As Integer) As Boolean
        On Error Resume Next


        'Variables
        Dim sDummy As String
        Dim saVersion() As String


        'Preset
        CheckDBVersion = False


        'Substance
        sDummy = db.ExecuteScalarString("SELECT Ver FROM Version;")
        If sDummy.Length > 0 Then
            saVersion = Split(sDummy, ",")
            ' Exactly three parts are required, so "2,1" or "2,1,0,5" give False.
            If UBound(saVersion) = 2 Then
                If ThatsNullNum(saVersion(0)) > lMaj Then
                    CheckDBVersion = True
                ElseIf ThatsNullNum(saVersion(0)) = lMaj Then
                    If ThatsNullNum(saVersion(1)) > lMin Then
                        CheckDBVersion = True
                    ElseIf ThatsNullNum(saVersion(1)) = lMin Then
                        If ThatsNullNum(saVersion(2)) >= lRev Then
                            CheckDBVersion = True
                        End If
                    End If
                End If
            End If
        End If


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Copies the source database's Ver string to the target only when the target's version is
    ''' lower, so a newer target is not downgraded. The three parts are converted to Integer when
    ''' passed to CheckDBVersion. Single quotes are doubled for the SQL literal, and the UPDATE has
    ''' no WHERE, so it sets every row of Version.
    ''' </summary>
    Friend Sub LetDBVersion(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase)

        Dim sDummy As String
        Dim saVersion() As String


        On Error Resume Next


        'Right Away
        sDummy = clsDbSource.ExecuteScalarString("SELECT Ver FROM Version;")
        saVersion = Split(sDummy, ",")
        If UBound(saVersion) = 2 Then
            If CheckDBVersion(clsDbTarget, saVersion(0), saVersion(1), saVersion(2)) = False Then
                clsDbTarget.Execute("UPDATE Version SET Ver='" & Replace(sDummy, "'", "''") & "'")
            End If
        End If


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Same as LetDBVersion, with the version given as text such as "3,2,1".
    ''' </summary>
    Friend Sub LetDBVersionString(ByRef clsDbTarget As ClassHandleDatabase, ByVal sVersion As String)

        Dim saVersion() As String


        On Error Resume Next


        'Right Away
        saVersion = Split(sVersion, ",")
        If UBound(saVersion) = 2 Then
            If CheckDBVersion(clsDbTarget, saVersion(0), saVersion(1), saVersion(2)) = False Then
                clsDbTarget.Execute("UPDATE Version SET Ver='" & Replace(sVersion, "'", "''") & "'")
            End If
        End If


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Creates at most one backup per gsToday value beside the file: the name is cut at its first
    ''' dot, and gsToday plus ".old" are appended. Example: "C:\data\main.db" gives "C:\data\main"
    ''' &amp; gsToday &amp; ".old", and "a.b.db" is cut to "a". With bEraseSource set, the file is
    ''' renamed instead of copied. A path without "\" does nothing.
    ''' </summary>
    Friend Sub MakeBackupFile(ByVal sPath As String, ByVal bEraseSource As Boolean)
        'Example: C:\***\***.db -> C:\***\******.old


        On Error Resume Next


        'Variables
        Dim sNameFile, sNameDir, sNameBack As String
        Dim nPos As Integer


        'Preset
        sNameBack = ""


        'Substance
        nPos = InStrRev(sPath, "\")
        If nPos = 0 Then
            Exit Sub
        End If

        sNameDir = Left(sPath, nPos)
        sNameFile = Mid(sPath, nPos + 1)

        nPos = InStr(sNameFile, ".")
        If nPos <= 0 Then
            sNameBack = sNameFile & gsToday & ".old"
        Else
            sNameBack = Left(sNameFile, nPos - 1) & gsToday & ".old"
        End If

        '今日までにすでに作られていれば何もしない。
        If File.Exists(sNameDir & sNameBack) = True Then
            Exit Sub
        End If

        'コピー元フィールドが存在していれば、Backupを取る
        If File.Exists(sNameDir & sNameFile) = True Then
            If bEraseSource = False Then
                File.Copy(sNameDir & sNameFile, sNameDir & sNameBack, True)
            Else
                Rename(sNameDir & sNameFile, sNameDir & sNameBack)
            End If
        End If


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Saves the current rows of the target's sTableName into a new table named sTableName &amp;
    ''' "Old", which is created by gclsHandleDao.CloneTable from the source table's name. It must
    ''' run before the target table is refreshed and be followed by HikitugiUserDataAfter, which
    ''' reads and then drops the copy. There is no error trapping here, so exceptions reach the
    ''' caller.
    ''' </summary>
    Friend Sub HikitugiUserDataBefore(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase, ByVal sTableName As String)

        gclsHandleDao.CloneTable(clsDbSource.ConnectionPath, clsDbTarget.ConnectionPath, sTableName, sTableName & "Old")

        ' "WHERE 1" is true for every row, so the whole table is copied.
        clsDbTarget.Execute("INSERT INTO " & sTableName & "Old " _
                            & "SELECT * FROM " & sTableName & " WHERE 1;")
    End Sub

    ''' <summary>
    ''' After the target table is refreshed, restores values from the sTableName &amp; "Old" copy
    ''' and then drops the copy. The Like patterns need exactly three digits, so "VAL123" in any
    ''' case takes the first block and "VAL123S" the second; a name that matches neither only has
    ''' its copy dropped.
    ''' </summary>
    Friend Sub HikitugiUserDataAfter(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase, ByVal sTableName As String)
        Dim sSql As String

        If UCase(sTableName) Like "VAL###" Then

            ' Rows are paired on Code; only target rows whose Code appears in the copy are
            ' updated, taking the two price fields, UserCode and JPer from the copy.
            sSql = "UPDATE " & sTableName & " INNER JOIN " & sTableName & "Old " _
                & "ON (" & sTableName & ".Code=" & sTableName & "Old.Code) " _
                & "SET " & sTableName & ".ValPrice1=" & sTableName & "Old.ValPrice1," _
                         & sTableName & ".ValPrice2=" & sTableName & "Old.ValPrice2," _
                         & sTableName & ".UserCode=" & sTableName & "Old.UserCode," _
                         & sTableName & ".JPer=" & sTableName & "Old.JPer;"
            clsDbTarget.Execute(sSql)


            ' Search1 and Search2 are restored only for copied rows whose MakeDay is neither Null
            ' nor an empty string.
            sSql = "UPDATE " & sTableName & " INNER JOIN " & sTableName & "Old " _
                & "ON (" & sTableName & ".Code=" & sTableName & "Old.Code) " _
                & "SET " & sTableName & ".Search1=" & sTableName & "Old.Search1," _
                         & sTableName & ".Search2=" & sTableName & "Old.Search2 " _
                & "WHERE NOT ISNULL(" & sTableName & "Old.MakeDay) AND " & sTableName & "Old.MakeDay<>'';"
            clsDbTarget.Execute(sSql)


            ' Old rows whose Code has 18 or more characters are appended whole; SELECT * needs the
            ' copy to have the same columns, in the same order, as the table.
            sSql = "INSERT INTO " & sTableName & " "
            sSql = sSql & "SELECT * "
            sSql = sSql & "FROM " & sTableName & "Old "
            sSql = sSql & "WHERE LEN(Code)>=18;"
            clsDbTarget.Execute(sSql)

        End If

        If UCase(sTableName) Like "VAL###S" Then

            ' Rows are paired on both Code and ValCode, and only Quantity2 is restored.
            sSql = "UPDATE " & sTableName & " INNER JOIN " & sTableName & "Old " _
                & "ON (" & sTableName & ".Code=" & sTableName & "Old.Code) AND (" & sTableName & ".ValCode=" & sTableName & "Old.ValCode) " _
                & "SET " & sTableName & ".Quantity2=" & sTableName & "Old.Quantity2;"
            clsDbTarget.Execute(sSql)


            ' Rows whose ValCode has 18 or more characters in the copy are deleted first and then
            ' re-inserted from the copy, so the old versions of those rows replace the refreshed
            ' ones.
            sSql = "DELETE * "
            sSql = sSql & "FROM " & sTableName & " "
            sSql = sSql & "WHERE ValCode IN (SELECT ValCode FROM " & sTableName & "Old WHERE LEN(ValCode)>=18);"
            clsDbTarget.Execute(sSql)


            sSql = "INSERT INTO " & sTableName & " "
            sSql = sSql & "SELECT * "
            sSql = sSql & "FROM " & sTableName & "Old "
            sSql = sSql & "WHERE LEN(ValCode)>=18;"
            clsDbTarget.Execute(sSql)

        End If


        ' Runs for every table name, after both pattern blocks.
        clsDbTarget.Execute("DROP Table " & sTableName & "Old;")
    End Sub

    ''' <summary>
    ''' Returns the common application-data folder plus a fixed subfolder, with a trailing
    ''' separator, creating it and every missing parent level. If that folder cannot be found, it
    ''' falls back to the Windows folder.
    ''' </summary>
    Friend Function GetPathCommonApplicationData() As String
        On Error Resume Next


        'Variables
        Dim sPath As String


        'Substance
        sPath = AddYenMark(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData))
        ' An empty result from GetFolderPath stays "" through AddYenMark, so this length test
        ' selects the fallback.
        If sPath.Length > 0 Then
            sPath = sPath & "LandPlan\"
        Else
            sPath = GetPathWindows() '"C:\Windows\"
        End If

        If Len(sPath) > 0 Then
            If Not Directory.Exists(sPath) Then
                ' Creates each level by cutting the path at every "\" in turn. Example:
                ' "C:\ProgramData\Sub\" checks "C:", then "C:\ProgramData", then
                ' "C:\ProgramData\Sub"; the trailing separator ensures the last level is reached.
                Dim nLength As Integer = sPath.IndexOf("\"c)
                Do While nLength <> -1
                    Dim sDummyPath As String = sPath.Substring(0, nLength)
                    If Not Directory.Exists(sDummyPath) Then
                        Directory.CreateDirectory(sDummyPath)
                    End If
                    nLength = sPath.IndexOf("\"c, nLength + 1)
                Loop

            End If
        End If

        GetPathCommonApplicationData = sPath


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Maps the short form of a Japanese prefecture name to its full name with the 都, 道, 府 or 県
    ''' suffix. Text not in the list, including a name that already carries its suffix, is returned
    ''' unchanged.
    ''' </summary>
    Friend Function GetPrefFullName(ByRef sKen As String) As String
        Select Case sKen
            Case "北海" : Return "北海道"
            Case "青森" : Return "青森県"
            Case "岩手" : Return "岩手県"
            Case "宮城" : Return "宮城県"
            Case "秋田" : Return "秋田県"
            Case "山形" : Return "山形県"
            Case "福島" : Return "福島県"
            Case "茨城" : Return "茨城県"
            Case "栃木" : Return "栃木県"
            Case "群馬" : Return "群馬県"
            Case "埼玉" : Return "埼玉県"
            Case "千葉" : Return "千葉県"
            Case "東京" : Return "東京都"
            Case "神奈川" : Return "神奈川県"
            Case "新潟" : Return "新潟県"
            Case "富山" : Return "富山県"
            Case "石川" : Return "石川県"
            Case "福井" : Return "福井県"
            Case "山梨" : Return "山梨県"
            Case "長野" : Return "長野県"
            Case "岐阜" : Return "岐阜県"
            Case "静岡" : Return "静岡県"
            Case "愛知" : Return "愛知県"
            Case "三重" : Return "三重県"
            Case "滋賀" : Return "滋賀県"
            Case "京都" : Return "京都府"
            Case "大阪" : Return "大阪府"
            Case "兵庫" : Return "兵庫県"
            Case "奈良" : Return "奈良県"
            Case "和歌山" : Return "和歌山県"
            Case "鳥取" : Return "鳥取県"
            Case "島根" : Return "島根県"
            Case "岡山" : Return "岡山県"
            Case "広島" : Return "広島県"
            Case "山口" : Return "山口県"
            Case "徳島" : Return "徳島県"
            Case "香川" : Return "香川県"
            Case "愛媛" : Return "愛媛県"
            Case "高知" : Return "高知県"
            Case "福岡" : Return "福岡県"
            Case "佐賀" : Return "佐賀県"
            Case "長崎" : Return "長崎県"
            Case "熊本" : Return "熊本県"
            Case "大分" : Return "大分県"
            Case "宮崎" : Return "宮崎県"
            Case "鹿児島" : Return "鹿児島県"
            Case "沖縄" : Return "沖縄県"
            Case Else : Return sKen
        End Select
    End Function
    ''' <summary>
    ''' Fills sFolders with the full paths of sCheckPath's direct subfolders, starting at index 1;
    ''' index 0 is left as Nothing. Example: two subfolders give an array of length 3, and no
    ''' subfolders give an array holding only that empty slot.
    ''' </summary>
    Friend Sub GetFolders(ByVal sCheckPath As String, ByRef sFolders() As String)

        On Error Resume Next


        'Variables
        Dim i As Integer
        Dim nCounter As Integer = 0
        Dim sDirs() As String


        'Preset
        sCheckPath = AddYenMark(sCheckPath)
        ReDim sFolders(0)


        'Substance
        sDirs = Directory.GetDirectories(sCheckPath)
        For i = 0 To sDirs.GetUpperBound(0)
            If sDirs(i) <> "." And sDirs(i) <> ".." Then
                If Directory.Exists(sDirs(i)) Then
                    nCounter = nCounter + 1
                    ReDim Preserve sFolders(nCounter)
                    sFolders(nCounter) = sDirs(i)
                End If
            End If
        Next
        Erase sDirs


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Writes sValue into the first Root/sSection/sKey element of an existing XML file, creating
    ''' the section under Root and the key element when they are absent, and then saves the file. A
    ''' missing file or an empty key does nothing. The document must already have a Root element,
    ''' and sSection and sKey are placed into XPath and CreateElement as given, so they must be
    ''' plain element names.
    ''' </summary>
    Friend Sub PutXmlSetting(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)

        On Error Resume Next


        'Variables
        Dim docXml As XmlDocument
        Dim nlElements As XmlNodeList
        Dim nNode As XmlNode
        Dim nElement As XmlElement


        'Substance
        If Not File.Exists(sFileFullName) Then Exit Sub
        If ThatsNull(sKey).Length = 0 Then Exit Sub

        docXml = New XmlDocument
        docXml.Load(sFileFullName)
        nlElements = docXml.SelectNodes("Root/" & sSection & "/" & sKey)
        ' Only the first matching element changes; any duplicates keep their values.
        If nlElements.Count > 0 Then
            For Each nNode In nlElements
                nNode.InnerText = sValue
                Exit For
            Next
        Else
            nNode = docXml.SelectSingleNode("Root/" & sSection)
            If nNode Is Nothing Then
                Dim nRootNode As XmlNode = docXml.SelectSingleNode("Root")
                Dim nEleSection As XmlElement = docXml.CreateElement(sSection)
                nRootNode.AppendChild(nEleSection)
                ' The section is looked up again after being appended so that nNode refers to the
                ' new element.
                nNode = docXml.SelectSingleNode("Root/" & sSection)
                nEleSection = Nothing
                nRootNode = Nothing
            End If

            nElement = docXml.CreateElement(sKey)
            nElement.InnerText = sValue
            nNode.AppendChild(nElement)
            nElement = Nothing
            nNode = Nothing


        End If
        nlElements = Nothing
        docXml.Save(sFileFullName)
        docXml = Nothing


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Returns the InnerText of the first Root/sSection/sKey element, or "" when the file, the key
    ''' or the element is missing.
    ''' </summary>
    Friend Function GetXmlSettingStr(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As String

        On Error Resume Next


        'Variables
        Dim docXml As XmlDocument
        Dim nlElements As XmlNodeList
        Dim nElement As XmlNode
        Dim sRet As String


        'Preset
        If Not File.Exists(sFileFullName) Then Return ""
        If ThatsNull(sKey).Length = 0 Then Return ""


        'Substance
        docXml = New XmlDocument
        sRet = ""
        docXml.Load(sFileFullName)
        nlElements = docXml.SelectNodes("Root/" & sSection & "/" & sKey)
        If Not nlElements Is Nothing Then
            For Each nElement In nlElements
                sRet = nElement.InnerText
                Exit For
            Next
            nlElements = Nothing
        End If
        docXml = Nothing
        GetXmlSettingStr = sRet


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Reads the value as Decimal through GetXmlSettingNum and rounds it down with Int, so "2.9"
    ''' gives 2.
    ''' </summary>
    Friend Function GetXmlSettingInteger(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As Integer
        GetXmlSettingInteger = ThatsNullInt(GetXmlSettingNum(sFileFullName, sSection, sKey))
    End Function

    ''' <summary>
    ''' Returns the first matching element's text converted by ThatsNullNum, so a missing element or
    ''' non-numeric text gives 0.
    ''' </summary>
    Friend Function GetXmlSettingNum(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As Decimal

        On Error Resume Next


        'Variables
        Dim docXml As XmlDocument
        Dim nlElements As XmlNodeList
        Dim nElement As XmlNode
        Dim dRet As Decimal


        'Preset
        If Not File.Exists(sFileFullName) Then Return ""
        If ThatsNull(sKey).Length = 0 Then Return ""


        'Substance
        docXml = New XmlDocument
        dRet = 0
        docXml.Load(sFileFullName)
        nlElements = docXml.SelectNodes("Root/" & sSection & "/" & sKey)
        If Not nlElements Is Nothing Then
            For Each nElement In nlElements
                dRet = ThatsNullNum(nElement.InnerText)
                Exit For
            Next
            nlElements = Nothing
        End If
        docXml = Nothing
        GetXmlSettingNum = dRet


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Returns the names of all child nodes of every Root/sSection element, in document order.
    ''' ChildNodes includes text and comment nodes, which appear under names such as "#text" or
    ''' "#comment". With no file, no section name or no children, the result is a one-element array
    ''' holding "".
    ''' </summary>
    Friend Function GetXmlKeys(ByVal sFileFullName As String, ByVal sSection As String) As String()

        On Error Resume Next


        'Variables
        Dim docXml As XmlDocument
        Dim nlElements As XmlNodeList
        Dim nElement As XmlNode
        Dim nChild As XmlNode
        Dim saRet(0) As String
        Dim nUpper As Integer


        'Preset
        saRet(0) = ""
        If Not File.Exists(sFileFullName) Then Return saRet
        If ThatsNull(sSection).Length = 0 Then Return saRet


        'Substance
        docXml = New XmlDocument
        docXml.Load(sFileFullName)
        nlElements = docXml.SelectNodes("Root/" & sSection)
        If Not nlElements Is Nothing Then
            For Each nElement In nlElements
                For Each nChild In nElement.ChildNodes
                    ' nUpper counts the names found, so the first ReDim keeps the single slot and
                    ' overwrites its "" placeholder.
                    nUpper += 1
                    ReDim Preserve saRet(nUpper - 1)
                    saRet(nUpper - 1) = nChild.Name
                Next
            Next
            nlElements = Nothing
        End If
        docXml = Nothing
        GetXmlKeys = saRet


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    Friend Function GetExeVersion(ByVal sFile As String, ByVal b4keta As Boolean) As String
        Dim sRet As String

        sRet = ""
        If File.Exists(sFile) Then
            Try
                Dim VerInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(sFile)
                If b4keta = True Then
                    sRet = VerInfo.FileVersion
                Else
                    sRet = VerInfo.FileMajorPart & "." & VerInfo.FileMinorPart & "." & VerInfo.FilePrivatePart
                End If
            Catch
                sRet = ""
                Err.Clear()
            End Try
        End If
        If sRet.Length = 0 Then
            If b4keta = True Then sRet = "0.0.0.0" Else sRet = "0.0.0"
        End If


        GetExeVersion = sRet
    End Function

    ''' <summary>
    ''' Attaches sSourceTable of the source database to the target database as sTargetTable through
    ''' gclsHandleDao, after dropping any existing table of that name. The target connection is
    ''' closed and reopened so the new table becomes visible, and then it is polled every 100 ms;
    ''' after every six failed checks the link is requested again. Nothing is linked when either
    ''' database file is missing.
    ''' </summary>
    Friend Function MakeLinkTable(clsDbSource As ClassHandleDatabase, clsDbTarget As ClassHandleDatabase, sSourceTable As String, sTargetTable As String) As Integer

        'Variables
        Dim nRetryCnt As Integer

        'Substance
        If clsDbTarget.IsExistTable(sTargetTable) Then clsDbTarget.Execute("DROP Table " & sTargetTable & ";")
        If Not File.Exists(clsDbSource.ConnectionPath) Then

        ElseIf Not File.Exists(clsDbTarget.ConnectionPath) Then

        Else
            gclsHandleDao.MakeLinkTable(clsDbSource.ConnectionPath, clsDbTarget.ConnectionPath, sSourceTable, sTargetTable) 'ここでリンクテーブルが作られる
            clsDbTarget.ConnectionClose("")
            clsDbTarget.ConnectionOpen("")

            While clsDbTarget.IsExistTable(sTargetTable) <> True
                If clsDbTarget.IsExistTable(sTargetTable) <> True Then
                    System.Threading.Thread.Sleep(100)
                    nRetryCnt += 1
                    If nRetryCnt > 5 Then
                        'MakeLinkTable再試行（指定回数分）
                        gclsHandleDao.MakeLinkTable(clsDbSource.ConnectionPath, clsDbTarget.ConnectionPath, sSourceTable, sTargetTable)
                        nRetryCnt = 0
                    End If
                End If
                clsDbTarget.ConnectionClose("")
                clsDbTarget.ConnectionOpen("")
            End While
            ' A final 100 ms pause follows the successful check, before callers query the linked
            ' table.
            System.Threading.Thread.Sleep(100)
        End If

    End Function

    ''' <summary>
    ''' Owner-draw handler for a C1FlexGrid cell: draws the cell normally, then adds border lines in
    ''' the given colour and widths. Any side whose width is 0 or less is skipped, and at the end
    ''' the event is marked handled.
    ''' </summary>
    Friend Sub DrawGridLine(gridTarget As C1.Win.C1FlexGrid.C1FlexGrid, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs, ByVal lineColor As Color, ByVal lineWidthTop As Integer, ByVal lineWidthLeft As Integer, ByVal lineWidthBottom As Integer, ByVal lineWidthRight As Integer)


        'Substance
        '表示するセルを描画する
        e.DrawCell()
        'セルが範囲内にあるか調べる
        If 0 <= e.Col AndAlso e.Col <= gridTarget.Cols.Count - 1 AndAlso 0 <= e.Row AndAlso e.Row <= gridTarget.Rows.Count - 1 Then
            If lineWidthTop > 0 Then
                Dim penBorder As Pen
                Dim x0, y0, x1, y1 As Single
                penBorder = New Pen(lineColor, lineWidthTop)
                x0 = e.Bounds.Left
                y0 = e.Bounds.Top
                x1 = e.Bounds.Left + e.Bounds.Width
                y1 = e.Bounds.Top
                '描画する
                e.Graphics.DrawLine(penBorder, x0, y0, x1, y1)
                '後始末
                penBorder.Dispose()
            End If
            If lineWidthLeft > 0 Then
                Dim penBorder As Pen
                Dim x0, y0, x1, y1 As Single
                penBorder = New Pen(lineColor, lineWidthLeft)
                x0 = e.Bounds.Left
                y0 = e.Bounds.Top
                x1 = e.Bounds.Left
                y1 = e.Bounds.Top + e.Bounds.Height
                '描画する
                e.Graphics.DrawLine(penBorder, x0, y0, x1, y1)
                '後始末
                penBorder.Dispose()
            End If
            If lineWidthBottom > 0 Then
                Dim penBorder As Pen
                Dim x0, y0, x1, y1 As Single
                penBorder = New Pen(lineColor, lineWidthBottom)

                x0 = e.Bounds.Left
                ' Bottom and right lines are moved in by the pen width so that a thick line is not
                ' cut off at the cell's far edge. Example: Top 10, Height 20 and width 2 draw the
                ' bottom line at y 28.
                y0 = e.Bounds.Top + e.Bounds.Height - penBorder.Width
                x1 = e.Bounds.Left + e.Bounds.Width
                y1 = e.Bounds.Top + e.Bounds.Height - penBorder.Width
                '描画する
                e.Graphics.DrawLine(penBorder, x0, y0, x1, y1)
                '後始末
                penBorder.Dispose()
            End If
            If lineWidthRight > 0 Then
                Dim penBorder As Pen
                Dim x0, y0 As Single
                Dim x1, y1 As Single
                penBorder = New Pen(lineColor, lineWidthRight)
                x0 = e.Bounds.Left + e.Bounds.Width - penBorder.Width
                y0 = e.Bounds.Top
                x1 = e.Bounds.Left + e.Bounds.Width - penBorder.Width
                y1 = e.Bounds.Top + e.Bounds.Height
                '描画する
                e.Graphics.DrawLine(penBorder, x0, y0, x1, y1)
                '後始末
                penBorder.Dispose()
            End If
        End If

        '描画が完了したことを知らせる
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Replaces characters Windows does not allow in file names, plus !, $, %, # and ', with
    ''' full-width look-alikes, and turns a double quote into a space. Each pass replaces only the
    ''' first remaining occurrence of each character, so Len + 1 passes are enough even for a name
    ''' made entirely of one such character. Example: "a/b/c" becomes "a／b／c" after two passes.
    ''' </summary>
    Friend Function GetZenkakuFileName(ByVal sFileName As String) As String
        On Error Resume Next


        'Variables
        Dim nLoc As Integer
        Dim nLen As Integer
        Dim i As Integer
        Dim sDummy As String


        'Substance
        nLen = Len(sFileName)
        sDummy = sFileName

        For i = 0 To nLen
            nLoc = InStr(sDummy, "/")
            If nLoc Then
                ' The Mid statement overwrites one character in place; each replacement is a
                ' single character, so positions and length stay the same.
                Mid(sDummy, nLoc, 1) = "／"
            End If

            nLoc = InStr(sDummy, "\")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "￥"
            End If

            nLoc = InStr(sDummy, ":")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "："
            End If

            nLoc = InStr(sDummy, "*")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "＊"
            End If

            nLoc = InStr(sDummy, "?")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "？"
            End If

            nLoc = InStr(sDummy, """")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = " "
            End If

            nLoc = InStr(sDummy, "<")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "＜"
            End If

            nLoc = InStr(sDummy, ">")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "＞"
            End If

            nLoc = InStr(sDummy, "|")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "｜"
            End If

            nLoc = InStr(sDummy, "!")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "！"
            End If

            nLoc = InStr(sDummy, "$")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "＄"
            End If

            nLoc = InStr(sDummy, "%")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "％"
            End If

            nLoc = InStr(sDummy, "#")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "＃"
            End If

            nLoc = InStr(sDummy, "'")
            If nLoc Then
                Mid(sDummy, nLoc, 1) = "’"
            End If

        Next


        'Execute
        GetZenkakuFileName = sDummy


        'Error
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Returns "p" as a string, whatever s holds.
    ''' </summary>
    Private Function GetPNumString(ByVal s As String) As String

        Return ThatsNull("p"c)

    End Function

End Module
