''' <summary>
''' Startup module: Main builds the application path, optionally takes an exclusive test lock on the
''' shared settings database, counts data folders under File\ that hold LpVal.mdb, and picks one
''' through dlgFileOpen, skipping the dialog only when a single folder passes CheckMdbVersion.
''' GL_Mdb(1) then points the three shared classHandleDatabase globals at their files, opens the
''' value database inside a transaction, and reads two Environ settings before frmMain is shown. The
''' globals set here (path, folder, type, year, staff flag) are read everywhere else, so Main must
''' finish them before any form runs.
''' </summary>
Module mdlMain

    Friend Enum genmOyaType
        geMit
        geDob
    End Enum
    Friend gclsDbVal As New classHandleDatabase
    Friend gclsDbSet As New classHandleDatabase
    Friend gclsDbBox As New classHandleDatabase
    Friend gsAppPath As String
    Friend geOyaType As genmOyaType
    Friend gbNeedSave As Boolean
    Friend gsMdbDir As String
    Friend gnOyaYear As Integer
    Friend gbStaffMode As Boolean
    Friend Const gnYear As Integer = 2023

    Friend Const gsTitle As String = "代価管理2023"
    Friend Const glHiddenColor As Integer = &HC0C0C0
    Friend Enum genmMdb
        geMdbSet
        geMdbVal
        geMdbEnd
    End Enum

    Friend Structure typeVals
        Dim sCode As String
        Dim sZappi As String
        Dim cuQuantity As Decimal
        Dim cuPrice As Decimal
        Dim cuSum As Decimal
        Dim lRecalcFlg As Integer
    End Structure

    Public Sub Main()
        gsAppPath = My.Application.Info.DirectoryPath
        ' Every later path is built as gsAppPath & "File\...", so the trailing backslash must be
        ' guaranteed here.
        If Right(gsAppPath, 1) <> "\" Then gsAppPath = gsAppPath & "\"
        ' A path with no drive letter (a UNC path starting with "\\", or a Unix path) has nothing
        ' for ChDrive, so only ChDir is applied there.
        If Mid(gsAppPath, 2, 1) = ":" Then ChDrive(Left(gsAppPath, 2))
        ' Setting the current directory lets relative file names used elsewhere resolve against
        ' the application folder.
        ChDir(gsAppPath)

        ' Either marker file switches on staff mode, whose only effect in this module is skipping
        ' the exclusive-open check below.
        If System.IO.File.Exists(gsAppPath & "LpStaff") OrElse System.IO.File.Exists(gsAppPath & "_LpStaff") Then gbStaffMode = True

        If System.IO.File.Exists(gsAppPath & "File\LpSet.mdb") = False Then
            MsgBox("File\LpSet.mdb(設定)ファイルが見つかりません。" & vbCrLf & vbCrLf & gsTitle & "のパス" & vbCrLf & gsAppPath, MsgBoxStyle.Critical, gsTitle)
            Exit Sub
        End If


        If Not gbStaffMode Then
            Try
                '---LpSet.mdbオープンチェック--------------
                Dim lf As System.IO.FileStream
                ' FileShare.None makes this open fail while any other process holds LpSet.mdb,
                ' which is how a running related application is detected; the stream is closed at
                ' once because the open was only a test.
                lf = System.IO.File.Open(gsAppPath & "File\LpSet.mdb", System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
                '------------------------------------------
                lf.Close()
            Catch ex As Exception
                MsgBox("関連アプリケーションを終了してください", MsgBoxStyle.Critical, gsTitle)
                Application.Exit()
                Exit Sub
            End Try
        End If

        Dim sdir As String
        Dim lCh As Integer
        Dim lCount As Integer = 0
        ' The array starts with one unset element so LBound/UBound in the counting loop are valid
        ' even when no subfolder is found.
        Dim sDirs() As String = New String(0) {}
        sdir = Dir(gsAppPath & "File\*", FileAttribute.Directory)
        Do While Len(sdir) > 0
            If sdir <> "." And sdir <> ".." Then
                ' Dir with FileAttribute.Directory also returns plain files, so GetAttr confirms
                ' each entry really is a folder before keeping it.
                If (GetAttr(gsAppPath & "File\" & sdir) And FileAttribute.Directory) = FileAttribute.Directory Then
                    ReDim Preserve sDirs(lCount)
                    sDirs(lCount) = sdir
                    lCount += 1
                End If
            End If
            sdir = Dir()
        Loop
        '↑------------------------------------------------

        lCount = 0
        ' Only folders that contain LpVal.mdb count as data folders; the count decides whether the
        ' chooser dialog can be skipped.
        For lCh = LBound(sDirs) To UBound(sDirs)
            If System.IO.File.Exists(gsAppPath & "File\" & sDirs(lCh) & "\LpVal.mdb") = True Then
                lCount += 1
            End If
        Next

        Using dlgOpen As New dlgFileOpen
            With dlgOpen
                .MdbDir = .GetMdbDir()
                ' Cancel is reset first because the dialog sets it; if no dialog is shown it stays
                ' False and the folder from GetMdbDir is used.
                .Cancel = False
                If lCount = 1 Then
                    Dim sPath As String
                    sPath = gsAppPath & "File\" & .MdbDir & "\"
                    ' With a single data folder the dialog appears only when CheckMdbVersion
                    ' reports a missing file, a version mismatch or a lock (any nonzero result).
                    If CheckMdbVersion(sPath) <> 0 Then .ShowDialog()
                Else
                    .ShowDialog()
                End If
                If .Cancel Then
                    Application.Exit()
                    Exit Sub
                End If
                gsMdbDir = .MdbDir
            End With
        End Using

        Cursor.Current = Cursors.WaitCursor
        '－－－ｍｄｂ－Open－－－－－－－－－－－－－－－－－－－
        Dim lRet As Integer
        lRet = GL_Mdb(1)
        ' GL_Mdb has already shown its own message on failure, so Main just leaves without showing
        ' frmMain.
        If lRet <> 0 Then GoTo PROC_ERR
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－

        geOyaType = ME_OyaType()
        ' Both settings come from gclsDbSet, so they can only be read after GL_Mdb has set its
        ' connection path.
        gnOyaYear = MN_OyaYear()
        frmMain.Show()
        Cursor.Current = Cursors.Default
        Exit Sub
PROC_ERR:
        Exit Sub

    End Sub

    '	機能：	データベース（LpVal.mdb、LpSet.mdb、LpBox.mdb）を開く／閉じる
    '	引数：	
    '				nOpenClose			INPUT	1 - 開く、それ以外 - 閉じる
    '	戻値：	0 - 正常終了
    '			0以外 - エラー番号
    '
    '	備考：	
    Friend Function GL_Mdb(ByRef nOpenClose As Integer) As Integer
        ' Returns 0 on success because the function result is never assigned on that path; on
        ' error it returns Err.Number.
        On Error GoTo PROC_ERR

        If nOpenClose = 1 Then
            ' The Is Nothing checks recreate the objects after a previous close set them to
            ' Nothing, so open/close can be repeated.
            If gclsDbVal Is Nothing Then gclsDbVal = New classHandleDatabase
            gclsDbVal.ConnectionPath = gsAppPath & "File\" & gsMdbDir & "\LpVal.mdb"
            ' Only the value database is opened and put in a transaction; LpSet and LpBox just get
            ' their paths here.
            gclsDbVal.BeginTrans()
            gclsDbVal.ConnectionOpen("Begin", False)

            If gclsDbSet Is Nothing Then gclsDbSet = New classHandleDatabase
            gclsDbSet.ConnectionPath = gsAppPath & "File\LpSet.mdb"

            If gclsDbBox Is Nothing Then gclsDbBox = New classHandleDatabase
            gclsDbBox.ConnectionPath = gsAppPath & "File\" & gsMdbDir & "\LpBox.mdb"
        Else
            ' Closing rolls back the value database first, so anything not committed elsewhere
            ' before this call is discarded.
            gclsDbVal.Rollback()
            gclsDbVal.ConnectionClose("", True)
            gclsDbVal.ConnectionDispose()
            gclsDbVal = Nothing

            gclsDbSet.ConnectionClose("", True)
            gclsDbSet.ConnectionDispose()
            gclsDbSet = Nothing

            gclsDbBox.ConnectionClose("", True)
            gclsDbBox.ConnectionDispose()
            gclsDbBox = Nothing
        End If
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        Exit Function
PROC_ERR:
        Select Case Err.Number
            ' 3044, 3045 and 3356 are treated as a missing or locked file and get the
            ' close-other-applications message instead of the raw description.
            Case 3044, 3045, 3356 'File Not Found or lock
                MsgBox("関連アプリケーションを終了してから、" & vbCrLf & "再度起動してください", MsgBoxStyle.Critical, gsTitle)
            Case Else ' エラー表示 
                MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End Select
        GL_Mdb = Err.Number
        Err.Clear()
    End Function

    Private Function MN_OyaYear() As Integer
        Dim nReturn As Integer
        On Error GoTo PROC_ERR

        Using dt As DataTable = gclsDbSet.DataTable("SELECT SetName FROM Environ WHERE [ID]=61;")
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' Takes the first four characters of the ID 61 setting and converts them
                ' implicitly to Integer, e.g. "2022..." gives 2022; a non-numeric prefix raises an
                ' error and PROC_ERR returns 0.
                nReturn = Left(ThatsNull(dt.Rows(0).Item("SetName")), 4)
            End If
        End Using
        Return nReturn
PROC_ERR:
        MN_OyaYear = nReturn
        Err.Clear()
    End Function

    Private Function ME_OyaType() As genmOyaType
        ' geMit is the default when Environ has no ID 60 row; a non-numeric value also becomes 0
        ' through ThatsNullInt, which is geMit.
        Dim nReturn As genmOyaType = genmOyaType.geMit
        Using dt As DataTable = gclsDbSet.DataTable("SELECT SetName FROM Environ WHERE [ID]=60;")
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                nReturn = ThatsNullInt(dt.Rows(0).Item("SetName"))
            End If
        End Using
        Return nReturn
    End Function

    ''' <summary>
    ''' sDir must end with a backslash because file names are appended directly. Returns 0 when both
    ''' files exist and their versions fall inside the allowed ranges, 2 for a missing or locked
    ''' file error, and 1 for any other failure.
    ''' </summary>
    Friend Function CheckMdbVersion(ByRef sDir As String) As Integer
        Dim sArea(1) As String
        Dim sErr As String
        Dim sBaseVer As String
        Dim sBaseMdb As String
        Dim lIdx As Integer
        Dim clsDb As classHandleDatabase
        Dim lCh As Integer
        Dim sMdbName As String

        sErr = ""
        On Error GoTo PROC_ERR
        ' The loop index doubles as a genmMdb value: 0 is geMdbSet and 1 is geMdbVal.
        For lIdx = 0 To 1
            Select Case lIdx
                Case genmMdb.geMdbSet
                    If System.IO.File.Exists(gsAppPath & "File\LpSet.mdb") = False Then sErr &= "File\LpSet.mdb (設定)" & vbCrLf
                Case genmMdb.geMdbVal
                    If System.IO.File.Exists(sDir & "LpVal.mdb") = False Then sErr &= "LpVal.mdb (代価)" & vbCrLf
            End Select
        Next
        If Len(sErr) > 0 Then
            MsgBox(sErr & "のファイルが見つかりません。", MsgBoxStyle.Critical, gsTitle)
            Return 1
        End If

        clsDb = New classHandleDatabase
        clsDb.ConnectionPath = gsAppPath & "File\LpSet.mdb"

        Using dt As DataTable = clsDb.DataTable("SELECT * FROM OpenChk")
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                For lCh = 0 To dt.Rows.Count - 1
                    ' MdbName is compared in upper case, so "LpSet", "lpset" and "LPSET" all fill
                    ' the same slot; rows with other names are ignored.
                    sMdbName = ThatsNull(dt.Rows(lCh).Item("MdbName")).ToString.ToUpper
                    Select Case sMdbName
                        Case "LPSET"
                            sArea(genmMdb.geMdbSet) = ThatsNull(dt.Rows(lCh).Item("Version"))
                        Case "LPVAL"
                            sArea(genmMdb.geMdbVal) = ThatsNull(dt.Rows(lCh).Item("Version"))
                    End Select
                Next
            End If
        End Using
        clsDb = Nothing

        For lIdx = 0 To 1
            ' A database with no OpenChk range is not version-checked at all.
            If Len(sArea(lIdx)) = 0 Then Continue For

            Select Case lIdx
                Case genmMdb.geMdbSet
                    sBaseMdb = gsAppPath & "File\LpSet.mdb"
                Case genmMdb.geMdbVal
                    sBaseMdb = sDir & "LpVal.mdb"
            End Select
            clsDb = New classHandleDatabase
            clsDb.ConnectionPath = sBaseMdb
            ' Each database reports its own version from its Version table; this is compared
            ' against the range stored in LpSet's OpenChk.
            sBaseVer = clsDb.ExecuteScalarStr("SELECT Ver FROM Version")
            clsDb = Nothing

            If MB_VersionInArea(sArea(lIdx), sBaseVer) = False Then
                Select Case lIdx
                    Case genmMdb.geMdbSet
                        sErr &= "LpSet.mdb (設定)" & vbCrLf
                    Case genmMdb.geMdbVal
                        sErr &= "LpVal.mdb (代価)" & vbCrLf
                End Select
            End If
        Next
        If Len(sErr) > 0 Then
            MsgBox(sErr & "のバージョンが違うため開く事ができません。", MsgBoxStyle.Critical, gsTitle)
            Return 1
        End If

        Return 0

