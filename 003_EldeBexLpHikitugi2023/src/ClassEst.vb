' Moves data from an older year's databases into a newer year's. OldToNew picks a route by source
' year: it first copies the main database's tables, then handles the work database. For 2020 on it
' copies the work tables; for 2006–2019 it registers estimate files listed in the old EstIndex.
' Callers set the paths, years and PerRange1/PerRange2 before calling. Each step opens two
' database handles and closes them on success and on error. On failure it moves the progress bar
' to the end of its phase and rethrows.
Imports System.Threading
Imports System.IO
Imports System.Data

Friend Class ClassEst
    Private msSourcePath As String
    Private msTargetPath As String
    Private msWorkSourcePath As String
    Private msWorkTargetPath As String
    Private mnSourceYear As Integer
    Private mnTargetYear As Integer
    ''' <summary>
    ''' Set True by OldToNewFrom2006 after a full table copy and never cleared in this class, so
    ''' callers read it afterwards to decide on compaction.
    ''' </summary>
    Private mbNeedCompact As Boolean
    ''' <summary>
    ''' Lower and upper ends of the band of frmWait's bar that this class owns; ShowPercent scales
    ''' each phase's 0–100 into it.
    ''' </summary>
    Private mnPerArea1 As Integer
    Private mnPerArea2 As Integer

    Friend Property SourcePath As String
        Get
            SourcePath = msSourcePath
        End Get
        Set(value As String)
            msSourcePath = value
        End Set
    End Property

    Friend Property TargetPath As String
        Get
            TargetPath = msTargetPath
        End Get
        Set(value As String)
            msTargetPath = value
        End Set
    End Property

    '***********************
    Friend WriteOnly Property WorkSourcePath As String
        Set(value As String)
            msWorkSourcePath = value
        End Set
    End Property

    Friend WriteOnly Property WorkTargetPath As String
        Set(value As String)
            msWorkTargetPath = value
        End Set
    End Property

    Friend Property SourceYear As Integer
        Get
            SourceYear = mnSourceYear
        End Get
        Set(value As Integer)
            mnSourceYear = value
        End Set
    End Property
    Friend Property TargetYear As Integer
        Get
            TargetYear = mnTargetYear
        End Get
        Set(value As Integer)
            mnTargetYear = value
        End Set
    End Property

    Friend Property NeedCompact As Boolean
        Get
            NeedCompact = mbNeedCompact
        End Get
        Set(value As Boolean)
            mbNeedCompact = value
        End Set
    End Property

    Friend WriteOnly Property PerRange1 As Integer
        Set(value As Integer)
            mnPerArea1 = value
        End Set
    End Property

    Friend WriteOnly Property PerRange2 As Integer
        Set(value As Integer)
            mnPerArea2 = value
        End Set
    End Property
    '***********************

    Private Sub ShowPercent(ByVal nPercent As Integer)
        ' Example: with PerRange1=20 and PerRange2=80, ShowPercent(50) gives Int(60*50/100)+20 =
        ' 50. If both are left at 0, every call shows 0.
        frmWait.SetPercent(Int((mnPerArea2 - mnPerArea1) * nPercent / 100) + mnPerArea1)
    End Sub

    'データを移行
    Friend Sub OldToNew()
        'データ部分

        Select Case mnSourceYear
            ' Years outside 2006–2099 fall through both cases, so nothing is moved and no error is
            ' raised.
            Case 2006 To 2019
                ' The fields are passed ByRef, so setting bNeedCompact inside also sets
                ' mbNeedCompact.
                OldToNewFrom2006(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
                OldToNewWorkFrom2006(mnSourceYear, mnTargetYear, msWorkSourcePath, msWorkTargetPath)

            Case 2020 To 2099
                OldToNewFrom2006(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
                OldToNewWorkFrom2020(mnSourceYear, mnTargetYear, msWorkSourcePath, msWorkTargetPath)
        End Select
    End Sub

    ''' <summary>
    ''' Copies every table but VERSION into the target database, filling 0-60 of the bar. Any error,
    ''' or a table that fails to copy, closes both connections and is passed on to the caller.
    ''' </summary>
    Private Sub OldToNewFrom2006(ByRef nSourceYear As Integer,
                                 ByRef nTargetYear As Integer,
                                 ByRef sSourcePath As String,
                                 ByRef sTargetPath As String,
                                 ByRef bNeedCompact As Boolean)
        Dim i As Integer
        Dim h1 As Handle.ClassHandleDatabase
        Dim h2 As Handle.ClassHandleDatabase
        h1 = New Handle.ClassHandleDatabase
        h2 = New Handle.ClassHandleDatabase

        On Error GoTo Err_Renamed

        ShowPercent(0)

        ' If either database file is missing, the whole step is skipped quietly: the bar jumps to
        ' the end of its phase and NeedCompact keeps its value.
        If Not System.IO.File.Exists(sSourcePath) Or Not System.IO.File.Exists(sTargetPath) Then
            ShowPercent(60)
            Exit Sub
        End If

        '読込関連
        ShowPercent(10)
        h1.ConnectionPath = sSourcePath
        h1.ConnectionOpen()
        h2.ConnectionPath = sTargetPath
        h2.ConnectionOpen()

        Dim Tbls() As String = h1.GetDbTableNames()
        For i = 0 To Tbls.Length - 1
            ' Maps table progress into 20–60 of this phase. With 4 tables, i=0 gives Int(10)+20=30
            ' and i=3 gives 60; VERSION still counts toward the total.
            ShowPercent(Int((i + 1) / Tbls.Length * 40) + 20)
            Select Case UCase(Tbls(i))
                Case "VERSION"
                    '更新しない
                Case Else
                    Call CopyTable(h1, h2, Tbls(i), "", "")
                    ' Copy failures are read from h2's last error number rather than caught as
                    ' exceptions; raising them here sends control to Err_Renamed so both handles
                    ' get closed.
                    If h2.GetLastErrNumber <> 0 Then Err.Raise(h2.GetLastErrNumber, , h2.GetLastErrDescription)
            End Select
        Next i

        h1.ConnectionClose()
        h1.ConnectionDispose()
        h2.ConnectionClose()
        h2.ConnectionDispose()
        ' Only reached when every table copied without an error, so the compaction flag below is
        ' set only for a complete copy.
        ShowPercent(60)

        'コンパクト必要。書き込みのため。
        bNeedCompact = True

        Exit Sub
Err_Renamed:
        ' The exception is captured before the cleanup calls so that the original failure, not a
        ' later one, is rethrown to OldToNew's caller.
        Dim exErr As Exception = Err.GetException()
        If Not h1 Is Nothing Then
            h1.ConnectionClose()
            h1.ConnectionDispose()
        End If
        If Not h2 Is Nothing Then
            h2.ConnectionClose()
            h2.ConnectionDispose()
        End If

        ShowPercent(60)
        Throw exErr
    End Sub
    ''' <summary>
    ''' Work-database counterpart for 2020 and later sources. It fills 60–100 of the bar, also skips
    ''' VERSION and missing files, and leaves the compaction flag unchanged.
    ''' </summary>
    Private Sub OldToNewWorkFrom2020(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String)
        Dim i As Integer
        Dim h1 As Handle.ClassHandleDatabase
        Dim h2 As Handle.ClassHandleDatabase
        h1 = New Handle.ClassHandleDatabase
        h2 = New Handle.ClassHandleDatabase

        On Error GoTo Err_Renamed
        If Not System.IO.File.Exists(sSourcePath) Or Not System.IO.File.Exists(sTargetPath) Then
            ShowPercent(100)
            Exit Sub
        End If

        '読込関連
        h1.ConnectionPath = sSourcePath
        h1.ConnectionOpen()
        h2.ConnectionPath = sTargetPath
        h2.ConnectionOpen()

        Dim Tbls() As String = h1.GetDbTableNames()
        For i = 0 To Tbls.Length - 1
            ' Same scaling shifted to 60–100; with 2 tables the bar shows 80, then 100.
            ShowPercent(Int((i + 1) / Tbls.Length * 40) + 60)
            Select Case UCase(Tbls(i))
                Case "VERSION"
                    '更新しない
                Case Else
                    Call CopyTable(h1, h2, Tbls(i), "", "")
                    If h2.GetLastErrNumber <> 0 Then Err.Raise(h2.GetLastErrNumber, , h2.GetLastErrDescription)
            End Select
        Next i

        h1.ConnectionClose()
        h1.ConnectionDispose()
        h2.ConnectionClose()
        h2.ConnectionDispose()

        ShowPercent(100)
        Exit Sub
Err_Renamed:
        Dim exErr As Exception = Err.GetException()
        If Not h1 Is Nothing Then
            h1.ConnectionClose()
            h1.ConnectionDispose()
        End If
        If Not h2 Is Nothing Then
            h2.ConnectionClose()
            h2.ConnectionDispose()
        End If

        ShowPercent(100)
        Throw exErr
    End Sub

    ''' <summary>
    ''' Work-database route for 2006–2019 sources. Instead of copying tables, it hands each estimate
    ''' file listed in the source EstIndex to ClassEstGetCover, which was built on the target
    ''' handle.
    ''' </summary>
    Private Sub OldToNewWorkFrom2006(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String)
        Dim hCover As ClassEstGetCover

        Dim h1 As Handle.ClassHandleDatabase
        Dim h2 As Handle.ClassHandleDatabase
        h1 = New Handle.ClassHandleDatabase
        h2 = New Handle.ClassHandleDatabase

        On Error GoTo Err_Renamed
        ShowPercent(60)

        If Not System.IO.File.Exists(sSourcePath) Or Not System.IO.File.Exists(sTargetPath) Then
            ShowPercent(100)
            Exit Sub
        End If

        ShowPercent(60)

        '読込関連
        h1.ConnectionPath = sSourcePath
        h1.ConnectionOpen()
        h2.ConnectionPath = sTargetPath
        h2.ConnectionOpen()

        hCover = New ClassEstGetCover(h2)
        Dim Tbls() As String = h1.GetDbTableNames()
        Dim nCode As Integer
        Dim sEstPath As String
        Dim sEstFileName As String
        ' Rows come from the source EstIndex; EstPath and EstFileName are joined directly to form
        ' the file's full path.
        Using h1Reader As DataTable = h1.DataTable("SELECT * FROM EstIndex")
            For i As Integer = 0 To h1Reader.Rows.Count - 1
                sEstPath = mdlProc.ThatsNull(h1Reader.Rows(i).Item("EstPath"))
                sEstFileName = mdlProc.ThatsNull(h1Reader.Rows(i).Item("EstFileName"))
                ' Rows whose joined path is empty, or whose file is no longer on disk, are
                ' skipped.
                If (sEstPath & sEstFileName).Length > 0 Then
                    If System.IO.File.Exists(sEstPath & sEstFileName) Then
                        ' Quotes are doubled so names containing an apostrophe stay valid SQL
                        ' literals; the lookup needs both path and file name to match in the
                        ' target.
                        nCode = h2.ExecuteScalarInteger("SELECT EstCode FROM EstIndex WHERE EstPath='" & sEstPath.Replace("'", "''") & "' AND EstFileName='" & sEstFileName.Replace("'", "''") & "'")
                        ' A result of 0 is taken to mean the target EstIndex has no such entry, so
                        ' only unregistered files are added.
                        If nCode = 0 Then
                            '同一ファイル名を保有していない場合
                            hCover.Add(sEstPath & sEstFileName)
                            ' CInt rounds instead of truncating. With 8 rows, i=3 gives 3/8*40 =
                            ' 15, so 75. The bar only moves on rows that are added.
                            ShowPercent(CInt(i / h1Reader.Rows.Count * 40) + 60)
                        End If
                    End If
                End If
            Next
        End Using

        '概要コードの読み込みの終了待ち
        Thread.Sleep(100)
        ' hCover must finish and close before h2 is closed, since it was constructed on h2.
        hCover.WaitEndProc()
        hCover.Close()
        hCover = Nothing

        h1.ConnectionClose()
        h1.ConnectionDispose()
        h2.ConnectionClose()
        h2.ConnectionDispose()

        '処理が行われたら100%を表示
        ShowPercent(100)

        ' The secondary text on frmWait is cleared only on success; the error path leaves it as it
        ' was.
        frmWait.SetTextB("")

        Exit Sub
Err_Renamed:
        Dim exErr As Exception = Err.GetException()
        ' hCover is still Nothing if the failure came before it was constructed; otherwise it is
        ' waited on and closed before its handle goes.
        If Not hCover Is Nothing Then
            hCover.WaitEndProc()
            hCover.Close()
            hCover = Nothing
        End If

        If Not h1 Is Nothing Then
            h1.ConnectionClose()
            h1.ConnectionDispose()
        End If
        If Not h2 Is Nothing Then
            h2.ConnectionClose()
            h2.ConnectionDispose()
        End If

        'エラー発生時は100%
        ShowPercent(100)
        Throw exErr
    End Sub
End Class
