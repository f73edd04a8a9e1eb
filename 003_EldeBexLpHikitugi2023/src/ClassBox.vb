' Carries the paths, years and compaction flags for one data handover, then copies every table
' except VERSION from the database at SourcePath into either the current-year target or the
' last-year target. OldToNewLastYear first backs up any existing last-year target, rebuilds it
' from SourceCDPathLastYear and passes it to gclsHandleDao.ChangeMdb, then runs the same copy as
' OldToNew. Both routes share OldToNewExec, which reports progress through mdlMain.frmWait scaled
' into the band set by PerRange1 and PerRange2, so those should be set before either call. On
' success the matching NeedCompact or NeedCompactLastYear flag is set True.
Option Strict Off
Option Explicit On
Friend Class ClassBox
	
	Private msSourcePath As String
	Private msTargetPathLastYear As String
	Private msTargetPath As String
	Private msSourceCDPathLastYear As String
	Private mnSourceYear As Integer ' コピー元の年次
	Private mnTargetYearLastYear As Integer ' コピー先の年次
	Private mnTargetYear As Integer ' コピー先の年次
	Private mbNeedCompactLastYear As Boolean ' コピー後、コンパクト処理が必要なら True
	Private mbNeedCompact As Boolean ' コピー後、コンパクト処理が必要なら True
	''' <summary>
	''' Lower and upper ends of the progress band; both stay 0 unless PerRange1 and PerRange2 are
	''' set, and then every ShowPercent call shows 0.
	''' </summary>
	Private mnPerArea1 As Integer
	Private mnPerArea2 As Integer
	
	
	'---------------------------------------------------------------------------------------
	'   プロパティ
	'---------------------------------------------------------------------------------------
	
	Friend Property SourcePath() As String
		Get 
			SourcePath = msSourcePath
		End Get
		Set(oSourcePath As String)
			msSourcePath = oSourcePath
		End Set
	End Property
	
	Friend Property TargetPathLastYear() As String
		Get 
			TargetPathLastYear = msTargetPathLastYear
		End Get
		Set(oTargetPathLastYear As String)
			msTargetPathLastYear = oTargetPathLastYear
		End Set
	End Property
	
	Friend Property TargetPath() As String
		Get 
			TargetPath = msTargetPath
		End Get
		Set(oTargetPath As String)
			msTargetPath = oTargetPath
		End Set
	End Property
	
	Friend Property SourceCDPathLastYear() As String
		Get 
			SourceCDPathLastYear = msSourceCDPathLastYear
		End Get
		Set(oCDPathLastYear As String)
			msSourceCDPathLastYear = oCDPathLastYear
		End Set
	End Property
	
	Friend Property SourceYear() As Integer
		Get 
			SourceYear = mnSourceYear
		End Get
		Set(ByVal iSourceYear As Integer)
			mnSourceYear = iSourceYear
		End Set
	End Property
	
	Friend Property TargetYearLastYear() As Integer
		Get 
			TargetYearLastYear = mnTargetYearLastYear
		End Get
		Set(ByVal iTargetYear As Integer)
			mnTargetYearLastYear = iTargetYear
		End Set
	End Property
	
	Friend Property TargetYear() As Integer
		Get 
			TargetYear = mnTargetYear
		End Get
		Set(ByVal iTargetYear As Integer)
			mnTargetYear = iTargetYear
		End Set
	End Property
	
	Friend Property NeedCompactLastYear() As Boolean
		Get 
			NeedCompactLastYear = mbNeedCompactLastYear
		End Get
		Set(ByVal bNeedCompact As Boolean)
			mbNeedCompactLastYear = bNeedCompact
		End Set
	End Property
	
	Friend Property NeedCompact() As Boolean
		Get 
			NeedCompact = mbNeedCompact
		End Get
		Set(ByVal bNeedCompact As Boolean)
			mbNeedCompact = bNeedCompact
		End Set
	End Property
	
	Friend WriteOnly Property PerRange1() As Integer
		Set(ByVal iQuantity As Integer)
			mnPerArea1 = iQuantity
		End Set
	End Property
	
	Friend WriteOnly Property PerRange2() As Integer
		Set(ByVal iQuantity As Integer)
			mnPerArea2 = iQuantity
		End Set
	End Property
	
	Private Sub ShowPercent(ByVal nPercent As Integer)
		' Maps a local 0 to 100 value into the band: with PerArea1 20, PerArea2 60 and nPercent
		' 50, Int(40 * 50 / 100) + 20 gives 40.
		mdlMain.frmWait.SetPercent(CInt(Int((mnPerArea2 - mnPerArea1) * nPercent / 100) + mnPerArea1))
	End Sub

    Friend Sub OldToNewLastYear()
        ' バックアップ
        If System.IO.File.Exists(msTargetPathLastYear) = True AndAlso Len(gsToday) > 0 Then
            ' The backup sits in the target's folder as LpBox + gsToday + .Old; a same-named older
            ' backup is deleted first because File.Move throws when the destination exists.
            Dim sPath As String = AddYenMark(mdlProc.GetFilePath(msTargetPathLastYear)) & "LpBox" & gsToday & ".Old"
            System.IO.File.Delete(sPath)
            System.IO.File.Move(msTargetPathLastYear, sPath)
        End If

        ' 作業フォルダ作成
        If System.IO.Directory.Exists(mdlProc.GetFilePath(msTargetPathLastYear)) = False Then
            System.IO.Directory.CreateDirectory(mdlProc.GetFilePath(msTargetPathLastYear))
        End If

        ' True after a backup or when no target existed, so the target is rebuilt from the
        ' submitted media; with gsToday empty an existing target is kept and reused as it is.
        If System.IO.File.Exists(msTargetPathLastYear) = False Then
            ' 提出媒体からコピー
            System.IO.File.Copy(msSourceCDPathLastYear, msTargetPathLastYear)
            ' 読み込み専用解除
            Dim ifa As System.IO.FileAttributes = System.IO.File.GetAttributes(msTargetPathLastYear)
            ' File.Copy carries the source's attributes over, so the read-only flag is cleared
            ' before the file is written to.
            ifa = ifa And (Not System.IO.FileAttributes.ReadOnly)
            System.IO.File.SetAttributes(msTargetPathLastYear, ifa)
            ' 対象年次を更新
            gclsHandleDao.ChangeMdb(msTargetPathLastYear)
        End If

        OldToNewExec(mnSourceYear, mnTargetYearLastYear, msSourcePath, msTargetPathLastYear, mbNeedCompactLastYear)
    End Sub

    Friend Sub OldToNew()
        OldToNewExec(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
    End Sub

    ''' <summary>
    ''' Every argument is ByRef, so setting bNeedCompact writes straight into whichever field the
    ''' caller passed.
    ''' </summary>
    Private Sub OldToNewExec(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer,
                         ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        Dim i As Integer
        Dim otblnames() As String
        Dim oclsHandleFrom As New ClassHandleDatabase
        Dim oclsHandleTo As New ClassHandleDatabase


        ' Any error, or a table that fails to copy, jumps to L0. There both connections are closed,
        ' 100 is shown and the error is passed on to the caller; NeedCompact stays as it was.
        On Error GoTo L0

        ShowPercent(0)

        ' Both databases must already exist; otherwise progress jumps to 100 and nothing is copied
        ' or flagged.
        If System.IO.File.Exists(sSourcePath) = False Or System.IO.File.Exists(sTargetPath) = False Then
            ShowPercent(100)
            Exit Sub
        End If
        ShowPercent(10)


        ' 新しくコピーしたデータベースを移行先にする
        oclsHandleFrom.ConnectionPath = sSourcePath
        oclsHandleFrom.ConnectionOpen()
        oclsHandleTo.ConnectionPath = sTargetPath
        oclsHandleTo.ConnectionOpen()

        otblnames = oclsHandleFrom.GetDbTableNames()

        'テーブルごとにデータをコピー
        For i = 0 To otblnames.Length - 1
            ' Spreads the table loop over 20 to 80 of the local scale: with 3 tables, i = 0 gives
            ' Int(1 / 3 * 60) + 20 = 40 and the last table gives 80.
            ShowPercent(CInt(Int((i + 1) / otblnames.Length * 60) + 20))
            Select Case UCase(otblnames(i))
                ' VERSION in any letter case is skipped, leaving the target's own VERSION table
                ' untouched.
                Case "VERSION"
                Case Else
                    Call CopyTable(oclsHandleFrom, oclsHandleTo, otblnames(i), "", "")
                    ' CopyTable's outcome is read back from the target handler's last-error
                    ' number; a nonzero value is raised to reach L0.
                    If oclsHandleTo.GetLastErrNumber <> 0 Then Err.Raise(oclsHandleTo.GetLastErrNumber, , oclsHandleTo.GetLastErrDescription)
            End Select
        Next
        ShowPercent(90)

        oclsHandleFrom.ConnectionClose()
        oclsHandleFrom.ConnectionDispose()
        oclsHandleTo.ConnectionClose()      'コネクション廃棄
        oclsHandleTo.ConnectionDispose()

        ShowPercent(100)

        ' Reached only when every table copied, so compaction is requested only after a complete
        ' copy.
        bNeedCompact = True
        Exit Sub

L0:
        ' Captured before the cleanup calls so the rethrown exception is the original failure.
        Dim exErr As Exception = Err.GetException()
        If oclsHandleFrom IsNot Nothing Then
            oclsHandleFrom.ConnectionClose()
            oclsHandleFrom.ConnectionDispose()
        End If
        If oclsHandleTo IsNot Nothing Then
            oclsHandleTo.ConnectionClose()
            oclsHandleTo.ConnectionDispose()
        End If
        ShowPercent(100)
        Throw exErr
    End Sub

End Class
