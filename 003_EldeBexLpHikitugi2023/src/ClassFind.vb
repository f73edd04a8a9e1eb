''' <summary>
''' Copies the search dictionary and option tables from a source database into a target database for
''' the current year and for the previous year. The caller sets paths, years and the progress band
''' through the properties, then calls OldToNew or OldToNewLastYear. Both public methods check the
''' source and target years, then hand off to OldToNewFrom2008, which opens both databases, copies
''' the FindDictionary and Option tables and moves the wait form's progress bar. The last-year path
''' first moves any existing target file aside as a backup and puts a fresh copy from the CD path in
''' its place. On success the matching NeedCompact property reads True.
''' </summary>
Friend Class ClassFind
    Dim msSourcePath As String
    Dim msTargetPathLastYear As String
    Dim msTargetPath As String
    Dim msSourceCDPathLastYear As String
    Dim mnSourceYear As Integer
    Dim mnTargetYearLastYear As Integer
    Dim mnTargetYear As Integer
    Dim mbNeedCompactLastYear As Boolean
    Dim mbNeedCompact As Boolean

    ''' <summary>
    ''' These two fields are the lower and upper ends of the wait form's progress band. ShowPercent
    ''' maps each step's 0 to 100 value into this band.
    ''' </summary>
    Dim mnPerArea1 As Integer
    Dim mnPerArea2 As Integer

    Friend Property SourcePath() As String
        Get
            Return msSourcePath
        End Get
        Set(ByVal sPath As String)
            msSourcePath = sPath
        End Set
    End Property
    Friend Property TargetPathLastYear() As String
        Get
            Return msTargetPathLastYear
        End Get
        Set(ByVal sPath As String)
            msTargetPathLastYear = sPath
        End Set
    End Property
    Friend Property TargetPath() As String
        Get
            Return msTargetPath
        End Get
        Set(ByVal sPath As String)
            msTargetPath = sPath
        End Set
    End Property
    Friend Property SourceCDPathLastYear() As String
        Get
            Return msSourceCDPathLastYear
        End Get
        Set(ByVal sPath As String)
            msSourceCDPathLastYear = sPath
        End Set
    End Property
    Friend Property SourceYear() As Integer
        Get
            Return mnSourceYear
        End Get
        Set(ByVal nYear As Integer)
            mnSourceYear = nYear
        End Set
    End Property
    Friend Property TargetYearLastYear() As Integer
        Get
            Return mnTargetYearLastYear
        End Get
        Set(ByVal nYear As Integer)
            mnTargetYearLastYear = nYear
        End Set
    End Property
    Friend Property TargetYear() As Integer
        Get
            Return mnTargetYear
        End Get
        Set(ByVal nYear As Integer)
            mnTargetYear = nYear
        End Set
    End Property
    Friend Property NeedCompactLastYear() As Boolean
        Get
            Return mbNeedCompactLastYear
        End Get
        Set(ByVal bNeedCompactLastYear As Boolean)
            mbNeedCompactLastYear = bNeedCompactLastYear
        End Set
    End Property
    Friend Property NeedCompact() As Boolean
        Get
            Return mbNeedCompact
        End Get
        Set(ByVal bNeedCompact As Boolean)
            mbNeedCompact = bNeedCompact
        End Set
    End Property
    Friend WriteOnly Property PerRange1() As Integer
        Set(ByVal nPer As Integer)
            mnPerArea1 = nPer
        End Set
    End Property
    Friend WriteOnly Property PerRange2() As Integer
        Set(ByVal nPer As Integer)
            mnPerArea2 = nPer
        End Set
    End Property
    Private Sub ShowPercent(ByVal nPercent As Integer)
        ' For example, with PerRange1 = 20 and PerRange2 = 60, a step at 50 shows Int(40 * 50 /
        ' 100) + 20 = 40.
        frmWait.SetPercent(CInt(Int((mnPerArea2 - mnPerArea1) * nPercent / 100) + mnPerArea1))
    End Sub

    '古いDBを新しいDBへ更新（昨年分）
    Friend Sub OldToNewLastYear()
        ' A target year below 2008 does nothing. Source years outside 1997 to 2099 match no case,
        ' so they also do nothing.
        If mnTargetYearLastYear < 2008 Then Exit Sub

        Select Case mnSourceYear
            Case 1997 To 2006
                Exit Sub
            ' The last-year path accepts a 2007 source. OldToNew below needs 2008 or later.
            Case 2007 To 2099
                '仕上がり年が2008年より前なら、2008年以降に変換
                Call OldToNewLastYearFrom2008(mnSourceYear, mnTargetYearLastYear, _
                                              msSourcePath, msTargetPathLastYear, _
                                              mbNeedCompactLastYear)
        End Select
    End Sub

    '古いDBを新しいDBへ更新
    Friend Sub OldToNew()
        If mnTargetYear < 2008 Then Exit Sub

        Select Case mnSourceYear
            Case 1997 To 2007
                Exit Sub
            ' bAllCopy is False, so only FindDictionary rows matching the condition are copied,
            ' not the whole table.
            Case 2008 To 2099
                '仕上がり年が2008年より前なら、2008年以降に変換
                Call OldToNewFrom2008(mnSourceYear, mnTargetYear, _
                                      msSourcePath, msTargetPath, _
                                      mbNeedCompact, False)
        End Select
    End Sub

    '2007年以前の仕上り年までのMDBファイルを2008年以降仕様に変換（昨年分）
    Private Sub OldToNewLastYearFrom2008(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, _
                                   ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        ' Any failing step raises its error to the caller, so the later steps do not run.
        On Error GoTo 0

        '上塗りコピー先を移動
        If System.IO.File.Exists(sTargetPath) And Len(gsToday) > 0 Then
            '古いものを削除
            DeleteFile(GetFilePath(sTargetPath), "LpFind" & gsToday & ".Old")
            ' The old backup with the same name is deleted first, because File.Move fails if the
            ' destination exists. Moving the file frees the target name, so the CD copy below
            ' runs.
            System.IO.File.Move(sTargetPath, GetFilePath(sTargetPath) & "LpFind" & gsToday & ".Old")
        End If

        'フォルダが存在しないなら作成
        If System.IO.Directory.Exists(GetFilePath(sTargetPath)) = False Then
            System.IO.Directory.CreateDirectory(GetFilePath(sTargetPath))   'フォルダ作成
        End If

        ' If gsToday is empty and the target already exists, no backup is made. The existing file
        ' is kept and written into.
        If System.IO.File.Exists(sTargetPath) = False Then  'なければ
            System.IO.File.Copy(msSourceCDPathLastYear, sTargetPath)              'CDからコピー
            ' A file copied from a CD can keep its read-only attribute. The attribute must be
            ' cleared before the tables can be written.
            System.IO.File.SetAttributes(sTargetPath, System.IO.File.GetAttributes(sTargetPath) And Not System.IO.FileAttributes.ReadOnly)    '読み取り専用を解除
            gclsHandleDao.ChangeMdb(sTargetPath)
        End If

        ' bAllCopy True copies every FindDictionary row into the freshly laid-down file.
        Call OldToNewFrom2008(nSourceYear, nTargetYear, _
                              sSourcePath, sTargetPath, _
                              bNeedCompact, True)
        ' Under On Error GoTo 0, errors have already propagated by this point. This only clears
        ' any leftover Err state.
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    '2007年以前の仕上り年までのMDBファイルを2008年以降仕様に変換
    Private Sub OldToNewFrom2008(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, _
                                   ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean, _
                                   ByVal bAllCopy As Boolean)
        Dim clsSource As New ClassHandleDatabase
        Dim clsTarget As New ClassHandleDatabase
        Dim sTName As String, sCon As String, sOption As String

        On Error GoTo L_Err

        '変換先、変換元とも存在してない場合は終了
        If System.IO.File.Exists(sSourcePath) = False Then Exit Sub
        ' A missing file exits quietly. bNeedCompact is left unchanged and the progress bar does
        ' not reach 100.
        If System.IO.File.Exists(sTargetPath) = False Then Exit Sub
        Call ShowPercent(10)

        'データベースをオープン（一応すべてのテーブルを更新する）
        clsSource.ConnectionPath = sSourcePath
        clsSource.ConnectionOpen()
        clsTarget.ConnectionPath = sTargetPath
        clsTarget.ConnectionOpen()
        Call ShowPercent(20)

        'テーブルごとデータを移す
        If bAllCopy = True Then
            sTName = "FindDictionary" : sCon = "" : sOption = ""
            Call CopyTable(clsSource, clsTarget, sTName, sCon, sOption)
        Else
            '不動産搬出入の時は使用フラグ持ってるテーブルだけ使用
            sTName = "FindDictionary" : sCon = "(DefaultValue=False)" : sOption = ""
            ' A non-empty condition string is passed to CopyTable here, where the all-copy branch
            ' passes an empty one.
            Call CopyTable(clsSource, clsTarget, sTName, sCon, sOption)
        End If
        ' Failures in CopyTable show up through the target's last error number. Raising it jumps
        ' to L_Err, so the Option table is not copied.
        If clsTarget.GetLastErrNumber <> 0 Then Err.Raise(clsTarget.GetLastErrNumber, , clsTarget.GetLastErrDescription)
        Call ShowPercent(50)

        sTName = "Option" : sCon = "" : sOption = ""
        Call CopyTable(clsSource, clsTarget, sTName, sCon, sOption)
        If clsTarget.GetLastErrNumber <> 0 Then Err.Raise(clsTarget.GetLastErrNumber, , clsTarget.GetLastErrDescription)
        Call ShowPercent(80)


        'クローズ
        clsSource.ConnectionClose()
        clsSource.ConnectionDispose()
        clsTarget.ConnectionClose()
        clsTarget.ConnectionDispose()
        Call ShowPercent(100)

        ' The parameter is ByRef all the way through, so this sets mbNeedCompact or
        ' mbNeedCompactLastYear, whichever the caller passed in.
        bNeedCompact = True
        Exit Sub
L_Err:
        ' The exception is captured before cleanup so that the original error is the one rethrown.
        Dim exErr As Exception = Err.GetException()
        If Not (clsSource Is Nothing) Then clsSource.ConnectionClose() : clsSource.ConnectionDispose()
        If Not (clsTarget Is Nothing) Then clsTarget.ConnectionClose() : clsTarget.ConnectionDispose()
        ' The progress bar is pushed to 100 on failure as well, matching the success path.
        Call ShowPercent(100)
        ' The rethrow reaches the public caller. For the last-year path it also passes through
        ' OldToNewLastYearFrom2008 unhandled.
        Throw exErr
    End Sub
End Class