PROC_ERR:
        Select Case Err.Number
            Case 3044, 3045, 3356 'File Not Found or lock
                MsgBox("関連アプリケーションを終了してください", MsgBoxStyle.Critical, gsTitle)
                Return 2
            Case Else ' エラー表示 
                MsgBox(Err.Description, MsgBoxStyle.Critical, gsTitle)
        End Select
        Return 1
    End Function

    ''' <summary>
    ''' sArea must be "a,b,c;d,e,f" (min;max) and sVer "x,y,z". The last two parts are zero-padded
    ''' to two digits and the strings are compared as text, e.g. range "1,2,3;1,10,0" with version
    ''' "1,5,7" gives "10203" &lt;= "10507" &lt;= "11000", which is True. Any other shape or a
    ''' conversion error leaves the default False.
    ''' </summary>
    Private Function MB_VersionInArea(ByRef sArea As String, ByRef sVer As String) As Boolean
        Dim sList() As String
        Dim sList2() As String
        Dim sMin As String
        Dim sMax As String
        Dim sBase As String

        On Error GoTo PROC_ERR
        sList = Split(sArea, ";")
        If UBound(sList, 1) <> 1 Then Exit Function

        sList2 = Split(sList(0), ",")
        If UBound(sList2, 1) <> 2 Then Exit Function

        sMin = sList2(0) & Format(CInt(sList2(1)), "00") & Format(CInt(sList2(2)), "00")

        sList2 = Split(sList(1), ",")
        If UBound(sList2, 1) <> 2 Then Exit Function

        sMax = sList2(0) & Format(CInt(sList2(1)), "00") & Format(CInt(sList2(2)), "00")

        sList2 = Split(sVer, ",")
        If UBound(sList2, 1) <> 2 Then Exit Function

        sBase = sList2(0) & Format(CInt(sList2(1)), "00") & Format(CInt(sList2(2)), "00")

        MB_VersionInArea = ((sMin <= sBase) And (sMax >= sBase))
        Exit Function

PROC_ERR:
        Err.Clear()
    End Function


End Module
