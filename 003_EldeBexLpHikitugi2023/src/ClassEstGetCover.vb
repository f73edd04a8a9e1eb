' Builds index rows for estimate files. Each path passed to Add gets the next EstCode and is
' handled on a thread-pool task. The task skips files already listed in EstIndex and reads cover
' fields from the file's own database, with the layout chosen by file extension. It then writes
' per-item rows to EstContents and finally one summary row to EstIndex. State shared across tasks
' is the EstIndex connection given to the constructor, the EstCode counter seeded from
' MAX(EstCode), the stop flag, and the count of new files. Callers construct the object, which
' also syncs EstCoverItem titles, call Add per file, wait with WaitEndProc or IsProcessing, and
' end with Clear or Close.
Option Strict Off
Option Explicit On

Imports EldeBex.Db_Lp

''' <summary>
''' 見積書データのカバーデータ取得クラス
''' </summary>
Public Class ClassEstGetCover
    Private mnThreadCount As Integer
    Private mclsDbEstIndex As ClassHandleDatabase  '見積台帳ファイルへのアクセスクラス
    Private mnEstCodeMax As Integer  '見積台帳でのEstCodeの最大値
    Private mbStop As Boolean '中止要求フラグ
    ''' <summary>
    ''' Number of files given a new EstCode by GetCover since construction or the last Clear; tasks
    ''' raise it with Interlocked.Increment because several can run at the same time.
    ''' </summary>
    Private mnNewDataCount As Integer

    Private mListFilePath As New List(Of String)
    ''' <summary>
    ''' One task per Add call, kept in call order; nothing in this class removes entries, so after
    ''' Clear the finished tasks remain and WaitEndProc and IsProcessing still see them.
    ''' </summary>
    Private mListTask As New List(Of Task)
    Private mTask As Task

    ''' <summary>
    ''' Seeds the code counter from the largest EstCode already in EstIndex, so codes handed out by
    ''' Add continue from there; e.g. a maximum of 120 makes the next three Add calls use 121, 122
    ''' and 123. It also runs CheckEstCoverItem, so EstCoverItem titles are synced before any file
    ''' can be parsed.
    ''' </summary>
    Friend Sub New(ByRef clsDbEstIndex As ClassHandleDatabase)
        mclsDbEstIndex = clsDbEstIndex
        mnEstCodeMax = mclsDbEstIndex.ExecuteScalarInteger("SELECT MAX(EstCode) FROM EstIndex")
        mbStop = False
        mnNewDataCount = 0
        mnThreadCount = 1
        'カバー項目のタイトルチェック
        CheckEstCoverItem()
    End Sub

    ''' <summary>
    ''' Clear lowers the stop flag at its end, so it is raised again afterwards; files added after
    ''' Close are still queued, but each task returns -1 at the stop check in GetCover.
    ''' </summary>
    Friend Sub Close()
        Clear()
        mbStop = True  '中止要求
    End Sub

    ''' <summary>
    ''' Blocks the caller until every task in mListTask has completed, polling without a pause.
    ''' nTaskCount is the position of the first unfinished task; it is shown as 'n/total' and
    ''' rewritten only when it changes. A task that is still queued or running keeps the loop
    ''' going; only a finished task does not.
    ''' </summary>
    Friend Sub WaitEndProc()
        Console.Write("WaitEndProc")
        Dim bProcessing As Boolean = True
        Dim nTaskCount As Integer
        Dim nTaskCountOld As Integer
        Do While bProcessing
            bProcessing = False
            nTaskCount = 0
            For Each i As Task In mListTask
                nTaskCount += 1
                If Not i.IsCompleted Then
                    bProcessing = True
                    Exit For
                End If
            Next
            ' Worked example: with five tasks where the first two are done and the third is
            ' running, the scan stops at the third and shows 3/5; once all are done the scan runs
            ' to the end and shows 5/5. With an empty list the count stays 0, equal to the initial
            ' old value, so no text is shown and the loop ends at once.
            If nTaskCount <> nTaskCountOld Then
                frmWait.SetTextB("（ 見積書ファイルデータ確認中... " & nTaskCount.ToString & "/" & mListTask.Count.ToString & " ）")
                nTaskCountOld = nTaskCount
            End If
        Loop
        Task.WhenAll(mListTask)
        frmWait.SetTextB("")
    End Sub

    ''' <summary>
    ''' Reserves the EstCode on the caller's thread before the task starts, so codes follow the
    ''' order of Add calls even when tasks finish out of order; a file that GetCover later skips
    ''' still uses up its code, leaving a gap in the numbering.
    ''' </summary>
    Friend Sub Add(ByVal sFilePathName As String)
        Dim sTarget As String = sFilePathName
        mnEstCodeMax += 1
        ' Copies into locals so the lambda captures this call's path and code rather than the
        ' field, which later Add calls keep changing.
        Dim nNewEstCode As Integer = mnEstCodeMax
        ' Task.Run starts the work on the thread pool at once, so GetCover may already be running
        ' when Add returns; this class sets no limit on how many run together.
        mListTask.Add(Task.Run(Sub() GetCover(sTarget, nNewEstCode)))
        Console.WriteLine("mListFilePath.Add(" & sTarget & ", " & mnEstCodeMax & ")")
    End Sub

    ''' <summary>
    ''' Waits while IsProcessing is true, for at most 11 polls of 200 ms (about 2.2 s). It then
    ''' resets the new-data count and the stop flag whether or not the work has ended.
    ''' </summary>
    Friend Sub Clear()
        ' Raised first so that tasks not yet past the stop check in GetCover return -1 at once;
        ' tasks already parsing keep running, and the wait loop below gives them time to end.
        mbStop = True
        mListFilePath.Clear()
        Dim sleepCount As Integer
        Do While IsProcessing() = True
            Threading.Thread.Sleep(200)
            sleepCount += 1
            If sleepCount > 10 Then
                Exit Do
            End If
        Loop
        mnNewDataCount = 0
        ' Lowered again so that files added after Clear are processed; Close sets it once more
        ' after calling this.
        mbStop = False
    End Sub

    ''' <summary>
    ''' True while any task in mListTask has not yet completed.
    ''' </summary>
    Friend Function IsProcessing() As Boolean
        ' An empty list gives False, so before the first Add this reports no work.
        Return mListTask.Exists(Function(t As Task) Not t.IsCompleted)
    End Function

    ''' <summary>
    ''' Read without locking; the value settles once every task has completed.
    ''' </summary>
    Friend Function GetNewDataCount() As Integer
        Return mnNewDataCount
    End Function

    ''' <summary>
    ''' Brings the EstCoverItem rows with CoverID 101 to 500 in the index database in line with the
    ''' CoverItem table in Cover\LpCover.mdb under gsTargetAppPath. A row whose Title differs from
    ''' the template's Name is updated, and a row with no template match is deleted. Template rows
    ''' missing from EstCoverItem are not added, because the loop walks only the EstCoverItem rows.
    ''' </summary>
    Private Sub CheckEstCoverItem()
        ' Any error raised here moves on to the next statement and is cleared at the end, so
        ' construction of the class continues either way.
        On Error Resume Next
        With New ClassHandleDatabase
            .ConnectionPath = gsTargetAppPath & "Cover\LpCover.mdb"
            .ConnectionOpen("")

            Using dtTmpCover As DataTable = .DataTable("SELECT * FROM CoverItem WHERE CoverID > 100 AND CoverID <= 500;")
                Using dtCover As DataTable = mclsDbEstIndex.DataTable("SELECT * FROM EstCoverItem WHERE CoverID > 100 AND CoverID <= 500;")
                    For nRow As Integer = 0 To dtCover.Rows.Count - 1
                        Dim nCoverCode As Integer = ThatsNullInt(dtCover.Rows(nRow)("CoverID"))
                        ' The filter is built from an integer conversion of the ID, so it is
                        ' always a plain number.
                        Dim dr() As DataRow = dtTmpCover.Select("CoverID=" & nCoverCode)
                        If dr.Length > 0 Then
                            If ThatsNull(dtCover.Rows(nRow)("Title")) <> ThatsNull(dr(0)("Name")) Then
                                ' Apostrophes in the template name are doubled so the name fits
                                ' inside the quoted SQL literal.
                                mclsDbEstIndex.Execute("UPDATE EstCoverItem SET Title='" & Replace(ThatsNull(dr(0)("Name")), "'", "''") & "' WHERE CoverID=" & nCoverCode.ToString)
                            End If
                        Else
                            mclsDbEstIndex.Execute("DELETE FROM EstCoverItem WHERE CoverID=" & nCoverCode.ToString)
                        End If
                    Next
                End Using
            End Using
            .ConnectionClose("")
            .ConnectionDispose()
        End With
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Runs on one pool task per file. It returns -1 when the stop flag is set, or when the path is
    ''' empty, missing or already listed in EstIndex, or when the file name contains an apostrophe.
    ''' Otherwise it runs to the end and returns the Integer default 0. For a new file it raises the
    ''' count and has GetCover2 parse the file and write EstContents rows under the reserved code.
    ''' It undoes those rows if parsing fails, and otherwise inserts the EstIndex row.
    ''' </summary>
    Private Function GetCover(ByVal sFilePathName As String, ByVal sNewEstCode As Integer) As Integer
        On Error Resume Next
        ' -1 marks that no code has been assigned yet; the struct's EstCode mirrors it until the
        ' file is known to be new.
        Dim nNewEstCodePart As Integer = -1
        Console.WriteLine("clsGetCover(" & nNewEstCodePart.ToString & ").GetCover.Start(" & sFilePathName & ", " & sNewEstCode & ")")
        Dim tCoverValues As New TypeCoverStandardItem

        tCoverValues.Clear()
        If mbStop Then Return -1
        If sFilePathName.Length = 0 Then Return -1
        ' A file deleted between the Add call and this point is skipped here.
        If Not System.IO.File.Exists(sFilePathName) Then Return -1

        ' The directory form returned by AddYenMark is both the lookup key below and the stored
        ' EstPath, so both must be built by the same call for an existing row to match.
        Dim sFilePath As String = AddYenMark(System.IO.Path.GetDirectoryName(sFilePathName))
        Dim sFileName As String = System.IO.Path.GetFileName(sFilePathName)
        ' A file name containing an apostrophe is never indexed; the INSERT below places the name
        ' in quotes without escaping it.
        If sFileName.IndexOf("'") > -1 Then Return -1

        Dim dFileCreationTime As DateTime
        Dim dFileLastAccTime As DateTime
        Dim dFileLastWriteTime As DateTime
        Dim lFileSize As Long
        ' Fills the three timestamps and the size through ByRef arguments; they are used in both
        ' the struct and the INSERT.
        Call GetFileDateSize(sFilePathName, dFileCreationTime, dFileLastAccTime, dFileLastWriteTime, lFileSize)

        ' An existing row with the same path and name means the file is already indexed, and the
        ' task ends with -1; only files absent from EstIndex carry on past this check.
        Using dtExist As DataTable = mclsDbEstIndex.DataTable("SELECT * FROM EstIndex WHERE EstPath='" & Replace(sFilePath, "'", "''") & "' AND EstFileName='" & Replace(sFileName, "'", "''") & "'")
            Dim bNewData As Boolean
            If dtExist.Rows.Count = 0 Then
                bNewData = True
            Else
                Return -1
            End If

            tCoverValues.Clear()
            tCoverValues.EstCode = nNewEstCodePart
            tCoverValues.FileName = sFileName
            tCoverValues.FilePath = sFilePath
            ' The size is narrowed to Integer for the struct, while the INSERT below writes the
            ' Long value.
            tCoverValues.FileSize = CInt(lFileSize)
            tCoverValues.CreationTime = dFileCreationTime
            tCoverValues.LastWriteTime = dFileLastWriteTime
            tCoverValues.LastAccessTime = dFileLastAccTime

            If bNewData Then
                If nNewEstCodePart = -1 Then
                    ' Takes the code reserved by Add; GetCover2 passes tCoverValues.EstCode down
                    ' as the EstContents key, so it must be set before that call.
                    nNewEstCodePart = sNewEstCode
                    tCoverValues.EstCode = nNewEstCodePart
                    ' Counted before parsing, so a file whose GetCover2 call fails, and whose rows
                    ' are then deleted, is still included in GetNewDataCount.
                    Threading.Interlocked.Increment(mnNewDataCount)
                End If

                '既にある場合は更新
                If dtExist.Rows.Count > 0 Then
                    mclsDbEstIndex.Execute("DELETE FROM EstIndex WHERE EstCode=" & nNewEstCodePart & ";")
                    mclsDbEstIndex.Execute("DELETE FROM EstContents WHERE EstCode=" & nNewEstCodePart & ";")
                End If

                ' GetCover2 has already written EstContents rows for this code while parsing, so a
                ' False result deletes them and leaves the file out of EstIndex.
                If GetCover2(sFilePathName, tCoverValues) = False Then
                    mclsDbEstIndex.Execute("DELETE FROM EstIndex WHERE EstCode=" & nNewEstCodePart & ";")
                    mclsDbEstIndex.Execute("DELETE FROM EstContents WHERE EstCode=" & nNewEstCodePart & ";")
                    Exit Function
                End If

                ' The column list and the value list are grown in step, so each column name here
                ' lines up with the value appended after it; adding a column means adding to both
                ' strings at the same place.
                Dim sFieldCode As String = "EstCode"
                Dim sValueCode As String = nNewEstCodePart.ToString
                sFieldCode &= ",EstFileName"
                sValueCode = sValueCode & ",'" & sFileName & "'"
                sFieldCode &= ",EstPath"
                sValueCode = sValueCode & ",'" & sFilePath & "'"
                sFieldCode &= ",EstCreationTime"
                ' Timestamps are written with the pattern MM/dd/yyyy HH:mm:ss inside # delimiters,
                ' which is the month-first date literal form that Access SQL reads.
                sValueCode = sValueCode & ",#" & FormatDate(dFileCreationTime, "MM/dd/yyyy HH:mm:ss") & "#"
                sFieldCode &= ",EstLastAccessTime"
                sValueCode = sValueCode & ",#" & FormatDate(dFileLastAccTime, "MM/dd/yyyy HH:mm:ss") & "#"
                sFieldCode &= ",EstLastWriteTime"
                sValueCode = sValueCode & ",#" & FormatDate(dFileLastWriteTime, "MM/dd/yyyy HH:mm:ss") & "#"
                sFieldCode &= ",EstFileSize"
                sValueCode = sValueCode & "," & lFileSize
                sFieldCode &= ",EstData0"
                ' Each cover text is cut by CarefulLeftB with a limit of 255 before quoting;
                ' GetCover2 has already refused texts that contain apostrophes, so they go in
                ' unescaped.
                sValueCode = sValueCode & ",'" & CarefulLeftB(tCoverValues.CoverDate, 255) & "'"
                sFieldCode &= ",EstData1"
                sValueCode = sValueCode & ",'" & CarefulLeftB(tCoverValues.Number, 255) & "'"
                sFieldCode &= ",EstData2"
                sValueCode = sValueCode & ",'" & CarefulLeftB(tCoverValues.Customer, 255) & "'"
                sFieldCode &= ",EstData3"
                sValueCode = sValueCode & ",'" & CarefulLeftB(tCoverValues.Price, 255) & "'"
                sFieldCode &= ",EstData4"
                sValueCode = sValueCode & ",'" & CarefulLeftB(tCoverValues.Place, 255) & "'"
                sFieldCode &= ",EstData5"
                sValueCode = sValueCode & ",'" & CarefulLeftB(tCoverValues.Person, 255) & "'"
                sFieldCode &= ",EstData6"
                sValueCode = sValueCode & ",'" & CarefulLeftB(tCoverValues.UpdateDate, 255) & "'"
                sFieldCode &= ",EstMakeLandVer"
                ' Version goes through ThatsNullNum and is written unquoted as a number.
                sValueCode = sValueCode & "," & ThatsNullNum(tCoverValues.Version)
                ' The file name was already refused at the top if it had an apostrophe, so only an
                ' apostrophe in the directory path reaches this branch; it then deletes the
                ' EstContents rows and adds no EstIndex row.
                If sFileName.IndexOf("'") > -1 OrElse sFilePath.IndexOf("'") > -1 Then
                    mclsDbEstIndex.Execute("DELETE FROM EstContents WHERE EstCode=" & nNewEstCodePart & ";")
                Else
                    mclsDbEstIndex.Execute("INSERT INTO EstIndex (" & sFieldCode & ") VALUES (" & sValueCode & ");")
                End If
            Else '拡張データだけをテーブルから持ってくる
                tCoverValues.CoverDate = ThatsNull(dtExist.Rows(0)("EstData0"))
                tCoverValues.Number = ThatsNull(dtExist.Rows(0)("EstData1"))
                tCoverValues.Customer = ThatsNull(dtExist.Rows(0)("EstData2"))
                tCoverValues.Price = ThatsNull(dtExist.Rows(0)("EstData3"))
                tCoverValues.Place = ThatsNull(dtExist.Rows(0)("EstData4"))
                tCoverValues.Person = ThatsNull(dtExist.Rows(0)("EstData5"))
                tCoverValues.UpdateDate = ThatsNull(dtExist.Rows(0)("EstData6"))
                tCoverValues.Version = ThatsNull(dtExist.Rows(0)("EstMakeLandVer"))

                'いったん、暫定措置で見積Verを取得する
                If tCoverValues.Version.Length = 0 Then
                    tCoverValues.Version = GetCoverMakeLandVer(sFilePathName)
                    mclsDbEstIndex.Execute("UPDATE EstIndex SET EstMakeLandVer=" & ThatsNullNum(tCoverValues.Version) & " WHERE EstPath='" & Replace(sFilePath, "'", "''") & "' AND EstFileName='" & Replace(sFileName, "'", "''") & "'")
                End If
            End If
        End Using
        sFilePathName = ""

    End Function

    ''' <summary>
    ''' Opens the estimate file read-only as a database and fills tCoverValues from it, with the
    ''' layout chosen by extension. ml1 files read the 見積書 table, ml2 files read either the Public
    ''' or the SaveData table, and ml3 to ml8 and cl3 to cl8 files read SaveData rows with ID 4.
    ''' Each branch also calls the matching GetCoverOpenFile function, which writes EstContents rows
    ''' under tCoverValues.EstCode. It returns True only when parsing and those writes succeed and
    ''' no cover text contains an apostrophe.
    ''' </summary>
    Private Function GetCover2(ByVal sFilePathName As String, ByRef tCoverValues As TypeCoverStandardItem) As Boolean
        Dim sVer As String
        Dim sSQL As String
        Dim iVersion As Integer
        Dim sShortDate() As String = Nothing
        Dim sKanjiDate As String

        On Error GoTo GetCover_ERR

        Dim clsDbWorkFile As New ClassHandleDatabase
        Dim sPath As String = sFilePathName
        Dim sErr As String = Nothing
        ' A path refused by IsValidFilePath2 ends the function with the Boolean default False
        ' before anything is opened.
        If IsValidFilePath2(sPath, sErr) = False Then
            Exit Function
        End If

        ' The extension is taken without its dot and lower-cased, so ML3 and ml3 are treated
        ' alike.
        sVer = LCase(System.IO.Path.GetExtension(sFilePathName)).Substring(1)
        Select Case sVer
            ' cl1 and cl2 are not listed, so those files, like any other extension, end with False
            ' before a connection is opened.
            Case "ml1", "ml2", "ml3", "cl3", "ml4", "cl4", "ml5", "cl5", "ml6", "cl6", "ml7", "cl7", "ml8", "cl8"
                clsDbWorkFile.ConnectionPath = sFilePathName
                clsDbWorkFile.ConnectionMode = ClassHandleDatabase.enumDbOpenMode.eReadOnly
                clsDbWorkFile.ConnectionOpen("")
            Case Else
                Exit Function
        End Select

        Select Case LCase(System.IO.Path.GetExtension(sFilePathName)).Substring(1)
            Case "ml1"
                ' Only the first row with Flg 7 is used. If there is none, the fields and the date
                ' array stay empty, and GetCoverOpenFileCover98 below also finds no row, so the
                ' branch returns False.
                sSQL = "SELECT [Field20], [Field2], [Field3], [Field5], [Field11], [Field17], [Field19] FROM 見積書 WHERE [Flg]='7';"
                Using dtTmp As DataTable = clsDbWorkFile.DataTable(sSQL)
                    If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0 Then
                        tCoverValues.Number = ThatsNull(dtTmp.Rows(0)("Field2"))
                        tCoverValues.Customer = ThatsNull(dtTmp.Rows(0)("Field3"))
                        tCoverValues.Price = ThatsNull(dtTmp.Rows(0)("Field5"))
                        tCoverValues.Place = ThatsNull(dtTmp.Rows(0)("Field11"))
                        tCoverValues.Person = ThatsNull(dtTmp.Rows(0)("Field17"))
                        tCoverValues.UpdateDate = FormatDate(ThatsNull(dtTmp.Rows(0)("Field20")), "yyyy/MM/dd")
                        ' All ml1 files get the fixed version text 98.
                        tCoverValues.Version = "98"

                        ' A non-empty Field20 is a complete date; it is split with the patterns
                        ' ggg and y through FormatDateWareki and M and d through FormatDate.
                        ' Otherwise Field19 holds the parts in a form that depends on the file's
                        ' version number.
                        If ThatsNull(dtTmp.Rows(0)("Field20")) <> "" Then
                            ReDim sShortDate(3)
                            sKanjiDate = ThatsNull(dtTmp.Rows(0)("Field20"))
                            sShortDate(0) = FormatDateWareki(sKanjiDate, "ggg")
                            sShortDate(1) = FormatDateWareki(sKanjiDate, "y")
                            sShortDate(2) = FormatDate(sKanjiDate, "M")
                            sShortDate(3) = FormatDate(sKanjiDate, "d")
                        Else
                            sKanjiDate = ThatsNull(dtTmp.Rows(0)("Field19"))
                            Call GetVersion98(clsDbWorkFile, iVersion)
                            ' Versions below 2 use fixed character positions, and so do files with
                            ' no version row, where iVersion keeps its 0. The era is fixed as 平成,
                            ' and Mid from position 4 for 2 characters takes the month; e.g.
                            ' 05-11-20 gives 11 as the month.
                            If iVersion < 2 Then
                                ReDim sShortDate(3)
                                sShortDate(0) = "平成"
                                sShortDate(1) = GetLeftText(sKanjiDate, 2)
                                sShortDate(2) = Mid(sKanjiDate, 4, 2)
                                sShortDate(3) = GetRightText(sKanjiDate, 2)
                            Else
                                ' Version 2 and above keep the parts separated by Chr(5); ReDim
                                ' Preserve makes the array exactly four entries, leaving missing
                                ' parts as Nothing and dropping any extra ones.
                                sShortDate = Split(sKanjiDate, Chr(5))
                                ReDim Preserve sShortDate(3)
                            End If
                        End If
                    End If
                End Using
                '工事名称・施工場所・施工年月
                If GetCoverOpenFileCover98(clsDbWorkFile, tCoverValues.EstCode, mclsDbEstIndex) = False Then
                    clsDbWorkFile.ConnectionClose("", True)
                    clsDbWorkFile.ConnectionDispose()
                    Return False
                End If
            Case "ml2"
                '見積書データ取得
                Select Case clsDbWorkFile.GetDbTableCount()
                    ' More than 8 tables selects the Public layout, and 8 or fewer selects
                    ' SaveData; sVer is reused here to name the layout.
                    Case Is > 8
                        sVer = "Public"
                    Case Else
                        sVer = "SaveData"
                End Select

                ReDim sShortDate(3)
                ' Every ml2 file gets the version text 2000, whichever layout it uses.
                tCoverValues.Version = "2000"
                Select Case sVer
                    Case "Public"
                        '2000Table無いデータの取得
                        sSQL = "SELECT [ID],[LclStr1] FROM [Public] WHERE [ID] BETWEEN 1000 AND 1030 ORDER BY [ID];"
                        Using dtTmp As DataTable = clsDbWorkFile.DataTable(sSQL)
                            If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0 Then
                                For nRow As Integer = 0 To dtTmp.Rows.Count - 1
                                    Select Case ThatsNullNum(dtTmp.Rows(nRow)("ID"))
                                        Case 1002
                                            tCoverValues.Number = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                        Case 1003
                                            tCoverValues.Customer = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                        Case 1005
                                            tCoverValues.Price = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                        Case 1011
                                            tCoverValues.Place = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                        Case 1017
                                            tCoverValues.Person = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                        Case 1023
                                            tCoverValues.UpdateDate = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                        Case 1019
                                            sShortDate(0) = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                        Case 1020
                                            sShortDate(1) = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                        Case 1021
                                            sShortDate(2) = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                        Case 1022
                                            sShortDate(3) = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                                    End Select
                                Next
                            End If
                        End Using
                        ' The Public layout writes its EstContents rows through
                        ' GetCoverOpenFileCoverVer12.
                        If GetCoverOpenFileCoverVer12(clsDbWorkFile, tCoverValues.EstCode, mclsDbEstIndex) = False Then 'ver2
                            clsDbWorkFile.ConnectionClose("", True)
                            clsDbWorkFile.ConnectionDispose()
                            Return False
                        End If
                    Case "SaveData"
                        '2000Table無いデータの取得
                        sSQL = "SELECT [Field1],[Field3] FROM SaveData WHERE ([ID]=0) AND ([Field1] BETWEEN '1000' AND '1030') ORDER BY VAL([Field1]);"
                        Using dtTmp As DataTable = clsDbWorkFile.DataTable(sSQL)
                            If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0 Then
                                For nRow As Integer = 0 To dtTmp.Rows.Count - 1
                                    Dim sData As String = ThatsNull(dtTmp.Rows(nRow)("Field1"))
                                    Select Case sData
                                        Case "1002"
                                            tCoverValues.Number = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                        Case "1003"
                                            tCoverValues.Customer = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                        Case "1005"
                                            tCoverValues.Price = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                        Case "1011"
                                            tCoverValues.Place = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                        Case "1017"
                                            tCoverValues.Person = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                        Case "1023"
                                            tCoverValues.UpdateDate = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                        Case "1019"
                                            sShortDate(0) = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                        Case "1020"
                                            sShortDate(1) = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                        Case "1021"
                                            sShortDate(2) = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                        Case "1022"
                                            sShortDate(3) = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                                    End Select
                                Next
                            End If

                        End Using
                        ' The SaveData layout writes its EstContents rows through
                        ' GetCoverOpenFileCoverVer20.
                        If GetCoverOpenFileCoverVer20(clsDbWorkFile, tCoverValues.EstCode, mclsDbEstIndex) = False Then
                            clsDbWorkFile.ConnectionClose("", True)
                            clsDbWorkFile.ConnectionDispose()
                            Return False
                        End If
                End Select
            Case "ml3", "cl3", "ml4", "cl4", "ml5", "cl5", "ml6", "cl6", "ml7", "cl7", "ml8", "cl8"
                ReDim sShortDate(3)
                ' All rows with ID 4 are loaded once and then filtered in memory by their Field1
                ' key.
                sSQL = "SELECT [Field1],[Field2],[Field3] FROM SaveData WHERE ([ID]=4) ;"
                Using dtTmp As DataTable = clsDbWorkFile.DataTable(sSQL)
                    If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0 Then
                        For nItem As Integer = 1 To 4
                            ' Keys 2 to 5 fill sShortDate 0 to 3 in order, giving the prefix,
                            ' year, month and day that CoverDate is built from below.
                            Dim drTmp() As DataRow = dtTmp.Select("[Field1]='" & Choose(nItem, "2", "3", "4", "5").ToString & "'")
                            If drTmp IsNot Nothing AndAlso drTmp.Length > 0 Then
                                sShortDate(nItem - 1) = ThatsNull(drTmp(0)("Field3"))
                            End If
                        Next
                        For nItem As Integer = 1 To 7
                            ' Choose maps the loop index to a key: 1 to 6, 2 to 39, 3 to 9, 4 to
                            ' 26, 5 to 32, 6 to 34 and 7 to 999. The Select below stores the
                            ' matching Field3 value, except for key 999, where Field2 gives
                            ' Version. E.g. nItem 3 looks up key 9 and sets Price.
                            Dim drTmp() As DataRow = dtTmp.Select("[Field1]='" & Choose(nItem, "6", "39", "9", "26", "32", "34", "999").ToString & "'")
                            If drTmp IsNot Nothing AndAlso drTmp.Length > 0 Then
                                Select Case nItem
                                    Case 1
                                        tCoverValues.Number = ThatsNull(drTmp(0)("Field3"))
                                    Case 2
                                        tCoverValues.Customer = ThatsNull(drTmp(0)("Field3"))
                                    Case 3
                                        tCoverValues.Price = ThatsNull(drTmp(0)("Field3"))
                                    Case 4
                                        tCoverValues.Place = ThatsNull(drTmp(0)("Field3"))
                                    Case 5
                                        tCoverValues.Person = ThatsNull(drTmp(0)("Field3"))
                                    Case 6
                                        tCoverValues.UpdateDate = ThatsNull(drTmp(0)("Field3"))
                                    Case 7
                                        tCoverValues.Version = ThatsNull(drTmp(0)("Field2"))
                                End Select
                            End If
                        Next
                    End If
                End Using
                ' Writes all rows with ID 4 to EstContents; on False the file is closed and the
                ' parse fails.
                If GetCoverOpenFileCoverVer70(clsDbWorkFile, tCoverValues.EstCode, mclsDbEstIndex) = False Then
                    clsDbWorkFile.ConnectionClose("", True)
                    clsDbWorkFile.ConnectionDispose()
                    Return False
                End If
        End Select

        ' Builds CoverDate from the prefix part with half-width and full-width spaces removed.
        ' Year, month and day follow, each padded to two characters with leading spaces unless the
        ' part is 元, and each followed by 年, 月 or 日. E.g. parts 平成, 5, 12, 1 give 平成 5年12月 1日, and
        ' parts 平成, 元, 4, 1 give 平成元年 4月 1日.
        tCoverValues.CoverDate = Replace(Replace(sShortDate(0), " ", ""), "　", "")
        For nCnt As Integer = 1 To 3
            If (Len(sShortDate(nCnt)) < 2) AndAlso (sShortDate(nCnt) <> "元") Then
                tCoverValues.CoverDate = tCoverValues.CoverDate & GetRightText("  " & sShortDate(nCnt), 2)
            Else
                tCoverValues.CoverDate = tCoverValues.CoverDate & sShortDate(nCnt)
            End If
            tCoverValues.CoverDate = tCoverValues.CoverDate & Choose(nCnt, "年", "月", "日").ToString
        Next
        ' Line breaks in Customer and Place are replaced with single spaces before the values are
        ' stored.
        tCoverValues.Customer = Replace(tCoverValues.Customer, vbCrLf, " ")
        tCoverValues.Place = Replace(tCoverValues.Place, vbCrLf, " ")

        ' The success path closes the file connection here; the failure paths above and the error
        ' handler close it themselves.
        clsDbWorkFile.ConnectionClose("", True)
        clsDbWorkFile.ConnectionDispose()

        tCoverValues.CoverDate = ThatsNull(tCoverValues.CoverDate)
        tCoverValues.Number = ThatsNull(tCoverValues.Number)
        tCoverValues.Customer = ThatsNull(tCoverValues.Customer)
        tCoverValues.Price = ThatsNull(tCoverValues.Price)
        tCoverValues.Place = ThatsNull(tCoverValues.Place)
        tCoverValues.Person = ThatsNull(tCoverValues.Person)
        tCoverValues.UpdateDate = ThatsNull(tCoverValues.UpdateDate)

        ' An apostrophe in any cover text fails the parse, because GetCover inserts these texts
        ' into quoted SQL without escaping them; GetCover then deletes the EstContents rows
        ' already written for this code.
        If tCoverValues.CoverDate.IndexOf("'") > -1 Then Return False
        If tCoverValues.Number.IndexOf("'") > -1 Then Return False
        If tCoverValues.Customer.IndexOf("'") > -1 Then Return False
        If tCoverValues.Price.IndexOf("'") > -1 Then Return False
        If tCoverValues.Place.IndexOf("'") > -1 Then Return False
        If tCoverValues.Person.IndexOf("'") > -1 Then Return False
        If tCoverValues.UpdateDate.IndexOf("'") > -1 Then Return False

        Return True

' Error 94 (invalid use of Null) resumes at the statement after the one that failed, so that
' statement is simply skipped. Error 0 falls through, and any other error shows a message box with
' the path and the description. Both non-94 cases then close the file if it was created and return
' False.
GetCover_ERR:
        Select Case Err.Number
            Case 94 '94 使用することが無効なNullです。
                Resume Next
            Case 0
            Case Else
                MsgBox(sFilePathName & vbCrLf & vbCrLf & Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End Select

        If clsDbWorkFile IsNot Nothing Then
            clsDbWorkFile.ConnectionClose("", True)
            clsDbWorkFile.ConnectionDispose()
        End If
        Err.Clear()
        Return False
    End Function

    ''' <summary>
    ''' Copies every row of the Public table into EstContents under lCode, mapping each source key
    ''' to one or more EstContents IDs. E.g. the key 1005 value is converted by
    ''' GetOpenFileConvertCoverPrice and written four times, as IDs 9, 11, 13 and 15. Keys 1009 and
    ''' 1023, and any unlisted key, write nothing. After the loop, the date parts from keys 1019 to
    ''' 1022 are joined into one date and written as ID 34. An empty table returns False, and errors
    ''' move on to the next statement.
    ''' </summary>
    Private Function GetCoverOpenFileCoverVer12(ByRef clsDbSource As ClassHandleDatabase, ByVal lCode As Integer, ByRef clsDbEstIndex As ClassHandleDatabase) As Boolean
        On Error Resume Next

        Dim Data2k() As String
        ReDim Data2k(3)

        Dim Ret As Boolean
        Using dtTmp As DataTable = clsDbSource.DataTable("SELECT * FROM [Public]")
            If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0 Then
                For nRow As Integer = 0 To dtTmp.Rows.Count - 1
                    Dim nID As Integer = ThatsNullInt(dtTmp.Rows(nRow)("ID"))
                    ' Reset for each row, so a row that writes nothing, such as an unlisted key,
                    ' does not end the loop.
                    Ret = True
                    Select Case nID
                        Case 1001
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 35)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 37)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 38)

                        Case 1002
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 6)

                        Case 1003
                            ' The List value is 0 for these four rows, while the other keys pass
                            ' the Result column.
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 39)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 40)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 41)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 42)

                        Case 1004
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 8)

                        Case 1005
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("LclStr1"))), 9)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("LclStr1"))), 11)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("LclStr1"))), 13)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("LclStr1"))), 15)

                        Case 1006
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 10)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 12)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 14)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 16)

                        Case 1007
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 17)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 23)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 21)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 19)

                        Case 1008
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 18)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 24)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 22)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 20)

                        Case 1009
                        Case 1010
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 25)
                        Case 1011
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 26)
                        Case 1012
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 27)
                        Case 1013
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 28)
                        Case 1014
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 29)
                        Case 1015
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 30)
                        Case 1016
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 31)
                        Case 1017
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 32)
                        Case 1018
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 33)
                        Case 1019
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 2)
                            Data2k(0) = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                        Case 1020
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 3)
                            Data2k(1) = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                        Case 1021
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 4)
                            Data2k(2) = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                        Case 1022
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), ThatsNull(dtTmp.Rows(nRow)("LclStr1")), 5)
                            Data2k(3) = ThatsNull(dtTmp.Rows(nRow)("LclStr1"))
                        Case 1023
                        Case 1024
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("LclStr1"))), 15)
                        Case 1025
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Result")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("LclStr1"))), 16)
                    End Select
                    If Ret = False Then Return False
                Next

                ' Joins the parts as prefix, year 年, month 月, day 日 and strips every half-width
                ' and full-width space; if IsDate rejects the result, the ID 34 row is still
                ' written, from the formatted empty text.
                Data2k(0) = Replace(Replace(Data2k(0) & Data2k(1) & "年" & Data2k(2) & "月" & Data2k(3) & "日", "　", ""), " ", "")
                If IsDate(Data2k(0)) = False Then Data2k(0) = ""
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, FormatDate(Data2k(0), "yyyy/MM/dd"), 34)
                If Ret = False Then Return False
            Else '---- 2000DBファイルが無い場合。
                Return False
            End If


        End Using
        If Err.Number Then Err.Clear()
        Return True
    End Function

    ''' <summary>
    ''' Same key-to-ID mapping as GetCoverOpenFileCoverVer12, but reads SaveData rows with ID 0,
    ''' taking the key from Field1, the List value from Field2 and the text from Field3.
    ''' </summary>
    Private Function GetCoverOpenFileCoverVer20(ByRef clsDbSource As ClassHandleDatabase, ByVal lCode As Integer, ByRef clsDbEstIndex As ClassHandleDatabase) As Boolean
        On Error Resume Next

        Dim Data2k() As String
        ReDim Data2k(3)

        Dim Ret As Boolean
        Using dtTmp As DataTable = clsDbSource.DataTable("SELECT * FROM SaveData WHERE [ID]=0;")
            If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0 Then
                For nRow As Integer = 0 To dtTmp.Rows.Count - 1
                    Ret = True
                    ' Field1 is converted to an integer so that it matches the numeric Case keys.
                    Select Case ThatsNullInt(dtTmp.Rows(nRow)("Field1"))
                        Case 1001
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 35)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 37)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 38)

                        Case 1002
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 6)
                        Case 1003
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(nRow)("Field3")), 39)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(nRow)("Field3")), 40)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(nRow)("Field3")), 41)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(nRow)("Field3")), 42)

                        Case 1004
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 8)

                        Case 1005
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("Field3"))), 9)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("Field3"))), 11)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("Field3"))), 13)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("Field3"))), 15)

                        Case 1006
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 10)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 12)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 14)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 16)

                        Case 1007
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 17)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 23)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 21)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 19)

                        Case 1008
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 18)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 24)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 22)
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 20)
                        Case 1009
                        Case 1010
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 25)
                        Case 1011
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 26)
                        Case 1012
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 27)
                        Case 1013
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 28)
                        Case 1014
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 29)
                        Case 1015
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 30)
                        Case 1016
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 31)
                        Case 1017
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 32)
                        Case 1018
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 33)
                        Case 1019
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 2)
                            Data2k(0) = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                        Case 1020
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 3)
                            Data2k(1) = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                        Case 1021
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 4)
                            Data2k(2) = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                        Case 1022
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), ThatsNull(dtTmp.Rows(nRow)("Field3")), 5)
                            Data2k(3) = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                        Case 1023
                        Case 1024
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("Field3"))), 15)
                        Case 1025
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullInt(dtTmp.Rows(nRow)("Field2")), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("Field3"))), 16)
                    End Select
                    If Ret = False Then Return False
                Next

                Data2k(0) = Replace(Replace(Data2k(0) & Data2k(1) & "年" & Data2k(2) & "月" & Data2k(3) & "日", "　", ""), " ", "")
                If IsDate(Data2k(0)) = False Then Data2k(0) = ""
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, FormatDate(Data2k(0), "yyyy/MM/dd"), 34)
                If Ret = False Then Return False
            Else '---- 2000DBファイルが無い場合。
                Return False
            End If
        End Using
        If Err.Number Then Err.Clear()
        Return True
    End Function

    ''' <summary>
    ''' Copies every SaveData row with ID 4 into EstContents, using the Field1 key directly as the
    ''' EstContents ID and Field2 as List. IDs 9, 11, 13 and 15 go through
    ''' GetOpenFileConvertCoverPrice, while ID 34 is skipped and rebuilt from the date parts in IDs
    ''' 2 to 5. Each ID from 1 to 47 that the file lacks, other than 34, then gets an empty row
    ''' holding only EstCode and ID. A failed write ends the function with the Boolean default
    ''' False.
    ''' </summary>
    Private Function GetCoverOpenFileCoverVer70(ByRef clsDbSource As ClassHandleDatabase, ByVal lCode As Integer, ByRef clsDbEstIndex As ClassHandleDatabase) As Boolean
        On Error Resume Next
        '工事名称・施工場所・施工年月
        Dim bContents(47) As Boolean
        Dim sDate(3) As String
        Dim bRet As Boolean
        Using dtTmp As DataTable = clsDbSource.DataTable("SELECT * FROM SaveData WHERE [ID]=4;")
            If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0 Then
                For nRow As Integer = 0 To dtTmp.Rows.Count - 1
                    bRet = True
                    Dim nID As Integer = ThatsNullInt(dtTmp.Rows(nRow)("Field1"))
                    Select Case nID
                        Case 9, 11, 13, 15
                            ' Field2 goes through ThatsNullNum, as for the other IDs, before it
                            ' becomes the Decimal lList.
                            bRet = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullNum(ThatsNull(dtTmp.Rows(nRow)("Field2"))), GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(nRow)("Field3"))), nID)
                        Case 34
                        Case Else
                            bRet = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, ThatsNullNum(ThatsNull(dtTmp.Rows(nRow)("Field2"))), ThatsNull(dtTmp.Rows(nRow)("Field3")), nID)
                    End Select
                    If bRet = False Then Exit Function
                    Select Case nID
                        Case 2 To 5
                            sDate(nID - 2) = ThatsNull(dtTmp.Rows(nRow)("Field3"))
                    End Select
                    ' bContents covers indexes 0 to 47, so keys above 47, such as 999, are
                    ' inserted but not tracked.
                    If nID <= UBound(bContents) Then
                        bContents(nID) = True
                    End If
                Next

                ' E.g. a file with rows only for IDs 1 to 33 gets empty rows here for IDs 35 to
                ' 47.
                For nRow As Integer = 1 To UBound(bContents)
                    If bContents(nRow) = False And nRow <> 34 Then
                        clsDbEstIndex.Execute("INSERT INTO EstContents (EstCode,[ID]) VALUES (" & lCode.ToString & "," & nRow.ToString & ");")
                    End If
                Next
                sDate.SetValue(Replace(Replace(sDate(0) & sDate(1) & "年" & sDate(2) & "月" & sDate(3) & "日", "　", ""), " ", ""), 0)
                ' The date is dropped when ThatsNullNum gives zero for the year part or when
                ' IsDate rejects the joined text; the ID 34 row is still written, from the empty
                ' text.
                If ThatsNullNum(sDate(1)) = 0 OrElse IsDate(sDate(0)) = False Then
                    sDate.SetValue("", 0)
                End If

                bRet = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, FormatDate(sDate(0), "yyyy/MM/dd"), 34)
                If bRet = False Then Exit Function
            Else '---- 2000DBファイルが無い場合。
                Return False
            End If
        End Using

        If Err.Number Then Err.Clear()
        Return True
    End Function


    ''' <summary>
    ''' Writes a fixed set of EstContents rows from the first 見積書 row with Flg 7, always with List
    ''' 0. IDs 35, 37, 38 and 8 get empty text, and Field2, Field3, Field5 to Field8 and Field10 to
    ''' Field18 fill the rest. Field3 and Field5 to Field8 each go to four IDs. The date goes to IDs
    ''' 2 to 5 as separate parts and to ID 34 as yyyy/MM/dd. It returns True whenever such a row
    ''' exists, whatever the individual writes return, and False when there is none.
    ''' </summary>
    Private Function GetCoverOpenFileCover98(ByRef clsDbSource As ClassHandleDatabase, ByVal lCode As Integer, ByRef clsDbEstIndex As ClassHandleDatabase) As Boolean
        On Error Resume Next

        Dim sDateKanji As String
        Dim sShortDate(3) As String
        Dim index As Integer = 0
        Dim Pos As Integer
        Dim Ret As Boolean
        Using dtTmp As DataTable = clsDbSource.DataTable("SELECT * FROM 見積書 WHERE Flg = '7';")
            If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0 Then
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, "", 35)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, "", 37)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, "", 38)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field2")), 6)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field3")), 39)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field3")), 40)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field3")), 41)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field3")), 42)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, "", 8)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(0)("Field5"))), 9)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(0)("Field5"))), 11)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(0)("Field5"))), 13)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, GetOpenFileConvertCoverPrice(ThatsNull(dtTmp.Rows(0)("Field5"))), 15)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field6")), 10)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field6")), 12)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field6")), 14)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field6")), 16)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field7")), 17)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field7")), 19)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field7")), 21)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field7")), 23)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field8")), 18)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field8")), 20)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field8")), 22)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field8")), 24)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field10")), 25)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field11")), 26)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field12")), 27)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field13")), 28)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field14")), 29)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field15")), 30)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field16")), 31)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field17")), 32)
                Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, ThatsNull(dtTmp.Rows(0)("Field18")), 33)

                ' Each date part is written as soon as it is made, with sShortDate(0) reused as
                ' scratch space for every part.
                If Len(ThatsNull(dtTmp.Rows(0)("Field20"))) > 0 Then
                    sDateKanji = ThatsNull(dtTmp.Rows(0)("Field20"))
                    '年月日の分離
                    sShortDate(0) = FormatDateWareki(sDateKanji, "ggg")
                    Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, sShortDate(0), 2)
                    sShortDate(0) = FormatDateWareki(sDateKanji, "y")
                    Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, sShortDate(0), 3)
                    sShortDate(0) = FormatDate(sDateKanji, "M")
                    Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, sShortDate(0), 4)
                    sShortDate(0) = FormatDate(sDateKanji, "d")
                    Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, sShortDate(0), 5)

                    sShortDate(0) = FormatDate(sDateKanji, "yyyy/MM/dd")
                    Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, sShortDate(0), 34)
                Else
                    sDateKanji = ThatsNull(dtTmp.Rows(0)("Field19"))
                    Dim iVersion As Integer
                    GetVersion98(clsDbSource, iVersion)

                    ' As in GetCover2, versions below 2 use fixed character positions with the era
                    ' fixed as 平成, and so does a missing version row, which leaves iVersion at 0.
                    If iVersion < 2 Then
                        Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, "平成", 2)
                        Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, GetLeftText(sDateKanji, 2), 3)
                        Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, Mid(sDateKanji, 4, 2), 4)
                        Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, GetRightText(sDateKanji, 2), 5)

                        sShortDate(0) = FormatDate("平成" & GetLeftText(sDateKanji, 2) & "年" & Mid(sDateKanji, 4, 2) & "月" & GetRightText(sDateKanji, 2), "yyyy/MM/dd")
                        Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, sShortDate(0), 34)
                    Else
                        ' The trailing Chr(5) lets each of the four passes take the text before
                        ' the first separator and then drop it, the last part included. E.g. 平成,
                        ' 5, 4, 1 joined by Chr(5) give IDs 2 to 5 the values 平成, 5, 4 and 1, and
                        ' build 平成5年4月1日 for ID 34.
                        sDateKanji = sDateKanji & Chr(5)
                        sShortDate(0) = ""
                        index = 0
                        Do Until index > 3
                            Pos = InStr(sDateKanji, Chr(5))
                            Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, GetLeftText(sDateKanji, Pos - 1), 2 + index)
                            Select Case index
                                Case 0
                                    sShortDate(0) = sShortDate(0) & GetLeftText(sDateKanji, Pos - 1)
                                Case 1
                                    sShortDate(0) = sShortDate(0) & GetLeftText(sDateKanji, Pos - 1) & "年"
                                Case 2
                                    sShortDate(0) = sShortDate(0) & GetLeftText(sDateKanji, Pos - 1) & "月"
                                Case 3
                                    sShortDate(0) = sShortDate(0) & GetLeftText(sDateKanji, Pos - 1) & "日"
                            End Select
                            sDateKanji = Mid(sDateKanji, Pos + 1, Len(sDateKanji))
                            index = index + 1
                        Loop
                        sShortDate(0) = FormatDate(sShortDate(0), "yyyy/MM/dd")
                        Ret = GetCoverOpenFileAddNewRecord(clsDbEstIndex, lCode, 0, sShortDate(0), 34)
                    End If
                End If
                Return True
            Else '---- 見積書Tableがない場合
                Return False
            End If
        End Using
        If Err.Number Then Err.Clear()
        Return True
    End Function

    ''' <summary>
    ''' Inserts one EstContents row with the data quoted as given, so text containing an apostrophe
    ''' is refused with False before any SQL runs. Because errors resume at the next statement, a
    ''' failed Execute shows up in Err.Number and is turned into False; every other path returns
    ''' True.
    ''' </summary>
    Private Function GetCoverOpenFileAddNewRecord(ByRef clsDbEstIndex As ClassHandleDatabase, ByVal lCode As Integer, ByVal lList As Decimal, ByVal sData As String, ByVal lID As Integer) As Boolean
        On Error Resume Next 'ここは必要
        If sData.IndexOf("'") > -1 Then Return False

        clsDbEstIndex.Execute("INSERT INTO EstContents (EstCode,[ID],List,Data) VALUES (" & lCode.ToString & "," & lID.ToString & "," & lList.ToString & ",'" & sData & "');")
        If Err.Number Then
            Err.Clear()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Pulls the first run of digits out of a price text and drops the commas inside it. Commas are
    ''' skipped anywhere, and once a digit has been seen, the first other character ends the scan.
    ''' E.g. \ 1,234,500- gives 1234500, and 12.5 gives 12. Text with no digit is returned narrowed
    ''' but otherwise unchanged.
    ''' </summary>
    Private Function GetOpenFileConvertCoverPrice(ByVal sStr As String) As String

        On Error Resume Next

        Dim Cnt As Integer
        Dim str As String = ""
        Dim wStr As String
        Dim max As Boolean = False

        ' Narrowing turns full-width digits and commas into half-width ones, so the ASCII code
        ' ranges below match them.
        sStr = StrConv(sStr, VbStrConv.Narrow)
        For Cnt = 1 To Len(sStr)
            wStr = Mid(sStr, Cnt, 1)
            ' Code 44 is the comma and 48 to 57 are the digits 0 to 9; codes up to 47 and above 57
            ' are other characters, which are skipped before the first digit and end the scan
            ' after it.
            Select Case Asc(wStr)
                Case Is = 44
                Case Is <= 47
                    If max = True Then Exit For
                Case Is <= 57
                    max = True
                    str = str + wStr
                Case Else
                    If max = True Then Exit For
            End Select
        Next
        If Len(str) > 0 Then
            GetOpenFileConvertCoverPrice = str
        Else
            GetOpenFileConvertCoverPrice = sStr
        End If

        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Gives the number stored in EstMakeLandVer. Ver7 and Ver8 files read it from Field2 of the
    ''' SaveData row with ID 4 and key 999, the same row that GetCover2 takes Version from. The
    ''' older kinds get the fixed values 2004, 2003, 2002, 2000 or 98. An unknown kind or a failed
    ''' read leaves 0.
    ''' </summary>
    Private Function GetCoverMakeLandVer(ByVal sFileFullName As String) As Integer
        On Error Resume Next
        Dim tVer As EnumEstFileVersion = GetEstFileVersion(sFileFullName)
        Dim iVersion As Integer

        Select Case tVer
            Case EnumEstFileVersion.eVer7, EnumEstFileVersion.eVer8
                With New ClassHandleDatabase
                    .ConnectionPath = sFileFullName
                    .ConnectionMode = ClassHandleDatabase.enumDbOpenMode.eReadOnly
                    .ConnectionOpen("")
                    iVersion = ThatsNullInt(.ExecuteScalarString("SELECT Field2 FROM SaveData WHERE [ID]=4 AND Field1='999';"))
                    .ConnectionClose("", True)
                    .ConnectionDispose()
                End With
            Case EnumEstFileVersion.eVer6
                iVersion = 2004
            Case EnumEstFileVersion.eVer5
                iVersion = 2003
            Case EnumEstFileVersion.eVer4
                iVersion = 2002
            Case EnumEstFileVersion.eVer2A, EnumEstFileVersion.eVer2B, EnumEstFileVersion.eVer3
                iVersion = 2000
            Case EnumEstFileVersion.eVer1
                iVersion = 98
        End Select

        If Err.Number Then Err.Clear()
        Return iVersion
    End Function

    ''' <summary>
    ''' Decides the file kind from the last three characters of the name, ignoring case. Only ml2
    ''' needs the file opened: 8 or more tables mean eVer2A and fewer mean eVer2B. Any other ending,
    ''' including cl1 and cl2, gives eUnknown.
    ''' </summary>
    Friend Function GetEstFileVersion(ByRef sFileName As String) As EnumEstFileVersion
        On Error Resume Next

        Dim iVersion As EnumEstFileVersion
        Select Case LCase(Right(sFileName, 3))
            Case "ml8", "cl8"
                iVersion = EnumEstFileVersion.eVer8
            Case "ml7", "cl7"
                iVersion = EnumEstFileVersion.eVer7
            Case "ml6", "cl6"
                iVersion = EnumEstFileVersion.eVer6
            Case "ml5", "cl5"
                iVersion = EnumEstFileVersion.eVer5
            Case "ml4", "cl4"
                iVersion = EnumEstFileVersion.eVer4
            Case "ml3", "cl3"
                iVersion = EnumEstFileVersion.eVer3
            Case "ml2"
                Dim clsDbWorkFile As New ClassHandleDatabase
                clsDbWorkFile.ConnectionPath = sFileName
                clsDbWorkFile.ConnectionMode = ClassHandleDatabase.enumDbOpenMode.eReadOnly
                clsDbWorkFile.ConnectionOpen("")
                If clsDbWorkFile.GetDbTableCount() >= 8 Then
                    iVersion = EnumEstFileVersion.eVer2A
                Else
                    iVersion = EnumEstFileVersion.eVer2B
                End If
                clsDbWorkFile.ConnectionClose("", True)
                clsDbWorkFile.ConnectionDispose()
                clsDbWorkFile = Nothing
            Case "ml1"
                iVersion = EnumEstFileVersion.eVer1
            Case Else
                iVersion = EnumEstFileVersion.eUnknown
        End Select

        If Err.Number Then Err.Clear()
        Return iVersion
    End Function

    Private Function FormatTotalPrice(ByVal sTotal As String) As String
        FormatTotalPrice = ""

        On Error Resume Next
        If Len(sTotal) > 0 Then
            FormatTotalPrice = Replace(sTotal, "\", "")
            FormatTotalPrice = Replace(FormatTotalPrice, "-", "")
            FormatTotalPrice = Replace(FormatTotalPrice, " ", "")
            If IsNumeric(FormatTotalPrice) = False Then
                FormatTotalPrice = sTotal
            Else
                FormatTotalPrice = TenChaun(FormatTotalPrice)
            End If
        End If
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' 98バージョンを取得する
    ''' </summary>
    Friend Sub GetVersion98(ByVal clsDbWorkFile As ClassHandleDatabase, ByRef iVersion As Integer)
        ' Reads Field1 of the 見積書 row with Flg 0 and Cnt 99 through Single and then Integer, so
        ' 2.0 gives 2; CInt rounds halves to even, so 2.5 also gives 2. With no such row, or a
        ' value that fails to convert, iVersion keeps the value the caller passed in.
        On Error Resume Next
        Using dtTmp As DataTable = clsDbWorkFile.DataTable("SELECT Field1 FROM 見積書 WHERE Flg = '0' AND Cnt = '99' ;")
            If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count > 0 Then
                iVersion = CInt(CSng(dtTmp.Rows(0)("Field1")))
            End If
        End Using
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' 見積書ファイルバージョンを示す列挙体
    ''' </summary>
    Friend Enum EnumEstFileVersion
        eVer1   ' 見積書Ver1 98 Ver7 (.ml1)
        eVer2A  ' 見積書Ver2 2000 Ver7 (.ml2 2000以降で作成されたもの)
        eVer2B  ' 見積書Ver2 2000 Ver7 (.ml2 2000より前に作成されたもの)
        eVer3   ' 見積書Ver3 2000 (.ml3/.cl3)
        eVer4   ' 見積書Ver4 2002 (.ml4/.cl4)
        eVer5   ' 見積書Ver5 2003 (.ml5/.cl5)
        eVer6   ' 見積書Ver6 2004 (.ml6/.cl6)
        eVer7   ' 見積書Ver7 2005-2006 (.ml7/.cl7)
        eVer8   ' 見積書Ver8 2007- (.ml8/.cl8)
        ''' <summary>
        ''' eUnknown is set to -1 so that it stays apart from the other members, which count up from
        ''' 0 starting at eVer1.
        ''' </summary>
        eUnknown = -1
    End Enum

    ''' <summary>
    ''' カバー用データの標準アイテム構造体
    ''' </summary>
    Friend Structure TypeCoverStandardItem
        Public EstCode As Integer
        Public CoverDate As String
        Public Number As String
        Public Customer As String
        Public Price As String
        Public Place As String
        Public Person As String
        Public UpdateDate As String
        Public Version As String
        Public FileName As String
        Public FilePath As String
        Public FileSize As Integer
        Public CreationTime As DateTime
        Public LastWriteTime As DateTime
        Public LastAccessTime As DateTime

        ''' <summary>
        ''' EstCode -1 marks a cover with no code yet, which GetCover relies on until it assigns the
        ''' reserved code; the three times are reset to the default DateTime value.
        ''' </summary>
        Friend Sub Clear()
            EstCode = -1
            CoverDate = ""
            Number = ""
            Customer = ""
            Price = ""
            Place = ""
            Person = ""
            UpdateDate = ""
            Version = ""
            FileName = ""
            FilePath = ""
            FileSize = 0
            CreationTime = Nothing
            LastWriteTime = Nothing
            LastAccessTime = Nothing
        End Sub
    End Structure

End Class
