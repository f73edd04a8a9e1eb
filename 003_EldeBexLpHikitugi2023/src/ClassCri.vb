''' <summary>
''' Carries data from an older-year price database into a new-year one, in two flows chosen by the
''' source year. OldToNewLastYear rebuilds a last-year target file: it backs up any existing file,
''' seeds a missing one from SourceCDPathLastYear, and copies nearly every table. OldToNew merges
''' selected tables, Cri_Ind index rows, area names and price columns into a target that must
''' already exist. Callers set the path, year and progress-band properties first; each routine opens
''' its own source and target connections, reports progress scaled into the PerRange1–PerRange2
''' band, and closes both connections on the normal and the error path. On success a routine sets
''' its NeedCompact flag to True; errors are rethrown, except in the helpers that renumber Cri_Ind,
''' copy area names and adjust the Cri_Ind end code, which swallow them.
''' </summary>
Friend Class ClassCri
#Region "メンバー変数"
    ''' <summary>
    ''' Source database file passed to every migration routine; when it does not exist, each routine
    ''' shows 100% and returns without touching the target.
    ''' </summary>
    Dim msSourcePath As String
    ''' <summary>
    ''' Target of the last-year flow; an existing file here is moved aside as LpCri plus gsToday
    ''' plus .Old in the same folder before the rebuild, but only when gsToday is non-empty.
    ''' </summary>
    Dim msTargetPathLastYear As String
    ''' <summary>
    ''' Target of OldToNew; it is never created here, so OldToNewFrom2002 and OldToNewFrom2004
    ''' return at once when it is missing.
    ''' </summary>
    Dim msTargetPath As String
    ''' <summary>
    ''' Template file copied to the last-year target when no target file exists there; the copy then
    ''' has its ReadOnly attribute removed before use.
    ''' </summary>
    Dim msSourceCDPathLastYear As String
    ''' <summary>
    ''' Read only by OldToNewLastYearFrom2003, which takes area names from this file's Environ
    ''' table; when the file is missing, that step is skipped.
    ''' </summary>
    Dim msSet1Path As String
    ''' <summary>
    ''' Chooses the routine; for example, 2004 runs OldToNewLastYearFrom2004 and OldToNewFrom2004,
    ''' while 2002 makes OldToNewLastYear do nothing and OldToNew run OldToNewFrom2002.
    ''' </summary>
    Dim mnSourceYear As Integer
    Dim mnTargetYearLastYear As Integer
    Dim mnTargetYear As Integer
    ''' <summary>
    ''' Set to True by a routine only after it finishes; nothing in the class sets them back to
    ''' False, so a reused instance keeps True from an earlier run.
    ''' </summary>
    Dim mbNeedCompactLastYear As Boolean
    Dim mbNeedCompact As Boolean

    ''' <summary>
    ''' Lower and upper ends of the band into which ShowPercent maps 0–100; both default to 0, and
    ''' then every progress call shows 0.
    ''' </summary>
    Dim mnPerArea1 As Integer
    Dim mnPerArea2 As Integer

    ''' <summary>
    ''' Comma-led list of Cri/Cri_KB price column numbers filled wholesale by OldToNewFrom2004, such
    ''' as ",2,5"; it is only ever appended to, so repeated runs keep growing it.
    ''' </summary>
    Dim msAutoHitutugiPriceNo As String
#End Region

#Region "プロパティ"
    Friend Property SourcePath As String
        Get
            Return msSourcePath
        End Get
        Set(ByVal Value As String)
            msSourcePath = Value
        End Set
    End Property

    Friend Property TargetPathLastYear As String
        Get
            Return msTargetPathLastYear
        End Get
        Set(ByVal Value As String)
            msTargetPathLastYear = Value
        End Set
    End Property

    Friend Property TargetPath As String
        Get
            Return msTargetPath
        End Get
        Set(ByVal Value As String)
            msTargetPath = Value
        End Set
    End Property

    Friend Property SourceCDPathLastYear As String
        Get
            Return msSourceCDPathLastYear
        End Get
        Set(ByVal Value As String)
            msSourceCDPathLastYear = Value
        End Set
    End Property

    Friend Property SourceYear As Integer
        Get
            Return mnSourceYear
        End Get
        Set(ByVal Value As Integer)
            mnSourceYear = Value
        End Set
    End Property

    Friend Property TargetYearLastYear As Integer
        Get
            Return mnTargetYearLastYear
        End Get
        Set(ByVal Value As Integer)
            mnTargetYearLastYear = Value
        End Set
    End Property

    Friend Property TargetYear As Integer
        Get
            Return mnTargetYear
        End Get
        Set(ByVal Value As Integer)
            mnTargetYear = Value
        End Set
    End Property

    Friend Property NeedCompactLastYear As Boolean
        Get
            Return mbNeedCompactLastYear
        End Get
        Set(ByVal Value As Boolean)
            mbNeedCompactLastYear = Value
        End Set
    End Property

    Friend Property NeedCompact As Boolean
        Get
            Return mbNeedCompact
        End Get
        Set(ByVal Value As Boolean)
            mbNeedCompact = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only; it must be set before a migration starts, because ShowPercent reads the band at
    ''' every step.
    ''' </summary>
    Friend WriteOnly Property PerRange1 As Integer
        Set(ByVal value As Integer)
            mnPerArea1 = value
        End Set
    End Property

    Friend WriteOnly Property PerRange2 As Integer
        Set(ByVal value As Integer)
            mnPerArea2 = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until OldToNewFrom2004 appends its first price number.
    ''' </summary>
    Friend ReadOnly Property AutoHitutugiPriceNo As String
        Get
            Return msAutoHitutugiPriceNo
        End Get
    End Property

    ''' <summary>
    ''' Backs msSet1Path, the file that OldToNewLastYearFrom2003 opens to merge area names.
    ''' </summary>
    Friend Property SourceSetPath As String
        Get
            Return msSet1Path
        End Get
        Set(ByVal Value As String)
            msSet1Path = Value
        End Set
    End Property
#End Region

#Region "公開関数"
    ''' <summary>
    ''' CInt rounds to the nearest whole number; the callers pass values already cut by Int, so
    ''' nothing is lost here.
    ''' </summary>
    Private Sub ShowPercent(ByVal nPercent As Double)
        ShowPercent(CInt(nPercent))
    End Sub

    ''' <summary>
    ''' Maps a 0–100 step into the band as Int((upper − lower) × p / 100) + lower; with lower 20,
    ''' upper 60 and p 35 this is Int(14) + 20 = 34, p 0 gives 20 and p 100 gives 60.
    ''' </summary>
    Private Sub ShowPercent(ByVal nPercent As Integer)
        frmWait.SetPercent(CInt(Int((mnPerArea2 - mnPerArea1) * nPercent / 100.0) + mnPerArea1))
    End Sub

    ''' <summary>
    ''' Dispatches on the source year using the last-year path, target year and compaction flag; a
    ''' source year before 2003 or after 2099 matches no case, so nothing happens.
    ''' </summary>
    Friend Sub OldToNewLastYear()
        '-リフレッシュ(工事書き出し用)
        Select Case mnSourceYear
            Case 2003
                OldToNewLastYearFrom2003(mnSourceYear, mnTargetYearLastYear, msSourcePath, msTargetPathLastYear, mbNeedCompactLastYear)
            Case 2004
                OldToNewLastYearFrom2004(mnSourceYear, mnTargetYearLastYear, msSourcePath, msTargetPathLastYear, mbNeedCompactLastYear)
            Case 2005 To 2099
                OldToNewLastYearFrom2005(mnSourceYear, mnTargetYearLastYear, msSourcePath, msTargetPathLastYear, mbNeedCompactLastYear)
        End Select
    End Sub

    ''' <summary>
    ''' Source years 2000–2003 go to OldToNewFrom2002 and 2004–2099 to OldToNewFrom2004; any other
    ''' year does nothing.
    ''' </summary>
    Friend Sub OldToNew()
        Select Case mnSourceYear
            Case 2000 To 2003
                OldToNewFrom2002(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
            Case 2004 To 2099
                OldToNewFrom2004(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
        End Select
    End Sub
#End Region

#Region "非公開関数"
    ''' <summary>
    ''' Rebuilds the last-year target from a source of 2005 or later. It backs up and reseeds the
    ''' target, adds any PriceN columns that the source's CRI_BASE has beyond Price1, and copies
    ''' every table except the change-code and holiday tables. The Version comment is handled
    ''' separately. Progress runs 0, 5, 10, then 20–80 over the tables, then 90 and 100.
    ''' </summary>
    Private Sub OldToNewLastYearFrom2005(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        'インスタンス作成
        Dim clsDbSource As New classHandleDatabase
        Dim clsDbTarget As New classHandleDatabase

        'エラー時ラベル
        On Error GoTo ErrorExit

        '進行状況
        ShowPercent(0)

        'コピー元Mdb存在チェック
        If Not IO.File.Exists(sSourcePath) Then
            ShowPercent(100)
            Exit Sub
        End If

        '進行状況
        ShowPercent(5)

        'コピー先Mdbを退避
        If IO.File.Exists(sTargetPath) AndAlso Len(gsToday) > 0 Then
            ' The old backup of the same name is removed first, because File.Move throws when the
            ' destination exists. After the move, the target no longer exists, so the block below
            ' always makes a fresh copy from the template whenever a backup was taken.
            DeleteFile(GetFilePath(sTargetPath), "LpCri" & gsToday & ".Old")
            IO.File.Move(sTargetPath, GetFilePath(sTargetPath) & "LpCri" & gsToday & ".Old")
        End If

        'コピー先フォルダが無かったら作成
        If IO.Directory.Exists(GetFilePath(sTargetPath)) = False Then
            ' The folder must exist before File.Copy, which does not create directories.
            IO.Directory.CreateDirectory(GetFilePath(sTargetPath))
        End If

        'コピー先Mdbが存在しないとき
        If Not IO.File.Exists(sTargetPath) Then
            '新規作成
            System.IO.File.Copy(msSourceCDPathLastYear, sTargetPath)
            '書込み禁止属性を解除
            Dim attr As System.IO.FileAttributes
            ' File.Copy carries over the template's attributes, so a read-only template would give
            ' a read-only target; the ReadOnly bit is cleared while all other attributes are kept.
            attr = System.IO.File.GetAttributes(sTargetPath)
            attr = attr And Not System.IO.FileAttributes.ReadOnly
            System.IO.File.SetAttributes(sTargetPath, attr)

            '----------システムテーブルの修正(新規作成時に施工パスがCDになっている為)
            gclsHandleDao.ChangeMdb(sTargetPath)
        End If

        '進行状況
        ShowPercent(10)

        'DB接続
        clsDbSource.ConnectionPath = sSourcePath
        ' Both connections are opened only after the target file is in place and ChangeMdb has run
        ' on it.
        clsDbSource.ConnectionOpen()
        clsDbTarget.ConnectionPath = sTargetPath
        clsDbTarget.ConnectionOpen()

        '-価格フィールドの作成
        Dim nPriceCnt As Integer
        Dim sqlCreate As String
        Dim nRange As Integer = 1
        Dim i As Integer
        Dim sTableNames() As String
        ' Finds the highest PriceN suffix among CRI_BASE fields whose first five letters are PRICE
        ' in any case; with Price1 to Price12, nRange becomes 12. nRange starts at 1, so a table
        ' with only Price1 adds nothing.
        For Each PriceValue In clsDbSource.GetDbFieldNames("CRI_BASE")
            If UCase(Left(PriceValue, 5)) = "PRICE" Then
                If ThatsNullNum(Mid(PriceValue, 6)) > nRange Then
                    nRange = ThatsNullInt(Mid(PriceValue, 6))
                End If
            End If
        Next
        For nPriceCnt = 2 To nRange
            ' The loop starts at 2, so Price1 is never added here. Each table is checked on its
            ' own, so a column already present in one table does not stop it being added to the
            ' other. CRI_BASE gets DOUBLE columns, Cri_Base_Ind gets Text(255), and both are added
            ' before any table is copied.
            If Not clsDbTarget.IsExistDbField("CRI_BASE", "Price" & nPriceCnt.ToString) Then
                sqlCreate = "ALTER TABLE CRI_BASE ADD COLUMN Price" & nPriceCnt.ToString & " DOUBLE;"
                clsDbTarget.Execute(sqlCreate)
            End If
            If Not clsDbTarget.IsExistDbField("Cri_Base_Ind", "Price" & nPriceCnt.ToString) Then
                sqlCreate = "ALTER TABLE Cri_Base_Ind ADD COLUMN Price" & nPriceCnt.ToString & " Text(255);"
                clsDbTarget.Execute(sqlCreate)
            End If
        Next

        'すべてのテーブルをコピー
        sTableNames = clsDbSource.GetDbTableNames()
        ' Progress over the tables is Int((i + 1) / count × 60) + 20; with four tables it shows
        ' 35, 50, 65 and then 80.
        For i = 0 To sTableNames.Length - 1

            '進行
            ShowPercent(Int((i + 1) / sTableNames.Length * 60) + 20)

            Select Case UCase(sTableNames(i))
                ' These three tables are not copied, so the target keeps whatever the template or
                ' the existing file held.
                Case "CHANGECODE", "CRI_HOLIDAYSIJYOU", "CRI_HOLIDAYHYOJYUN"
                    '更新履歴は含まない
                Case "VERSION"
                    '更新履歴は追記する
                    Dim sVerComment As String
                    ' The target's Version comment is overwritten by the source's, with single
                    ' quotes doubled for the SQL literal; an empty source comment leaves the
                    ' target unchanged.
                    sVerComment = clsDbSource.ExecuteScalarString("SELECT Comment FROM Version;")
                    If sVerComment.Length > 0 Then
                        clsDbTarget.Execute("UPDATE Version SET Comment='" & Replace(sVerComment, "'", "''") & "';")
                    End If

                Case Else
                    CopyTable(clsDbSource, clsDbTarget, sTableNames(i), "", "")
                    ' A copy failure is read from the target's GetLastErrNumber and raised, so it
                    ' jumps to ErrorExit like any other error.
                    If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
            End Select
        Next

        '-Cri_Ind等に入っているCriIndexのエラーを修正
        ConvertCriIndUserCodeBug(clsDbTarget)

        '進行状況
        ShowPercent(90)

        'DB切断
        clsDbSource.ConnectionClose()
        ' Each connection is closed before it is disposed, and this happens only on the success
        ' path; the error path does the same below.
        clsDbSource.ConnectionDispose()
        clsDbTarget.ConnectionClose()
        clsDbTarget.ConnectionDispose()

        '進行状況
        ShowPercent(100)

        'コンパクトする
        bNeedCompact = True

        ' Without this exit, control would fall through into the error block and rethrow an empty
        ' error.
        Exit Sub

' Any error, or a table that fails to copy, closes both connections, shows 100 and is passed on to
' the caller, and the compaction flag stays as it was.
ErrorExit:
        ' Taken before the cleanup calls, so the exception rethrown is the one that caused the
        ' jump here.
        Dim exErr As Exception = Err.GetException()
        '進行状況
        If Not clsDbSource Is Nothing Then
            clsDbSource.ConnectionClose()
            clsDbSource.ConnectionDispose()
        End If
        If Not clsDbTarget Is Nothing Then
            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        ShowPercent(100)
        Throw exErr
    End Sub
    ''' <summary>
    ''' Same rebuild as the 2005 routine, but with no price-column step. It also leaves VERSION,
    ''' CRI_BASE and CRI_BASE_IND untouched as well as CHANGECODE; the holiday tables, if present,
    ''' go through the general copy.
    ''' </summary>
    Private Sub OldToNewLastYearFrom2004(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        'インスタンス作成
        Dim clsDbSource As New classHandleDatabase
        Dim clsDbTarget As New classHandleDatabase

        'エラー時ラベル
        On Error GoTo ErrorExit

        '進行状況
        ShowPercent(0)

        'コピー元Mdb存在チェック
        If Not IO.File.Exists(sSourcePath) Then
            ShowPercent(100)
            Exit Sub
        End If

        '進行状況
        ShowPercent(5)

        'コピー先Mdbを退避
        If IO.File.Exists(sTargetPath) AndAlso Len(gsToday) > 0 Then
            DeleteFile(GetFilePath(sTargetPath), "LpCri" & gsToday & ".Old")
            IO.File.Move(sTargetPath, GetFilePath(sTargetPath) & "LpCri" & gsToday & ".Old")
        End If

        'コピー先フォルダが無かったら作成
        If IO.Directory.Exists(GetFilePath(sTargetPath)) = False Then
            IO.Directory.CreateDirectory(GetFilePath(sTargetPath))
        End If

        'コピー先Mdbが存在しないとき
        If Not IO.File.Exists(sTargetPath) Then
            '新規作成
            System.IO.File.Copy(msSourceCDPathLastYear, sTargetPath)
            '書込み禁止属性を解除
            Dim attr As System.IO.FileAttributes
            attr = System.IO.File.GetAttributes(sTargetPath)
            attr = attr And Not System.IO.FileAttributes.ReadOnly
            System.IO.File.SetAttributes(sTargetPath, attr)

            '----------システムテーブルの修正(新規作成時に施工パスがCDになっている為)
            gclsHandleDao.ChangeMdb(sTargetPath)
        End If

        '進行状況
        ShowPercent(10)

        'DB接続
        clsDbSource.ConnectionPath = sSourcePath
        clsDbSource.ConnectionOpen()
        clsDbTarget.ConnectionPath = sTargetPath
        clsDbTarget.ConnectionOpen()

        '-テーブルをすべてコピー
        Dim i As Integer
        Dim sTableNames() As String
        sTableNames = clsDbSource.GetDbTableNames()
        ' Progress over the tables uses the same 20–80 spread as the 2005 routine, for example 40
        ' and 60 for the two tables of a two-table source.
        For i = 0 To sTableNames.Length - 1

            '進行
            ShowPercent(Int((i + 1) / sTableNames.Length * 60) + 20)

            Select Case UCase(sTableNames(i))
                Case "CHANGECODE", "VERSION", "CRI_BASE_IND", "CRI_BASE"
                    '更新履歴は含まない
                Case Else
                    CopyTable(clsDbSource, clsDbTarget, sTableNames(i), "", "")
                    If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
            End Select
        Next

        '-Cri_Ind等に入っているCriIndexのエラーを修正
        ConvertCriIndUserCodeBug(clsDbTarget)

        '進行状況
        ShowPercent(90)

        'DB切断
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()
        clsDbTarget.ConnectionClose()
        clsDbTarget.ConnectionDispose()

        '進行状況
        ShowPercent(100)

        'コンパクトする
        bNeedCompact = True

        Exit Sub

' Closes both connections, shows 100 and rethrows; NeedCompactLastYear is left as it was.
ErrorExit:
        Dim exErr As Exception = Err.GetException()
        '進行状況
        If Not clsDbSource Is Nothing Then
            clsDbSource.ConnectionClose()
            clsDbSource.ConnectionDispose()
        End If
        If Not clsDbTarget Is Nothing Then
            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        ShowPercent(100)
        Throw exErr
    End Sub

    ''' <summary>
    ''' Same rebuild and skip list as the 2004 routine, except that the 地区名 table is not copied from
    ''' the source. Instead, its names are taken from the Environ table of the file at
    ''' SourceSetPath, and a third connection is used for that file.
    ''' </summary>
    Private Sub OldToNewLastYearFrom2003(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        'インスタンス作成
        Dim clsDbSource As New classHandleDatabase
        Dim clsDbTarget As New classHandleDatabase
        '地区名入力用
        Dim clsDbSet1 As New classHandleDatabase

        'エラー時ラベル
        On Error GoTo ErrorExit

        '進行状況
        ShowPercent(0)

        'コピー元Mdb存在チェック
        If Not IO.File.Exists(sSourcePath) Then
            ShowPercent(100)
            Exit Sub
        End If

        '進行状況
        ShowPercent(5)

        'コピー先Mdbを退避
        If IO.File.Exists(sTargetPath) And Len(gsToday) > 0 Then
            DeleteFile(GetFilePath(sTargetPath), "LpCri" & gsToday & ".Old")
            IO.File.Move(sTargetPath, GetFilePath(sTargetPath) & "LpCri" & gsToday & ".Old")
        End If

        'コピー先フォルダが無かったら作成
        If IO.Directory.Exists(GetFilePath(sTargetPath)) = False Then
            IO.Directory.CreateDirectory(GetFilePath(sTargetPath))
        End If

        'コピー先Mdbが存在しないとき
        If Not IO.File.Exists(sTargetPath) Then
            '新規作成
            System.IO.File.Copy(msSourceCDPathLastYear, sTargetPath)
            '書込み禁止属性を解除
            Dim attr As System.IO.FileAttributes
            attr = System.IO.File.GetAttributes(sTargetPath)
            attr = attr And Not System.IO.FileAttributes.ReadOnly
            System.IO.File.SetAttributes(sTargetPath, attr)

            '----------システムテーブルの修正(新規作成時に施工パスがCDになっている為)
            gclsHandleDao.ChangeMdb(sTargetPath)
        End If

        '進行状況
        ShowPercent(10)

        'DB接続
        clsDbSource.ConnectionPath = sSourcePath
        clsDbSource.ConnectionOpen()
        clsDbTarget.ConnectionPath = sTargetPath
        clsDbTarget.ConnectionOpen()

        '-テーブルをすべてコピー
        Dim i As Integer
        Dim sTableNames() As String
        sTableNames = clsDbSource.GetDbTableNames()
        For i = 0 To sTableNames.Length - 1

            '進行
            ShowPercent(Int((i + 1) / sTableNames.Length * 60) + 20)

            Select Case UCase(sTableNames(i))
                Case "CHANGECODE", "VERSION", "CRI_BASE_IND", "CRI_BASE"
                    '更新履歴は含まない
                Case "地区名"
                    '単価名のみコピーする
                    Dim sSetName As String
                    Dim sUpdate As String
                    Dim idx As Integer
                    Dim IsContent As Boolean

                    '現在のSet1を開く
                    If IO.File.Exists(msSet1Path) Then
                        clsDbSet1.ConnectionPath = msSet1Path
                        clsDbSet1.ConnectionOpen()

                        ' Environ rows with IDs 11–20 hold the names for 地区名 rows 1–10, and the
                        ' ORDER BY applies them in ID order.
                        Using tblData As DataTable = clsDbSet1.DataTable("SELECT * FROM Environ WHERE [ID] BETWEEN 11 AND 20 ORDER BY ID;")
                            'Set1にコメントが存在するか
                            IsContent = clsDbSet1.IsExistDbField("Environ", "Contents")
                            'マージする
                            For idx = 0 To tblData.Rows.Count - 1
                                ' Environ ID 13 gives set number "3", which is both the default
                                ' name suffix (単価3) and the 地区名 row ID to update.
                                sSetName = (ThatsNullNum(tblData.Rows(idx)("id")) - 10).ToString

                                '現在の単価がｾｯﾄ名に入っていた時は書き込まない(同じだから)
                                If ThatsNull(tblData.Rows(idx)("SetName")) <> "単価" & sSetName Then
                                    'ここでMdbに書き込む
                                    sUpdate = "UPDATE 地区名 "
                                    ' Names and comments are embedded with single quotes doubled;
                                    ' the コメント column is set only when Environ has a Contents
                                    ' field.
                                    sUpdate = sUpdate & "SET 地区名='" & Replace(ThatsNull(tblData.Rows(idx)("SetName")), "'", "''") & "' "
                                    If IsContent Then
                                        sUpdate = sUpdate & ",コメント='" & Replace(ThatsNull(tblData.Rows(idx)("Contents")), "'", "''") & "' "
                                    End If
                                    ' Matches the numeric ID; when the target has no row with that
                                    ' ID, the UPDATE changes nothing.
                                    sUpdate = sUpdate & "WHERE [ID] =" & sSetName
                                    clsDbTarget.Execute(sUpdate)
                                End If
                            Next
                        End Using

                        clsDbSet1.ConnectionClose()
                        clsDbSet1.ConnectionDispose()
                        ' Cleared so that the error block's Not Nothing check does not close this
                        ' connection a second time.
                        clsDbSet1 = Nothing
                    End If
                Case Else
                    CopyTable(clsDbSource, clsDbTarget, sTableNames(i), "", "")
                    If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
            End Select
        Next

        '-Cri_Ind等に入っているCriIndexのエラーを修正
        ConvertCriIndUserCodeBug(clsDbTarget)

        '進行状況
        ShowPercent(90)

        'DB切断
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()
        clsDbTarget.ConnectionClose()
        clsDbTarget.ConnectionDispose()

        '進行状況
        ShowPercent(100)

        'コンパクトする
        bNeedCompact = True

        Exit Sub

' Also closes the Set1 connection if it has not already been released, then shows 100 and
' rethrows.
ErrorExit:
        Dim exErr As Exception = Err.GetException()
        '進行状況
        If Not clsDbSource Is Nothing Then
            clsDbSource.ConnectionClose()
            clsDbSource.ConnectionDispose()
        End If
        If Not clsDbTarget Is Nothing Then
            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        If Not clsDbSet1 Is Nothing Then
            clsDbSet1.ConnectionClose()
            clsDbSet1.ConnectionDispose()
        End If
        ShowPercent(100)
        Throw exErr
    End Sub

    ''' <summary>
    ''' Merges into an existing target. It copies Cri rows with 12- or 13-digit codes and the
    ''' standard comparison codes, then fills price columns of Cri, Cri_KB, Woody and Woody_KB from
    ''' LinkHikitugi in two passes. It then copies WoodySub, replaces the prefectural Cri_Ind block
    ''' with renumbered rows, and copies AutoSave, area names, Cri_Memo and package-standard rows.
    ''' Every ExecuteSQL or CopyTable failure except the package insert is raised to ErrorExit.
    ''' </summary>
    Private Sub OldToNewFrom2004(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        'インスタンス作成
        Dim clsDbSource As New classHandleDatabase
        Dim clsDbTarget As New classHandleDatabase
        Dim sqlPriceCnt As String

        ' First index 0 = main table and 1 = _KB table; second index 0–9 = Price1–Price10.
        ' IsExistKB holds counts from the target and IsValueKB counts from the source; both are
        ' reused for the Woody pair.
        Dim IsExistKB(1, 9) As Integer      '人力のタイプを二次元配列で保存
        Dim IsValueKB(1, 9) As Integer   '〃

        'エラー時ラベル
        On Error GoTo ErrorExit

        '進行状況
        ShowPercent(0)

        'ソース、ターゲットMdb存在チェック
        If (Not IO.File.Exists(sSourcePath) Or Not IO.File.Exists(sTargetPath)) Then
            ShowPercent(100)
            Exit Sub
        End If

        '進行状況
        ShowPercent(10)

        'DB接続
        clsDbSource.ConnectionPath = sSourcePath
        clsDbSource.ConnectionOpen()
        clsDbTarget.ConnectionPath = sTargetPath
        clsDbTarget.ConnectionOpen()

        '進行状況
        ShowPercent(20)

        '-Criテーブルをコピー
        Dim i As Integer

        'CriとCri_KBが存在する場合
        CopyTable(clsDbSource, clsDbTarget, "Cri", "(LEN(Code)=12 OR LEN(Code)=13)", "Code")
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
        '　標準比較項目はコピー
        CopyTable(clsDbSource, clsDbTarget, "Cri", "(Code>='00000000401' AND Code<='00000000450')", "Code")
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        '進行状況
        ShowPercent(24)

        'ターゲットが自動引き上げテーブルの時、単価のないレコードを調べる
        For j = 0 To 1
            ' For each price column, counts the target rows with a code shorter than 12 or exactly
            ' 15 characters and that price above 0. Only the source's tables are checked for
            ' existence before the target is queried.
            Dim sTblName As String = Choose(j + 1, "Cri", "Cri_KB").ToString
            If clsDbSource.IsExistTable(sTblName) Then
                For i = 0 To 9
                    'ターゲットに存在しないレコードを調べる
                    IsExistKB(j, i) = 0
                    sqlPriceCnt = "SELECT COUNT(Price" & i + 1 & ") AS PriceCnt FROM " & sTblName & " WHERE (LEN(Code)<12 OR LEN(Code)=15) AND Price" & i + 1 & ">0;"
                    IsExistKB(j, i) = clsDbTarget.ExecuteScalarInteger(sqlPriceCnt)
                Next
            End If
        Next

        '進行状況
        ShowPercent(28)

        'ソースに存在しないレコードを調べる
        For j = 0 To 1
            Dim sTblName As String = Choose(j + 1, "Cri", "Cri_KB").ToString()
            If clsDbSource.IsExistTable(sTblName) Then
                For i = 0 To 9
                    IsValueKB(j, i) = 0
                    sqlPriceCnt = "SELECT COUNT(Price" & i + 1 & ") AS PriceCnt FROM " & sTblName & " WHERE (LEN(Code)<12 OR LEN(Code)=15) AND Price" & i + 1 & ">0;"
                    ' Same count on the source side; a result of 0 for Price3 of Cri, for example,
                    ' leaves IsValueKB(0, 2) at 0.
                    IsValueKB(j, i) = clsDbSource.ExecuteScalarInteger(sqlPriceCnt)
                Next
            End If
        Next

        '進行状況
        ShowPercent(32)

        ' First pass: a column with no prices in the target but some in the source is copied for
        ' every code that joins LinkHikitugi. If Price2 and Price5 qualify, the SET list becomes
        ' Cri.Price2=LinkHikitugi.Price2,Cri.Price5=LinkHikitugi.Price5 and ",2,5" is appended,
        ' all in a single UPDATE.
        For j = 0 To 1
            Dim sTblName As String = Choose(j + 1, "Cri", "Cri_KB").ToString()
            Dim sPriceList As String = ""
            If clsDbSource.IsExistTable(sTblName) Then
                For i = 0 To 9
                    'ターゲットに価格が無くてソース価格が見つかった時、自動引き上げから持ってくる
                    If IsExistKB(j, i) = 0 And IsValueKB(j, i) > 0 Then
                        '最終実行で、価格がクリアされたコードを調べるsqlで使う
                        If Len(sPriceList) > 0 Then
                            sPriceList = sPriceList & ","
                        End If
                        '更新フィールドリストを可変長文字列で作成
                        sPriceList = sPriceList & "Cri.Price" & i + 1 & "=LinkHikitugi.Price" & i + 1
                        'フィールドリストはコードの前にするので変数に別に保存
                        msAutoHitutugiPriceNo &= "," & CStr(i + 1)
                    End If
                Next
                'フィールドが存在したらここで実行
                If Len(sPriceList) > 0 Then
                    Dim sqlCopyAutoHitugi As String '自動引き上げの書き戻し
                    sqlCopyAutoHitugi = ""
                    ' Cri_KB is also given the alias Cri, so the same SET list form works for both
                    ' tables.
                    sqlCopyAutoHitugi = sqlCopyAutoHitugi & "UPDATE " & sTblName & " AS Cri INNER JOIN LinkHikitugi "
                    sqlCopyAutoHitugi = sqlCopyAutoHitugi & "ON (Cri.Code=LinkHikitugi.Code) "
                    sqlCopyAutoHitugi = sqlCopyAutoHitugi & "SET " & sPriceList & ";"

                    ' The statement runs through ExecuteSQL with both connections and the table
                    ' name; its outcome is read back from the target's error number.
                    ExecuteSQL(clsDbSource, clsDbTarget, sTblName, {sqlCopyAutoHitugi})
                    If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
                End If
            End If
        Next

        '進行状況
        ShowPercent(34)

        ' Second pass: for a column priced on both sides, only 11-character codes whose target
        ' price is 0 take the LinkHikitugi price, and only when that price is positive and
        ' PriceDay is non-empty; each column gets its own UPDATE.
        For j = 0 To 1
            Dim sTblName As String = Choose(j + 1, "Cri", "Cri_KB").ToString()
            Dim sPriceList As String = ""
            If clsDbSource.IsExistTable(sTblName) Then
                For i = 0 To 9
                    '自動引き上げにも単価が存在し、人力にも単価が存在する時比較する
                    If IsExistKB(j, i) > 0 And IsValueKB(j, i) > 0 Then
                        Dim sqlCopyAutoHitugi As String    '自動引き上げの書き戻し
                        sqlCopyAutoHitugi = ""
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "UPDATE " & sTblName & " AS Cri INNER JOIN LinkHikitugi "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "ON (Cri.Code=LinkHikitugi.Code) "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "SET Cri.Price" & i + 1 & "=LinkHikitugi.Price" & i + 1 & " "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "WHERE LEN(Cri.Code)=11 AND "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "      Cri.Price" & i + 1 & "=0 AND "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "      LinkHikitugi.Price" & i + 1 & ">0 AND "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "      LEN(LinkHikitugi.PriceDay)>0;"
                        ExecuteSQL(clsDbSource, clsDbTarget, sTblName, {sqlCopyAutoHitugi})
                        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
                    End If
                Next
            End If
        Next

        '進行状況
        ShowPercent(40)


        '-Woodyテーブルをすべてコピー

        CopyTable(clsDbSource, clsDbTarget, "Woody", "(LEN(Code)=12 OR LEN(Code)=13)", "Code")
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        '進行状況
        ShowPercent(44)

        'ターゲットが自動引き上げテーブルの時、単価のないレコードを調べる
        For j = 0 To 1
            Dim sTblName As String = Choose(j + 1, "Woody", "Woody_KB").ToString
            If clsDbSource.IsExistTable(sTblName) Then
                For i = 0 To 9
                    'ターゲットに存在しないレコードを調べる
                    IsExistKB(j, i) = 0
                    sqlPriceCnt = "SELECT COUNT(Price" & i + 1 & ") AS PriceCnt FROM " & sTblName & " WHERE (LEN(Code)<12 OR LEN(Code)=15) AND Price" & i + 1 & ">0;"
                    IsExistKB(j, i) = clsDbTarget.ExecuteScalarInteger(sqlPriceCnt)
                Next
            End If
        Next

        '進行状況
        ShowPercent(46)

        'ソースに存在しないレコードを調べる
        For j = 0 To 1
            Dim sTblName As String = Choose(j + 1, "Woody", "Woody_KB").ToString()
            If clsDbSource.IsExistTable(sTblName) Then
                For i = 0 To 9
                    IsValueKB(j, i) = 0
                    sqlPriceCnt = "SELECT COUNT(Price" & i + 1 & ") AS PriceCnt FROM " & sTblName & " WHERE (LEN(Code)<12 OR LEN(Code)=15) AND Price" & i + 1 & ">0;"
                    IsValueKB(j, i) = clsDbSource.ExecuteScalarInteger(sqlPriceCnt)
                Next
            End If
        Next

        '進行状況
        ShowPercent(48)

        For j = 0 To 1
            Dim sTblName As String = Choose(j + 1, "Woody", "Woody_KB").ToString()
            Dim sPriceList As String = ""
            If clsDbSource.IsExistTable(sTblName) Then
                For i = 0 To 9
                    'ターゲットに価格が無くてソース価格が見つかった時、自動引き上げから持ってくる
                    If IsExistKB(j, i) = 0 And IsValueKB(j, i) > 0 Then
                        '最終実行で、価格がクリアされたコードを調べるsqlで使う
                        If Len(sPriceList) > 0 Then
                            sPriceList = sPriceList & ","
                        End If
                        '更新フィールドリストを可変長文字列で作成
                        sPriceList = sPriceList & "Woody.Price" & i + 1 & "=LinkHikitugi.Price" & i + 1
                    End If
                Next
                'フィールドが存在したらここで実行
                If Len(sPriceList) > 0 Then
                    Dim sqlCopyAutoHitugi As String    '自動引き上げの書き戻し
                    sqlCopyAutoHitugi = ""
                    sqlCopyAutoHitugi = sqlCopyAutoHitugi & "UPDATE " & sTblName & " AS Woody INNER JOIN LinkHikitugi "
                    sqlCopyAutoHitugi = sqlCopyAutoHitugi & "ON (Woody.Code=LinkHikitugi.Code) "
                    sqlCopyAutoHitugi = sqlCopyAutoHitugi & "SET " & sPriceList & ";"

                    ' A failure of the wholesale Woody update is raised here, like the Cri one.
                    ExecuteSQL(clsDbSource, clsDbTarget, sTblName, {sqlCopyAutoHitugi})
                    If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
                End If
            End If
        Next

        '進行状況
        ShowPercent(49)

        For j = 0 To 1
            Dim sTblName As String = Choose(j + 1, "Woody", "Woody_KB").ToString()
            Dim sPriceList As String = ""
            If clsDbSource.IsExistTable(sTblName) Then
                For i = 0 To 9
                    '自動引き上げにも単価が存在し、人力にも単価が存在する時比較する
                    If IsExistKB(j, i) > 0 And IsValueKB(j, i) > 0 Then
                        Dim sqlCopyAutoHitugi As String    '自動引き上げの書き戻し
                        sqlCopyAutoHitugi = ""
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "UPDATE " & sTblName & " AS Woody INNER JOIN LinkHikitugi "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "ON (Woody.Code=LinkHikitugi.Code) "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "SET Woody.Price" & i + 1 & "=LinkHikitugi.Price" & i + 1 & " "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "WHERE LEN(Woody.Code)=11 AND "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "      Woody.Price" & i + 1 & "=0 AND "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "      LinkHikitugi.Price" & i + 1 & ">0 AND "
                        sqlCopyAutoHitugi = sqlCopyAutoHitugi & "      LEN(LinkHikitugi.PriceDay)>0;"
                        ' Runs one guarded UPDATE per price column that is priced on both sides,
                        ' as in the Cri second pass.
                        ExecuteSQL(clsDbSource, clsDbTarget, sTblName, {sqlCopyAutoHitugi})
                        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
                    End If
                Next
            End If
        Next

        '進行状況
        ShowPercent(50)

        '-WoodySubテーブルをすべてコピー
        CopyTable(clsDbSource, clsDbTarget, "WoodySub", "(LEN(Code)=12 OR LEN(Code)=13) ", "Code")
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        '進行状況
        ShowPercent(60)

        'Cri_Ind等に入っているCriIndexのIDを削除
        RenumberCriIndexIDBefore(clsDbTarget)

        ' The prefectural rows, with codes from 9850000000 to 9900000000 compared as text, are
        ' removed only after the rows beyond them have been moved to IDs below −10000000.
        clsDbTarget.Execute("DELETE FROM Cri_Ind WHERE StrtCode>='9850000000' AND EndCode<='9900000000';")

        ' The incoming rows get negated IDs, so they cannot clash with remaining positive IDs and
        ' RenumberCriIndexIDAfter can find them by ID < 0.
        Dim sqlInsCriInd As String = ""
        sqlInsCriInd = sqlInsCriInd & "INSERT INTO Cri_Ind([ID], StrtCode, EndCode, BigIndex, MdlIndex, SmlIndex) "
        sqlInsCriInd = sqlInsCriInd & "SELECT [ID] * -1, StrtCode, EndCode, BigIndex, MdlIndex, SmlIndex FROM [LinkHikitugi] "
        sqlInsCriInd = sqlInsCriInd & "WHERE LinkHikitugi.StrtCode>='9850000000' AND LinkHikitugi.EndCode<='9900000000';"

        ' A failed insert leaves the target with no prefectural rows, and the error is raised
        ' below.
        ExecuteSQL(clsDbSource, clsDbTarget, "Cri_Ind", {sqlInsCriInd})
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        'minusのまま他でコピーされないように元に戻します
        RenumberCriIndexIDAfter(clsDbTarget)

        '進行状況
        ShowPercent(70)

        '-積上表をすべてコピー
        CopyTable(clsDbSource, clsDbTarget, "AutoSave", "", "Code")
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        '進行状況
        ShowPercent(80)

        '-地区名テーブルをすべてコピー
        CopyTableCriTikumei(clsDbSource, clsDbTarget)

        '進行状況
        ShowPercent(85)

        '-メモテーブルをすべてコピー
        CopyTable(clsDbSource, clsDbTarget, "Cri_Memo", "", "Code")
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        'パッケージを単価表と一緒に入れる

        If clsDbSource.IsExistTable("Cri_PackageStand") Then
            Dim sqlInsPackageStand As String = ""
            sqlInsPackageStand = sqlInsPackageStand & "INSERT INTO Cri_PackageStand(PStandCode,pName,pStand,pUnit,Price,PriceAvg,PriceMin,PriceKen,PriceKei,LandCode,SortOrder) "
            sqlInsPackageStand = sqlInsPackageStand & "SELECT PStandCode,pName,pStand,pUnit,Price,PriceAvg,PriceMin,PriceKen,PriceKei,LandCode,SortOrder FROM [LinkHikitugi] "
            sqlInsPackageStand = sqlInsPackageStand & "WHERE LinkHikitugi.PStandCode>'900000' AND LinkHikitugi.PStandCode<'999999' AND LEN(LinkHikitugi.PStandCode)=6;"

            ExecuteSQL(clsDbSource, clsDbTarget, "Cri_PackageStand", {sqlInsPackageStand})
        End If

        '-CriIndex(施工情報追加時)エラー時
        'ID<-10000000でみせかけのIndexを作ったmdbなので元に戻す

        'Cri_Ind等に入っているCriIndexのエラーを修正
        ConvertCriIndUserCodeBug(clsDbTarget)

        '進行状況
        ShowPercent(90)

        'DB切断
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()
        clsDbTarget.ConnectionClose()
        clsDbTarget.ConnectionDispose()

        'コンパクトする
        bNeedCompact = True

        '進行状況
        ShowPercent(100)

        Exit Sub

' Closes both connections, shows 100 and rethrows; the compaction flag and any AutoHitutugiPriceNo
' entries already appended stay as they are.
ErrorExit:
        Dim exErr As Exception = Err.GetException()
        '進行状況
        If Not clsDbSource Is Nothing Then
            clsDbSource.ConnectionClose()
            clsDbSource.ConnectionDispose()
        End If
        If Not clsDbTarget Is Nothing Then
            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        ShowPercent(100)
        Throw exErr
    End Sub
    ''' <summary>
    ''' Merges a 2000–2003 source into an existing target: Cri and WoodySub codes of length 12 or
    ''' 13, the prefectural Cri_Ind block, Woody, and all of AutoSave. It has no price-column passes
    ''' and no area-name or memo copy.
    ''' </summary>
    Private Sub OldToNewFrom2002(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        'インスタンス作成
        Dim clsDbSource As New classHandleDatabase
        Dim clsDbTarget As New classHandleDatabase
        Dim sqlInsCriInd As String
        Dim IsMdlIndex As Boolean       '中分類があるCriの場合Trueが返ります 2010/6/5作成

        'エラー時ラベル
        On Error GoTo ErrorExit

        '進行状況
        ShowPercent(0)

        'ソース、ターゲットMdb存在チェック
        If Not IO.File.Exists(sSourcePath) Or Not IO.File.Exists(sTargetPath) Then
            ShowPercent(100)
            Exit Sub
        End If

        '進行状況
        ShowPercent(10)

        'DB接続
        clsDbSource.ConnectionPath = sSourcePath
        clsDbSource.ConnectionOpen()
        clsDbTarget.ConnectionPath = sTargetPath
        clsDbTarget.ConnectionOpen()

        '進行状況
        ShowPercent(20)

        '-Cri(引処)テーブルをすべてコピー
        Select Case nSourceYear
            ' A 2000 source passes "Entry,Cri" to CopyTable as the table name instead of "Cri";
            ' the code filter is the same.
            Case 2000
                'Entryの方が正しい(12,13ケタだけで絞る)
                CopyTable(clsDbSource, clsDbTarget, "Entry,Cri", "(LEN(Code)=12 OR LEN(Code)=13)", "Code")
            Case Else
                CopyTable(clsDbSource, clsDbTarget, "Cri", "(LEN(Code)=12 OR LEN(Code)=13)", "Code")
        End Select
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        '進行状況
        ShowPercent(30)

        '-WoodySubテーブルをすべてコピー
        CopyTable(clsDbSource, clsDbTarget, "WoodySub", "(LEN(Code)=12 OR LEN(Code)=13) AND Code>='1400000000'", "Code")
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        '進行状況
        ShowPercent(40)

        'Cri_Ind等に入っているCriIndexのIDを削除
        IsMdlIndex = clsDbSource.IsExistDbField("Cri_Ind", "MdlIndex")
        RenumberCriIndexIDBefore(clsDbTarget)

        clsDbTarget.Execute("DELETE FROM Cri_Ind WHERE StrtCode>='9850000000' AND EndCode<='9900000000';")

        If Not IsMdlIndex Then
            sqlInsCriInd = ""
            sqlInsCriInd = sqlInsCriInd & "INSERT INTO Cri_Ind([ID], StrtCode, EndCode, BigIndex, MdlIndex, SmlIndex) "
            sqlInsCriInd = sqlInsCriInd & "SELECT [ID] * -1, StrtCode, EndCode, BigIndex, '　', SmlIndex FROM [LinkHikitugi] "
            sqlInsCriInd = sqlInsCriInd & "WHERE LinkHikitugi.StrtCode>='9850000000' AND LinkHikitugi.EndCode<='9900000000';"
        Else
            sqlInsCriInd = ""
            sqlInsCriInd = sqlInsCriInd & "INSERT INTO Cri_Ind([ID], StrtCode, EndCode, BigIndex, MdlIndex, SmlIndex) "
            sqlInsCriInd = sqlInsCriInd & "SELECT [ID] * -1, StrtCode, EndCode, BigIndex, MdlIndex, SmlIndex FROM [LinkHikitugi] "
            sqlInsCriInd = sqlInsCriInd & "WHERE LinkHikitugi.StrtCode>='9850000000' AND LinkHikitugi.EndCode<='9900000000';"
        End If

        ExecuteSQL(clsDbSource, clsDbTarget, "Cri_Ind", {sqlInsCriInd})
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        '単価表とMinusの同じCriIndexがある時、この手法だと成功しない
        'また、下の手法でも、新規テーブル作成時同じものが作成される
        '終わったら元に戻す
        RenumberCriIndexIDAfter(clsDbTarget)

        '進行状況
        ShowPercent(50)

        '-Woodyテーブルをすべてコピー
        CopyTable(clsDbSource, clsDbTarget, "Woody", "(LEN(Code)=12 OR LEN(Code)=13)", "Code")
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        '進行状況
        ShowPercent(60)

        '-AutoSaveテーブルをすべてコピー
        CopyTable(clsDbSource, clsDbTarget, "AutoSave", "", "Code")
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        '-CriIndex(施工情報追加時)エラー時
        'ID<-10000000でみせかけのIndexを作ったmdbなので元に戻す

        'Cri_Ind等に入っているCriIndexのエラーを修正
        ConvertCriIndUserCodeBug(clsDbTarget)

        '進行状況
        ShowPercent(80)

        'DB切断
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()
        clsDbTarget.ConnectionClose()
        clsDbTarget.ConnectionDispose()

        '進行状況
        ShowPercent(100)

        'コンパクトする
        bNeedCompact = True

        Exit Sub

' Closes both connections, shows 100 and rethrows; NeedCompact is left as it was.
ErrorExit:
        Dim exErr As Exception = Err.GetException()
        '進行状況
        If Not clsDbSource Is Nothing Then
            clsDbSource.ConnectionClose()
            clsDbSource.ConnectionDispose()
        End If
        If Not clsDbTarget Is Nothing Then
            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        ShowPercent(100)
        Throw exErr
    End Sub
    ''' <summary>
    ''' Walks the target Cri_Ind in ID order with a three-state flag. State 0 lasts until the first
    ''' row inside the prefectural code range, state 1 lasts through that block, and the first row
    ''' outside it switches to state 2, which never changes back. Every row from that point on,
    ''' including any later rows inside the range, is moved out of the way. Rows before the block
    ''' keep their IDs.
    ''' </summary>
    Private Sub RenumberCriIndexIDBefore(ByRef clsDbTarget As classHandleDatabase)
        'エラー時無視
        On Error Resume Next

        'カウンター
        Dim nStep As Integer

        'レコードカウント
        Using tblData As DataTable = clsDbTarget.DataTable("SELECT * FROM Cri_Ind ORDER BY [ID];")
            Dim i As Integer
            For i = 0 To tblData.Rows.Count - 1
                '都府県のはじまり
                If nStep = 0 AndAlso _
                    ThatsNull(tblData.Rows(i)("StrtCode")) >= "9850000000" AndAlso _
                    ThatsNull(tblData.Rows(i)("EndCode")) <= "9900000000" Then
                    'nStep=1は都府県指標の処理するデータにきた場合
                    nStep = 1
                ElseIf nStep = 1 AndAlso _
                       (ThatsNull(tblData.Rows(i)("StrtCode")) < "9850000000" OrElse _
                        ThatsNull(tblData.Rows(i)("EndCode")) > "9900000000") Then
                    'nStep=2は都府県指標エリアを通り過ぎた時
                    nStep = 2
                End If
                If nStep = 2 Then
                    Dim nID As Integer
                    nID = ThatsNullInt(tblData.Rows(i)("ID"))
                    ' ID 57 becomes −(57 + 10000000) = −10000057, far below the negated IDs of the
                    ' incoming rows; each row is updated by its old ID.
                    clsDbTarget.Execute("UPDATE Cri_Ind SET [ID]=" & ((nID + 10000000) * -1).ToString & " WHERE [ID]=" & nID.ToString)
                End If
            Next
            tblData.Dispose()
        End Using
        ' With Resume Next, a failed update leaves that row unchanged and the walk continues; the
        ' cleared error is not seen by the caller.
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Gives every negative Cri_Ind ID a new positive one above the current maximum. The last
    ''' digits keep the grouping of the old IDs: a new outer group starts at the next multiple of
    ''' 10000 plus 1, a new middle group at the next multiple of 100 plus 1, and any other row takes
    ''' the next number.
    ''' </summary>
    Private Sub RenumberCriIndexIDAfter(ByRef clsDbTarget As classHandleDatabase)
        'エラー時無視
        On Error Resume Next

        Dim nPreID As Integer
        Dim nPreIDTmp(1), nIDTmp(1) As Integer
        '-Minusはこの時１－IDになる
        nPreID = clsDbTarget.ExecuteScalarInteger("SELECT MAX([ID]) FROM Cri_Ind")
        If nPreID > 0 Then
            '合わせると1ケタ目が小数点になります。Intで整数になおす
            '整数値部(-1が乗じて負の値になるので上桁から)
            '1桁目　単価インデックス桁
            '2桁目　中分類(15行目)(2010/8/3新規)
            '3～4桁目　都道府県インデックス桁
            'Intで端数を切り捨てる 2010/8/3仕様にあわせる
            Using tblData As DataTable = clsDbTarget.DataTable("SELECT * FROM Cri_Ind WHERE [ID]<0 ORDER BY [ID] DESC;")
                ' In descending order, −1, −2 and so on come first and the rows pushed below
                ' −10000000 come last. Each set keeps its original ascending order, because
                ' −10000057 sorts before −10000058.
                For idx As Integer = 0 To tblData.Rows.Count - 1
                    '都府県コードIntで端数を切り捨てる
                    nIDTmp(0) = CInt(Int(ThatsNullInt(tblData.Rows(idx)("ID")) * 0.0001))
                    '中分類
                    nIDTmp(1) = CInt(Int(ThatsNullInt(tblData.Rows(idx)("ID")) * 0.01))
                    ' Int rounds toward minus infinity, so −30201 gives Int(−3.0201) = −4 and
                    ' Int(−302.01) = −303. The first row always starts a new outer group, because
                    ' the previous values start at 0. For example, nPreID 30215 becomes 40001, the
                    ' next row in that group becomes 40002, and a middle change at 40005 becomes
                    ' 40101.
                    If nIDTmp(0) <> nPreIDTmp(0) Then
                        '都道府県コードが異なっていたら都府県指標モード
                        'ID=1はダミー(付属指標)、ID=2からの利用だが1を付加しておく
                        'さらにこの下2桁は中分類の要素
                        nPreID = CInt((Int((nPreID + 10000) * 0.0001) * 10000) + 1)
                    ElseIf nIDTmp(1) <> nPreIDTmp(1) Then
                        nPreID = CInt((Int((nPreID + 100) * 0.01) * 100) + 1)
                    Else
                        nPreID = nPreID + 1
                    End If
                    ' Each new ID is larger than every ID before it, so it cannot clash with a
                    ' remaining positive row; the row is matched by its old negative ID.
                    clsDbTarget.Execute("UPDATE Cri_Ind SET [ID]=" & nPreID.ToString & " WHERE [ID]=" & ThatsNullInt(tblData.Rows(idx)("ID")).ToString)
                    nPreIDTmp(0) = nIDTmp(0)
                    nPreIDTmp(1) = nIDTmp(1)
                Next
                tblData.Dispose()
            End Using
        End If
        ' Any failed update is skipped and its error cleared, so the caller continues with
        ' whatever IDs were reached.
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Writes the source's area names into the target 地区名 rows with the same ID. A name that is
    ''' empty, or equal to 単価 followed by the ID (for example 単価4 on row 4), is skipped, so the
    ''' target keeps its own value. Errors are ignored.
    ''' </summary>
    Private Sub CopyTableCriTikumei(ByRef clsDbSource As classHandleDatabase, ByRef clsDbTarget As classHandleDatabase)
        'エラー時無視
        On Error Resume Next

        Dim sSetName As String = ""
        Dim sUpdate As String = ""
        Dim nPriceID As Integer
        Dim IsContent As Boolean = False

        'ソースに２重系が存在し、ターゲットにも存在する場合
        If clsDbSource.IsExistDbField("地区名", "地区名_建設物価") Then
            If clsDbTarget.IsExistDbField("地区名", "地区名_建設物価") Then
                IsContent = True
            End If
        End If

        'ソースをすべて抜き出して更新処理中にDEL/INSしてはいけない
        Using tblData As DataTable = clsDbSource.DataTable("SELECT * FROM 地区名;")
            Dim idx As Integer
            For idx = 0 To tblData.Rows.Count - 1
                sSetName = ThatsNull(tblData.Rows(idx)("地区名"))
                If sSetName.Length > 0 Then
                    nPriceID = ThatsNullInt(tblData.Rows(idx)("ID"))
                    '単価ｘの時処理なし
                    If sSetName <> "単価" & ThatsNull(nPriceID) Then
                        clsDbTarget.Execute("UPDATE 地区名 SET 地区名='" & Replace(sSetName, "'", "''") & "' WHERE [ID]=" & nPriceID.ToString)
                    End If
                End If

                '-２重系があった場合
                If IsContent Then
                    'ソース
                    sSetName = ThatsNull(tblData.Rows(idx)("地区名_建設物価"))
                    ' The second column uses the same skip rules, checked apart from the first, so
                    ' an empty first name does not stop it.
                    If Len(sSetName) > 0 Then
                        nPriceID = ThatsNullInt(tblData.Rows(idx)("ID"))
                        '単価ｘの時処理なし
                        If sSetName <> "単価" & ThatsNull(nPriceID) Then
                            clsDbTarget.Execute("UPDATE 地区名 SET 地区名_建設物価='" & Replace(sSetName, "'", "''") & "' WHERE [ID]=" & nPriceID.ToString)
                        End If
                    End If
                End If
            Next
            tblData.Dispose()
        End Using
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Changes the EndCode of any Cri_Ind row that runs from 9889990000 to 9900000000 so that it
    ''' ends at 9890000000; the update has no other effect, and errors are ignored.
    ''' </summary>
    Private Sub ConvertCriIndUserCodeBug(ByRef clsDbTarget As classHandleDatabase)
        '-CriIndex(施工情報追加時)エラー時
        'ID<-10000000でみせかけのIndexを作ったmdbなので元に戻す
        'エラー時無視
        On Error Resume Next
        clsDbTarget.Execute("UPDATE Cri_Ind SET EndCode='9890000000' WHERE StrtCode='9889990000' AND EndCode='9900000000'")
        ' A failure here is cleared, so the migration carries on without it.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
#End Region

End Class
