' Carries expense settings from an earlier year's database into the current-year database, and
' into a freshly copied last-year database, choosing a copy routine by source year. Callers set
' the path, year and progress-range properties, then call OldToNew or OldToNewLastYear. The chosen
' routine opens the target through ClassHandleDatabase and links the source table into it as
' LinkHikitugi. It then replaces a band of Expenses rows, merges ExpOption values and drops the
' link. On success a routine sets the NeedCompact flag through its ByRef argument, and
' ConvertTo2015 then adds worker rows to whichever file msTargetPath names at that moment.
Imports System.IO

Friend Class ClassExp
    ''' <summary>
    ''' Source database that every copy routine reads; the same source feeds both the current-year
    ''' and the last-year targets.
    ''' </summary>
    Private msSourcePath As String
    Private msTargetPathLastYear As String
    Private msTargetPath As String
    ''' <summary>
    ''' Template database copied to the last-year target when no target file is present after the
    ''' backup step.
    ''' </summary>
    Private msSourceCDPathLastYear As String
    Private msSet1Path As String
    ''' <summary>
    ''' Chooses which copy routine OldToNew runs and gates OldToNewLastYear;
    ''' OldToNewFrom2009MinPrice also compares it directly with mnTargetYear.
    ''' </summary>
    Private mnSourceYear As Integer
    ''' <summary>
    ''' Passed only to the last-year copy routine; OldToNewFrom2009MinPrice does not read it.
    ''' </summary>
    Private mnTargetYearLastYear As Integer
    ''' <summary>
    ''' Gates OldToNew and is compared with mnSourceYear by OldToNewFrom2009MinPrice.
    ''' </summary>
    Private mnTargetYear As Integer
    ''' <summary>
    ''' Set to True through the ByRef argument by a copy routine that runs to the end; nothing here
    ''' resets it to False.
    ''' </summary>
    Private mbNeedCompactLastYear As Boolean
    Private mbNeedCompact As Boolean
    ''' <summary>
    ''' Lower and upper ends of the frmWait percent band onto which ShowPercent maps 0 to 100; both
    ''' stay 0 unless PerRange1 and PerRange2 are set, which pins the bar at 0.
    ''' </summary>
    Private mnPerArea1 As Integer
    Private mnPerArea2 As Integer

    Friend Property SourcePath() As String
        Get
            Return msSourcePath
        End Get
        Set(ByVal Value As String)
            msSourcePath = Value
        End Set
    End Property

    Friend Property TargetPathLastYear() As String
        Get
            Return msTargetPathLastYear
        End Get
        Set(ByVal Value As String)
            msTargetPathLastYear = Value
        End Set
    End Property

    Friend Property TargetPath() As String
        Get
            Return msTargetPath
        End Get
        Set(ByVal Value As String)
            msTargetPath = Value
        End Set
    End Property

    Friend Property SourceCDPathLastYear() As String
        Get
            Return msSourceCDPathLastYear
        End Get
        Set(ByVal Value As String)
            msSourceCDPathLastYear = Value
        End Set
    End Property

    Friend Property SourceYear() As Integer
        Get
            Return mnSourceYear
        End Get
        Set(ByVal Value As Integer)
            mnSourceYear = Value
        End Set
    End Property

    Friend Property TargetYearLastYear() As Integer
        Get
            Return mnTargetYearLastYear
        End Get
        Set(ByVal Value As Integer)
            mnTargetYearLastYear = Value
        End Set
    End Property

    Friend Property TargetYear() As Integer
        Get
            Return mnTargetYear
        End Get
        Set(ByVal Value As Integer)
            mnTargetYear = Value
        End Set
    End Property

    Friend Property NeedCompactLastYear() As Boolean
        Get
            Return mbNeedCompactLastYear
        End Get
        Set(ByVal Value As Boolean)
            mbNeedCompactLastYear = Value
        End Set
    End Property

    Friend Property NeedCompact() As Boolean
        Get
            Return mbNeedCompact
        End Get
        Set(ByVal Value As Boolean)
            mbNeedCompact = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only; only ShowPercent reads the stored value.
    ''' </summary>
    Friend WriteOnly Property PerRange1() As Integer
        Set(ByVal Value As Integer)
            mnPerArea1 = Value
        End Set
    End Property

    Friend WriteOnly Property PerRange2() As Integer
        Set(ByVal Value As Integer)
            mnPerArea2 = Value
        End Set
    End Property

    Private Sub ShowPercent(ByVal nPercent As Integer)
        ' Scales a step's 0–100 progress into the band: with PerRange1=20, PerRange2=60 and
        ' nPercent=50, (60-20)*50/100=20, plus 20 gives 40. Int floors the product, so 33 percent
        ' of that band gives 13.2, then 13, shown as 33.
        frmWait.SetPercent(CInt(Int((mnPerArea2 - mnPerArea1) * nPercent / 100) + mnPerArea1))
    End Sub

    '前年度データ作成
    Friend Sub OldToNewLastYear()
        ' Last-year files are made only for sources from 2005 on; earlier sources leave the
        ' last-year target, its backup and its compaction flag untouched.
        If mnSourceYear < 2005 Then Exit Sub
        ' Backs up the last-year target, re-creates it from the template and copies the source
        ' into it; this has to finish before ConvertTo2015 reads the file.
        Call OldToNewLastYearFrom2004(mnSourceYear, mnTargetYearLastYear, msSourcePath, msTargetPathLastYear, mbNeedCompactLastYear)
        ' ConvertTo2015 opens msTargetPath, so it is pointed at msTargetPathLastYear for this
        ' call and restored afterwards.
        Dim sTargetPathBak As String = msTargetPath
        msTargetPath = msTargetPathLastYear
        Call ConvertTo2015()
        msTargetPath = sTargetPathBak
    End Sub

    '今年度データ作成
    Friend Sub OldToNew()
        ' A target year before 2005 skips everything, ConvertTo2015 included.
        If mnTargetYear < 2005 Then Exit Sub
        Select Case mnSourceYear
            ' Sources before 2002 copy nothing, yet ConvertTo2015 below still runs on the existing
            ' target.
            Case Is < 2002
            Case 2002
                Call OldToNewFrom2002(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
            Case 2003, 2004
                Call OldToNewFrom2003(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
            Case 2005 To 2008
                Call OldToNewFrom2005(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
            Case Is >= 2009
                Call OldToNewFrom2009(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
        End Select
        ' Also runs when a copy routine exited early because a file was missing, since it checks
        ' the target file itself; an error thrown by the copy routine skips it.
        Call ConvertTo2015()
    End Sub

    '''=========================================================================
    '''<summary>
    '''  （前年度データ作成＜経年対応プログラムより）
    '''</summary>
    '''=========================================================================
    Private Sub OldToNewLastYearFrom2004(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, _
                                ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        Dim lAttributes As FileAttributes

        ' Any failing step raises its error to the caller, so the later steps do not run.
        On Error GoTo 0
        ' The old target is renamed to LpExp plus gsToday plus .Old in its own folder. DeleteFile
        ' is called first with that folder and name because File.Move fails when the destination
        ' already exists. With gsToday empty, an existing target is kept as it is and not
        ' re-copied.
        If File.Exists(sTargetPath) And Len(gsToday) > 0 Then
            DeleteFile(GetFilePath(sTargetPath), "LpExp" & gsToday & ".Old")
            Call File.Move(sTargetPath, GetFilePath(sTargetPath) & "LpExp" & gsToday & ".Old")
        End If

        If Not Directory.Exists(GetFilePath(sTargetPath)) Then
            Call Directory.CreateDirectory(GetFilePath(sTargetPath))
        End If

        ' After the rename the target is gone, so the template is copied in; the read-only
        ' attribute is cleared so the SQL updates that follow can write to the copy.
        If Not File.Exists(sTargetPath) Then
            Call File.Copy(msSourceCDPathLastYear, sTargetPath)
            lAttributes = File.GetAttributes(sTargetPath)
            lAttributes = lAttributes And (Not FileAttributes.ReadOnly)
            Call File.SetAttributes(sTargetPath, lAttributes)
            Call gclsHandleDao.ChangeMdb(sTargetPath)
        End If

        ' Only sources from 2005 on are carried over. A failure leaves the target as far as it got
        ' and is passed on to the caller.
        Select Case nSourceYear
            Case 2005 To 2008
                Call OldToNewFrom2005(nSourceYear, nTargetYear, sSourcePath, sTargetPath, bNeedCompact)
            Case Is >= 2009
                Call OldToNewFrom2009(nSourceYear, nTargetYear, sSourcePath, sTargetPath, bNeedCompact)
        End Select

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    '''  （経年対応プログラム 2.03.10 版より 2003年から 2003年対応型へ移行）
    ''' </summary>
    Private Sub OldToNewFrom2003(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, _
                                ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        Dim clsDbSource, clsDbTarget As New ClassHandleDatabase
        Dim sSql As String
        Dim n, i As Integer

        On Error GoTo Err_

        ' A missing source or target ends the routine quietly: no error is raised and bNeedCompact
        ' keeps its value.
        If Not File.Exists(sSourcePath) Then Exit Sub
        If Not File.Exists(sTargetPath) Then Exit Sub

        Call ShowPercent(10)
        clsDbTarget.ConnectionPath = sTargetPath
        Call clsDbTarget.ConnectionOpen()

        clsDbSource.ConnectionPath = sSourcePath
        Call clsDbSource.ConnectionOpen()

        Call ShowPercent(20)
        '基本データ用リンク
        Call MakeLinkTable(clsDbSource, clsDbTarget, "Expenses", "LinkHikitugi")
        Call ShowPercent(30)

        Call ShowPercent(35)

        ' Deleting and then inserting with the same filter replaces the target's Big=11 rows,
        ' except Mdl 99, 17 and 18 and Sml 0, with the source's; target rows in that range that
        ' the source lacks are lost.
        sSql = ""
        sSql = sSql & "DELETE * "
        sSql = sSql & "FROM Expenses "
        sSql = sSql & "WHERE Big=11 AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Sml>0;"
        Call clsDbTarget.Execute(sSql)

        Call ShowPercent(40)
        sSql = ""
        sSql = sSql & "INSERT INTO Expenses "
        sSql = sSql & "SELECT * "
        sSql = sSql & "FROM LinkHikitugi "
        sSql = sSql & "WHERE Big=11 AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Sml>0;"
        Call clsDbTarget.Execute(sSql)

        Call ShowPercent(45)
        ' Renumbers the carried-over rows by ascending Sml starting at ID 111: rows with Sml 1, 2
        ' and 5 get 111, 112 and 113. Each UPDATE matches on Mdl and Sml, so rows sharing both
        ' values end with the later ID.
        n = 111
        '固定資産税

        Using dt As DataTable = clsDbTarget.DataTable("SELECT * FROM Expenses WHERE Big=11 AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Sml>0 ORDER BY Sml;")
            For i = 0 To dt.Rows.Count - 1
                Call clsDbTarget.Execute("UPDATE Expenses SET [ID]=" & n.ToString & ",Line=0,経費環境=True WHERE Big=11 AND Mdl=" & _
                                        ThatsNullNum(dt.Rows(i).Item("Mdl")).ToString & " AND Sml=" & _
                                        ThatsNullNum(dt.Rows(i).Item("Sml")).ToString)
                n = n + 1
            Next i
        End Using
        Call ShowPercent(60)

        ' Maps single old ExpOption values, found by ID, onto the new layout found by Big, Mdl and
        ' Kind: the Result of ID 181 goes to Big 11, Mdl 17, Kind -1.
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 180, 11, 15, 0, "Result")
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 181, 11, 17, -1, "Result")
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 182, 11, 18, -1, "Result")
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 183, 11, 16, 1, "Result")
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 184, 11, 19, -1, "Result")
        Call ShowPercent(80)

        ' From ID 281 on, mostly the old row's Contents column is read and written into the new
        ' row's Result. ID 283 feeds two new rows: Mdl 16 from its Result and Mdl 53 from its
        ' Contents.
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 280, 11, 15, 1, "Result")
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 281, 11, 51, 1, "Contents")
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 282, 11, 52, 1, "Contents")
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 283, 11, 16, 1, "Result")
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 283, 11, 53, 1, "Contents")
        Call OldToNewFrom2003Sub(clsDbSource, clsDbTarget, 284, 11, 54, 1, "Contents")
        ' The link is dropped before the error check, so it is removed even when an earlier
        ' statement only recorded an error.
        If clsDbTarget.IsExistTable("LinkHikitugi") Then
            Call clsDbTarget.Execute("DROP Table LinkHikitugi;")
        End If
        ' Errors that the target wrapper only recorded are raised here, so the handler below
        ' closes both connections and rethrows.
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        Call clsDbSource.ConnectionClose()
        Call clsDbSource.ConnectionDispose()

        Call clsDbTarget.ConnectionClose()
        Call clsDbTarget.ConnectionDispose()

        Call ShowPercent(100)
        ' Set only when every step succeeded and both connections are closed.
        bNeedCompact = True
        Exit Sub

Err_:
        ' The exception is taken before cleanup and thrown afterwards, so the caller sees the
        ' original error with the connections closed and progress at 100.
        Dim exErr As Exception = Err.GetException()
        If clsDbSource IsNot Nothing Then
            Call clsDbSource.ConnectionClose()
            Call clsDbSource.ConnectionDispose()
        End If
        If clsDbTarget IsNot Nothing Then
            Call clsDbTarget.ConnectionClose()
            Call clsDbTarget.ConnectionDispose()
        End If
        Call ShowPercent(100)
        Throw exErr
    End Sub

    ' 2003→2003に新ExpOptionに更新
    Private Sub OldToNewFrom2003Sub(ByRef clsDbOld As ClassHandleDatabase, ByRef clsDbNew As ClassHandleDatabase, _
                                    ByRef nOldId As Integer, ByRef nNewBig As Integer, ByRef nNewMdl As Integer, _
                                    ByRef nNewKind As Integer, ByRef sField As String)
        ' A failure in either statement is skipped and Err is cleared at the end, so one missing
        ' old value never stops the caller's sequence of calls.
        On Error Resume Next
        Dim vRet As String = clsDbOld.ExecuteScalarString("SELECT " & sField & " FROM ExpOption WHERE [ID]=" & nOldId)  'Result取得
        ' The value goes into the SQL unquoted, so only numeric text is written; an empty or
        ' non-numeric result leaves the new row unchanged.
        If IsNumeric(vRet) Then
            clsDbNew.Execute("UPDATE ExpOption SET Result=" & vRet & " WHERE [Big]=" & nNewBig.ToString & " And [Mdl]=" & nNewMdl.ToString & " And [Kind]=" & nNewKind.ToString)
        End If
        Err.Clear()
    End Sub

    '''=========================================================================
    '''<summary>
    '''  （経年対応プログラム version 201407 版より2002年版から2002年対応型へ移行）
    '''</summary>
    Private Sub OldToNewFrom2002(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, _
                                ByRef sSourcePath As String, ByRef sTargetPath As String, _
                                ByRef bNeedCompact As Boolean)
        ' Only the target is opened; MakeLinkTable receives the source file path instead of an
        ' open source connection.
        Dim clsDb As New ClassHandleDatabase
        Dim sSql As String
        Dim n, i As Integer
        '-------------------------------------------------------------------------------
        'Option, level => 変更なし
        '-------------------------------------------------------------------------------
        On Error GoTo Err_

        If Not File.Exists(sSourcePath) Then Exit Sub
        If Not File.Exists(sTargetPath) Then Exit Sub

        Call ShowPercent(20)
        clsDb.ConnectionPath = sTargetPath
        Call clsDb.ConnectionOpen()

        Call ShowPercent(30)
        '基本データ用リンク
        Call MakeLinkTable(sSourcePath, clsDb, "Expenses", "LinkHikitugi")
        Call ShowPercent(40)

        Call ShowPercent(50)
        sSql = ""
        sSql = sSql & "DELETE * "
        sSql = sSql & "FROM Expenses "
        sSql = sSql & "WHERE Big=11 AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Sml>0;"
        Call clsDb.Execute(sSql)

        Call ShowPercent(60)
        sSql = ""
        sSql = sSql & "INSERT INTO Expenses "
        sSql = sSql & "SELECT * "
        sSql = sSql & "FROM LinkHikitugi "
        sSql = sSql & "WHERE Big=11 AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Sml>0;"
        Call clsDb.Execute(sSql)

        Call ShowPercent(70)
        ' Same ID renumbering as in OldToNewFrom2003: ascending Sml from 111, matched per Mdl and
        ' Sml.
        n = 111
        '固定資産税
        Using dt As DataTable = clsDb.DataTable("SELECT * FROM Expenses WHERE Big=11 AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Sml>0 ORDER BY Sml;")
            For i = 0 To dt.Rows.Count - 1
                Call clsDb.Execute("UPDATE Expenses SET [ID]=" & n.ToString & ",Line=0,経費環境=True WHERE Big=11 AND Mdl=" & _
                                        ThatsNullNum(dt.Rows(i).Item("Mdl")).ToString & " AND Sml=" & _
                                        ThatsNullNum(dt.Rows(i).Item("Sml")).ToString)
                n = n + 1
            Next i
        End Using
        sSql = ""
        sSql = sSql & "UPDATE Expenses "
        sSql = sSql & "SET Line=0,経費環境=True "
        sSql = sSql & "WHERE Big=11 AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Sml>0;"
        Call clsDb.Execute(sSql)
        Call ShowPercent(80)

        If clsDb.IsExistTable("LinkHikitugi") Then
            Call clsDb.Execute("DROP Table LinkHikitugi;")
        End If
        If clsDb.GetLastErrNumber <> 0 Then Err.Raise(clsDb.GetLastErrNumber, , clsDb.GetLastErrDescription)

        Call ShowPercent(90)
        Call clsDb.ConnectionClose()
        Call clsDb.ConnectionDispose()

        Call ShowPercent(100)
        bNeedCompact = True
        Exit Sub

Err_:
        Dim exErr As Exception = Err.GetException()
        If clsDb IsNot Nothing Then
            Call clsDb.ConnectionClose()
            Call clsDb.ConnectionDispose()
        End If
        Call ShowPercent(100)
        Throw exErr
    End Sub

    '''=========================================================================
    '''<summary>
    '''  （経年対応プログラム version 2005 より2005年版から2005年対応型へ移行）
    '''</summary>
    Private Sub OldToNewFrom2005(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, _
                                ByRef sSourcePath As String, ByRef sTargetPath As String, _
                                ByRef bNeedCompact As Boolean)
        Dim clsDbSource, clsDbTarget As New ClassHandleDatabase
        Dim sSql As String

        On Error GoTo Err_

        If Not File.Exists(sSourcePath) Then Exit Sub
        If Not File.Exists(sTargetPath) Then Exit Sub

        Call ShowPercent(10)
        clsDbSource.ConnectionPath = sSourcePath
        Call clsDbSource.ConnectionOpen()

        clsDbTarget.ConnectionPath = sTargetPath
        Call clsDbTarget.ConnectionOpen()

        Call ShowPercent(20)
        '基本データ用リンク
        Call MakeLinkTable(clsDbSource, clsDbTarget, "Expenses", "LinkHikitugi")
        Call ShowPercent(30)

        Call ShowPercent(40)
        ' The replaced band widens to Big 11 to 15, still keeping the target's Mdl 99, 17 and 18
        ' and Sml 0 rows.
        sSql = ""
        sSql = sSql & "DELETE * "
        sSql = sSql & "FROM Expenses "
        sSql = sSql & "WHERE (Big>=11 AND Big<=15) AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Sml>0;"
        Call clsDbTarget.Execute(sSql)

        Call ShowPercent(50)
        sSql = ""
        sSql = sSql & "INSERT INTO Expenses "
        sSql = sSql & "SELECT * "
        sSql = sSql & "FROM LinkHikitugi "
        sSql = sSql & "WHERE (Big>=11 AND Big<=15) AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Sml>0;"
        Call clsDbTarget.Execute(sSql)

        Call ShowPercent(60)
        ' LinkHikitugi is linked again, now to the source's ExpOption, for the merge below.
        Call MakeLinkTable(clsDbSource, clsDbTarget, "ExpOption", "LinkHikitugi")
        Call ShowPercent(70)
        ' Rows matched on Big, Mdl and Kind take the source's Result and LclStr1. Target rows
        ' without a match, and Big 5 with Mdl 15 or 16, keep their own values.
        sSql = ""
        sSql = sSql & "UPDATE "
        sSql = sSql & "[ExpOption] INNER JOIN [LinkHikitugi] ON "
        sSql = sSql & "[ExpOption].[Big]=LinkHikitugi.[Big] AND [ExpOption].[Mdl]=LinkHikitugi.[Mdl] AND [ExpOption].[Kind]=[LinkHikitugi].[Kind] "
        sSql = sSql & "SET [ExpOption].[Result]=[LinkHikitugi].[Result], [ExpOption].[LclStr1]=[LinkHikitugi].[LclStr1] "
        sSql = sSql & "WHERE NOT([ExpOption].[Big]=5 AND ([ExpOption].[Mdl]=15 OR [ExpOption].[Mdl]=16))"
        Call clsDbTarget.Execute(sSql)
        Call ShowPercent(80)
        If clsDbTarget.IsExistTable("LinkHikitugi") Then
            Call clsDbTarget.Execute("DROP Table LinkHikitugi;")
        End If
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        Call ShowPercent(90)
        Call clsDbSource.ConnectionClose()
        Call clsDbSource.ConnectionDispose()

        Call clsDbTarget.ConnectionClose()
        Call clsDbTarget.ConnectionDispose()

        Call ShowPercent(100)
        bNeedCompact = True
        Exit Sub

Err_:
        Dim exErr As Exception = Err.GetException()
        If clsDbSource IsNot Nothing Then
            Call clsDbSource.ConnectionClose()
            Call clsDbSource.ConnectionDispose()
        End If
        If clsDbTarget IsNot Nothing Then
            Call clsDbTarget.ConnectionClose()
            Call clsDbTarget.ConnectionDispose()
        End If
        Call ShowPercent(100)
        Throw exErr
    End Sub


    '''=========================================================================
    '''<summary>
    '''  （経年対応プログラム version 2009 より2009年版から各対応型へ移行）
    '''</summary>
    'MinPriceテーブルは新頁を追加していないがサブルーチンでコピー
    Private Sub OldToNewFrom2009(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, _
                                ByRef sSourcePath As String, ByRef sTargetPath As String, _
                                ByRef bNeedCompact As Boolean)
        Dim clsDbSource, clsDbTarget As New ClassHandleDatabase
        Dim sSql As String

        On Error GoTo Err_

        If Not File.Exists(sSourcePath) Then Exit Sub
        If Not File.Exists(sTargetPath) Then Exit Sub

        Call ShowPercent(10)
        clsDbSource.ConnectionPath = sSourcePath
        Call clsDbSource.ConnectionOpen()

        clsDbTarget.ConnectionPath = sTargetPath
        Call clsDbTarget.ConnectionOpen()

        Call ShowPercent(20)
        'リンク
        Call MakeLinkTable(clsDbSource, clsDbTarget, "Expenses", "LinkHikitugi")
        Call ShowPercent(30)

        'フラグ付け替え分
        If nSourceYear > 2017 Then
            Dim n As Integer
            For i As Integer = 10 To 18
                ' Loop value 10 stands for Big 0, so the loop visits Big 0, 11, 12 and on up to
                ' 18.
                If i = 10 Then
                    n = 0
                Else
                    n = i
                End If
                Dim n1 As Integer = clsDbTarget.ExecuteScalarInteger("SELECT COUNT(Big) FROM Expenses WHERE Big=" & n.ToString & " AND Mdl=99")
                Dim n2 As Integer = clsDbTarget.ExecuteScalarInteger("SELECT COUNT(Big) FROM LinkHikitugi WHERE Big=" & n.ToString & " AND Mdl=99")
                sSql = "UPDATE "
                sSql = sSql & "Expenses INNER JOIN LinkHikitugi ON (Expenses.Big=LinkHikitugi.Big) AND (Expenses.Mdl=LinkHikitugi.Mdl) AND (Expenses.Field5=LinkHikitugi.Field5) "
                sSql = sSql & "SET Expenses.Field2=LinkHikitugi.Field2, Expenses.Field3=LinkHikitugi.Field3, Expenses.Field4=LinkHikitugi.Field4 "
                ' n1 counts the target's Mdl 99 rows for this Big and n2 the source's. Equal
                ' counts, say 4 and 4, also copy ID and sml; 4 against 5 copies only the three
                ' fields and keeps the target's IDs.
                If n1 = n2 Then
                    sSql = sSql & ",Expenses.[ID]=LinkHikitugi.[ID], Expenses.sml=LinkHikitugi.sml "
                End If
                sSql = sSql & "WHERE Expenses.Big=" & n.ToString & " AND Expenses.Mdl=99;"
                Call clsDbTarget.Execute(sSql)
            Next i
        End If

        Call ShowPercent(40)
        ' The replaced band is Big 11 to 18; rows with Mdl 99, 17, 18, 21, 26, 44 or 45, or with
        ' Sml 0, stay as the target had them.
        sSql = ""
        sSql = sSql & "DELETE * "
        sSql = sSql & "FROM Expenses "
        sSql = sSql & "WHERE (Big>=11 AND Big<=18) AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Mdl<>21 AND Mdl<>26 AND Mdl<>44 AND Mdl<>45 AND Sml>0;"
        Call clsDbTarget.Execute(sSql)

        Call ShowPercent(50)
        sSql = ""
        sSql = sSql & "INSERT INTO Expenses "
        sSql = sSql & "SELECT * "
        sSql = sSql & "FROM LinkHikitugi "
        sSql = sSql & "WHERE (Big>=11 AND Big<=18) AND Mdl<>99 AND Mdl<>17 AND Mdl<>18 AND Mdl<>21 AND Mdl<>26 AND Mdl<>44 AND Mdl<>45 AND Sml>0;"
        Call clsDbTarget.Execute(sSql)

        Call ShowPercent(55)
        ' The Expenses link is dropped so that the same name can be linked to ExpOption next.
        If clsDbTarget.IsExistTable("LinkHikitugi") Then
            Call clsDbTarget.Execute("DROP Table LinkHikitugi;")
        End If

        Call ShowPercent(60)
        Call MakeLinkTable(clsDbSource, clsDbTarget, "ExpOption", "LinkHikitugi")
        Call ShowPercent(70)
        ' Result and LclStr1 merge as in the 2005 routine, but Big 31 with Mdl 150 and up always
        ' keeps target values. A 2010 source also keeps Big 5 Mdl 15/16 and Big 6 Mdl 15, 16 and
        ' 201–203, a 2014 source keeps only the Big 6 set, and a 2018 source keeps neither.
        sSql = ""
        sSql = sSql & "UPDATE "
        sSql = sSql & "ExpOption INNER JOIN LinkHikitugi ON "
        sSql = sSql & "ExpOption.Big=LinkHikitugi.Big AND ExpOption.Mdl=LinkHikitugi.Mdl AND ExpOption.Kind=LinkHikitugi.Kind "
        sSql = sSql & "SET ExpOption.Result=LinkHikitugi.Result, ExpOption.LclStr1=LinkHikitugi.LclStr1 "
        sSql = sSql & "WHERE NOT(ExpOption.Big=31 AND ExpOption.Mdl>=150) "
        If nSourceYear < 2012 Then sSql = sSql & "AND NOT(ExpOption.Big=5 AND (ExpOption.Mdl=15 OR ExpOption.Mdl=16)) "
        If nSourceYear < 2017 Then sSql = sSql & "AND NOT(ExpOption.Big=6 AND (ExpOption.Mdl=15 OR ExpOption.Mdl=16 OR ExpOption.Mdl=201 OR ExpOption.Mdl=202 OR ExpOption.Mdl=203)) "
        Call clsDbTarget.Execute(sSql)
        Call ShowPercent(75)
        If clsDbTarget.IsExistTable("LinkHikitugi") Then
            Call clsDbTarget.Execute("DROP Table LinkHikitugi;")
        End If
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        Call ShowPercent(80)
        ' Same-year copies refill MinPrice from the source as a whole; across years,
        ' OldToNewFrom2009MinPrice also keeps groups that only the target has.
        If nSourceYear = nTargetYear Then
            Call clsDbTarget.Execute("DELETE FROM MinPrice")
            Call CopyTable(clsDbSource, clsDbTarget, "MinPrice", "", "")
            If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
        Else
            Call OldToNewFrom2009MinPrice(clsDbSource, clsDbTarget)
        End If

        Call ShowPercent(90)
        Call clsDbSource.ConnectionClose()
        Call clsDbSource.ConnectionDispose()

        Call clsDbTarget.ConnectionClose()
        Call clsDbTarget.ConnectionDispose()

        Call ShowPercent(100)
        bNeedCompact = True
        Exit Sub

Err_:
        Dim exErr As Exception = Err.GetException()
        If clsDbSource IsNot Nothing Then
            Call clsDbSource.ConnectionClose()
            Call clsDbSource.ConnectionDispose()
        End If
        If clsDbTarget IsNot Nothing Then
            Call clsDbTarget.ConnectionClose()
            Call clsDbTarget.ConnectionDispose()
        End If
        Call ShowPercent(100)
        Throw exErr
    End Sub

#Region "共通処理"

#Region "前年以前データ作成（year <= 2013）"
    ''' <summary>
    ''' （経年対応プログラム version 2009 版より 2003年版から 2003年対応型へ移行）
    ''' </summary>
    Private Sub OldToNewLastYear_2003To2003(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, _
                                ByRef sSourcePath As String, ByRef sTargetPath As String, _
                                ByRef bNeedCompact As Boolean)
        Dim clsDbSource, clsDbTarget As New ClassHandleDatabase
        Dim sSql As String

        On Error GoTo Err_

        ' Same backup-and-recopy steps as in OldToNewLastYearFrom2004, but here a failure in them
        ' goes to the Err_ handler below instead of reaching the caller.
        If File.Exists(sTargetPath) And Len(gsToday) > 0 Then
            DeleteFile(GetFilePath(sTargetPath), "LpExp" & gsToday & ".Old")
            Call File.Move(sTargetPath, GetFilePath(sTargetPath) & "LpExp" & gsToday & ".Old")
        End If

        If Not Directory.Exists(GetFilePath(sTargetPath)) Then
            Call Directory.CreateDirectory(GetFilePath(sTargetPath))
        End If

        If Not File.Exists(sTargetPath) Then
            Call File.Copy(msSourceCDPathLastYear, sTargetPath)
            Dim lAttributes As FileAttributes = File.GetAttributes(sTargetPath)
            lAttributes = lAttributes And (Not FileAttributes.ReadOnly)
            Call File.SetAttributes(sTargetPath, lAttributes)
            Call gclsHandleDao.ChangeMdb(sTargetPath)
        End If

        If Not File.Exists(sSourcePath) Then Exit Sub
        If Not File.Exists(sTargetPath) Then Exit Sub

        Call ShowPercent(10)
        clsDbSource.ConnectionPath = sSourcePath
        Call clsDbSource.ConnectionOpen()

        clsDbTarget.ConnectionPath = sTargetPath
        Call clsDbTarget.ConnectionOpen()

        Call ShowPercent(20)
        '基本データ用リンク
        Call MakeLinkTable(clsDbSource, clsDbTarget, "Expenses", "LinkHikitugi")

        Call ShowPercent(30)
        ' For every Big, the Mdl 99 rows take Field2 from the source row with the same Big, Mdl
        ' and Field5.
        sSql = "UPDATE "
        sSql = sSql & "Expenses INNER JOIN LinkHikitugi ON (Expenses.Big=LinkHikitugi.Big) AND (Expenses.Mdl=LinkHikitugi.Mdl) AND (Expenses.Field5=LinkHikitugi.Field5) "
        sSql = sSql & "SET Expenses.Field2=LinkHikitugi.Field2 "
        sSql = sSql & "WHERE Expenses.Mdl=99;"
        Call clsDbTarget.Execute(sSql)
        '---------------------------------------------------------
        Call ShowPercent(40)
        ' Replaces all Big=11 rows except Mdl 99 and Sml 0; unlike the other routines, Mdl 17 and
        ' 18 are replaced too.
        sSql = ""
        sSql = sSql & "DELETE * "
        sSql = sSql & "FROM Expenses "
        sSql = sSql & "WHERE Big=11 AND Mdl<>99 AND Sml>0;"
        Call clsDbTarget.Execute(sSql)

        Call ShowPercent(45)
        sSql = ""
        sSql = sSql & "INSERT INTO Expenses "
        sSql = sSql & "SELECT * "
        sSql = sSql & "FROM LinkHikitugi "
        sSql = sSql & "WHERE Big=11 AND Mdl<>99 AND Sml>0;"
        Call clsDbTarget.Execute(sSql)

        Call ShowPercent(50)
        If clsDbTarget.IsExistTable("LinkHikitugi") Then
            Call clsDbTarget.Execute("DROP Table LinkHikitugi;")
        End If

        Call ShowPercent(60)
        Call MakeLinkTable(clsDbSource, clsDbTarget, "ExpOption", "LinkHikitugi")

        Call ShowPercent(70)
        ' ExpOption rows are matched by ID alone and take Result, Contents and Comment from the
        ' source.
        sSql = ""
        sSql = sSql & "UPDATE "
        sSql = sSql & "ExpOption INNER JOIN LinkHikitugi ON ExpOption.[ID]=LinkHikitugi.[ID] "
        sSql = sSql & "SET ExpOption.Result=LinkHikitugi.Result, ExpOption.Contents=LinkHikitugi.Contents, ExpOption.Comment=LinkHikitugi.Comment "
        Call clsDbTarget.Execute(sSql)

        Call ShowPercent(80)
        If clsDbTarget.IsExistTable("LinkHikitugi") Then
            Call clsDbTarget.Execute("DROP Table LinkHikitugi;")
        End If

        Call ShowPercent(90)
        Call clsDbSource.ConnectionClose()
        Call clsDbSource.ConnectionDispose()

        Call clsDbTarget.ConnectionClose()
        Call clsDbTarget.ConnectionDispose()

        Call ShowPercent(100)
        bNeedCompact = True
        Exit Sub

Err_:
        ' Errors are swallowed: connections are closed, progress is set to 100 and Err is cleared.
        ' The only trace left for the caller is that bNeedCompact keeps its earlier value.
        If clsDbSource IsNot Nothing Then
            Call clsDbSource.ConnectionClose()
            Call clsDbSource.ConnectionDispose()
        End If
        If clsDbTarget IsNot Nothing Then
            Call clsDbTarget.ConnectionClose()
            Call clsDbTarget.ConnectionDispose()
        End If
        Call ShowPercent(100)
        Err.Clear()
    End Sub
#End Region

#Region "前年度・今年度共通処理"

    '''=========================================================================
    '''<summary>
    '''  （経年対応プログラム version 2009 版以降から最新への MinPrice テーブル）
    '''</summary>
    Private Sub OldToNewFrom2009MinPrice(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase)
        Dim dtMinPrice As DataTable
        Dim n, BigStart, SortOrder As Integer
        Dim sBigSS As String
        Dim sBig As String = ""

        On Error GoTo L2

        dtMinPrice = Nothing

        ' Target-only groups are looked for only when the class fields show the source year before
        ' the target year. These fields decide, not the years passed to OldToNewFrom2009, so on
        ' the last-year path mnTargetYear is compared rather than mnTargetYearLastYear.
        If mnSourceYear < mnTargetYear Then
            ' Lists the target's top-level groups (Mdl 0, Big 1 to 99) in SortOrder order; each
            ' Big with no row in the source's MinPrice is added to an OR list.
            sBigSS = "SELECT Big, NewItem FROM MinPrice "
            sBigSS = sBigSS & "GROUP BY Big, Mdl, NewItem, SortOrder "
            sBigSS = sBigSS & "HAVING Big>0 AND Big<100 AND Mdl=0 "
            sBigSS = sBigSS & "ORDER BY SortOrder;"
            Using dtBig As DataTable = clsDbTarget.DataTable(sBigSS)
                For n = 0 To dtBig.Rows.Count - 1
                    If clsDbSource.ExecuteScalarInteger("SELECT COUNT(Big) FROM MinPrice WHERE Big=" & ThatsNull(dtBig.Rows(n).Item("Big"))) = 0 Then
                        sBig = sBig & " OR Big= " & ThatsNull(dtBig.Rows(n).Item("Big"))
                    End If
                Next n

                If Len(sBig) > 0 Then
                    ' Mid$ from position 5 drops the leading " OR ": " OR Big= 3 OR Big= 7"
                    ' becomes " WHERE (Big= 3 OR Big= 7)".
                    sBig = " WHERE (" & Mid$(sBig, 5) & ")"
                End If
                dtBig.Dispose()
            End Using

            ' The target-only rows are read here, before the CopyTable call below rewrites
            ' MinPrice, so they can be added back afterwards.
            If Len(sBig) > 0 Then
                '旧ファイルのテーブルにない工種
                dtMinPrice = clsDbTarget.DataTable("SELECT * FROM MinPrice " & sBig)
            End If
        End If

        '今年度テーブルの初期化
        Call CopyTable(clsDbSource, clsDbTarget, "MinPrice", "", "")
        ' Errors recorded by the target wrapper during CopyTable are raised, so the L2 block drops
        ' the link and rethrows them.
        If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)

        If dtMinPrice Is Nothing = False Then
            ' New group numbers continue after the highest Big now in the table; a negative result
            ' is treated as 0, and the same holds for SortOrder.
            BigStart = clsDbTarget.ExecuteScalarInteger("SELECT MAX(Big) FROM MinPrice WHERE 1;")
            If BigStart < 0 Then BigStart = 0

            SortOrder = clsDbTarget.ExecuteScalarInteger("SELECT MAX(SortOrder) FROM MinPrice WHERE 1;")
            If SortOrder < 0 Then SortOrder = 0

            Call clsDbTarget.AddLoopBegin("MinPrice")
            ' The saved groups all have Big above 0, so the first saved row always starts a new
            ' group.
            Dim nBigBak As Integer = 0
            For m As Integer = 0 To dtMinPrice.Rows.Count - 1
                ' Each change of Big (column 0) among the saved rows takes the next BigStart and
                ' SortOrder. With highest Big 20, highest SortOrder 40 and saved rows of Big 3, 3
                ' and 7, the first two rows get SortOrder 41 and the third 42, and BigStart ends
                ' at 22.
                If ThatsNullNum(dtMinPrice.Rows(m).Item(0)) <> nBigBak Then
                    nBigBak = ThatsNullInt(dtMinPrice.Rows(m).Item(0))
                    BigStart = BigStart + 1
                    SortOrder = SortOrder + 1
                End If
                clsDbTarget.AddNew("MinPrice")
                ' Fields are copied by position i, so MinPrice's field order has to match the
                ' column order of the saved rows; NewItem is left out.
                Dim sFieldNames As String() = clsDbTarget.GetDbFieldNames("MinPrice")
                For i As Integer = 0 To sFieldNames.Length - 1
                    Select Case UCase(sFieldNames(i))
                        Case "NEWITEM"
                        ' SortOrder gets the new value only for rows whose columns 1 and 2 are
                        ' both 0; the group's other rows get no SortOrder here.
                        Case "SORTORDER"
                            '全工種追加テーブル以外
                            If ThatsNullNum(dtMinPrice.Rows(m).Item(1)) = 0 And _
                                ThatsNullNum(dtMinPrice.Rows(m).Item(2)) = 0 Then
                                Call clsDbTarget.AddData("SORTORDER", SortOrder)
                            End If
                        Case Else
                            Call clsDbTarget.AddData(sFieldNames(i), dtMinPrice.Rows(m).Item(i))
                    End Select
                Next i

                Call clsDbTarget.AddUpdate()
            Next m
            Call clsDbTarget.AddLoopEnd()
            ' Stores the last assigned group number as text in the Big=-1, Mdl 0, Sml 0 row, so
            ' the example above gives '22'. The saved rows keep their own Big values.
            Call clsDbTarget.Execute("UPDATE MinPrice SET Text1='" & BigStart.ToString & "' WHERE Big=-1 AND Mdl=0 AND Sml=0;")
            Call dtMinPrice.Dispose()
            If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
        End If

' Reached both by falling through and by an error; exErr is Nothing on success, so the link drop
' runs either way and only a real error is thrown.
L2:
        Dim exErr As Exception = Err.GetException()
        If clsDbTarget.IsExistTable("LinkHikitugi") Then
            Call clsDbTarget.Execute("DROP Table LinkHikitugi;")
        End If
        If exErr IsNot Nothing Then Throw exErr
    End Sub

#End Region

#End Region

#Region "2015年の変更に伴う対応方コード"

    '積算システムにおいて、2015年システムの項目名に合わせました。
    Private Sub ConvertTo2015()
        ' Every failing statement is skipped and Err is cleared at the end, so this method never
        ' throws and may leave its work half done.
        On Error Resume Next
        Dim clsDb As New ClassHandleDatabase

        '労働者名 2015年対応
        Dim sName(15) As String
        '労働者ＩＤ 2015年対応
        Dim nId(15) As Integer

        If Not File.Exists(msTargetPath) Then
            Exit Sub
        End If

        clsDb.ConnectionPath = msTargetPath
        Call clsDb.ConnectionOpen()

        'データがあるか？
        Dim bResult As Boolean = clsDb.ExecuteScalarInteger("SELECT COUNT([ID]) FROM Expenses WHERE Big=16 AND Mdl=3 AND (Sml>1 AND Sml<99)") > 0

        ' The worker rows are built only when Big 16 Mdl 3 has no rows with Sml 2 to 98, so once
        ' they are inserted a second call does nothing.
        If Not bResult Then
            ' Mdl 2 rows with Sml 1 to 16 fill slot Sml-1 with their name and with their ID plus
            ' 600: Sml 5 with ID 40 fills slot 4 with ID 640. Larger Sml values are ignored, and
            ' empty names become （未設定）.
            Using dt As DataTable = clsDb.DataTable("SELECT [ID],Sml,Name2 FROM Expenses WHERE Big=16 AND Mdl=2 AND (Sml>=1 AND Sml<99) ORDER BY Sml;")
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim nSml As Integer = ThatsNullInt(dt.Rows(i).Item("Sml"))
                    If nSml - 1 <= UBound(sName) Then
                        nId(nSml - 1) = ThatsNullInt(dt.Rows(i).Item("ID")) + 600
                        sName(nSml - 1) = ThatsNull(dt.Rows(i).Item("Name2"))
                        If Len(sName(nSml - 1)) = 0 Then
                            sName(nSml - 1) = "（未設定）"
                        End If
                    End If
                Next i
                dt.Dispose()
            End Using
            ' The existing Mdl 3 Sml 1 row takes slot 0's name and serves as the template for the
            ' rows inserted below.
            Call clsDb.Execute("UPDATE Expenses SET Name2='" & Replace(sName(0), "'", "''") & "',経費Name='" & Replace(sName(0), "'", "''") & "',Line=0 WHERE Big=16 AND Mdl=3 AND Sml=1;")

            Using dtLabor3 As DataTable = clsDb.DataTable("SELECT * FROM Expenses WHERE Big=16 AND Mdl=3 AND Sml=1;")
                If dtLabor3.Rows.Count > 0 Then
                    For i As Integer = 2 To 16
                        'データを転記
                        Dim sSql As String = "INSERT INTO Expenses ([ID],Big,Mdl,Sml,Field1,Field2,Field3,Field4,Field5,Field6,Field7,Name1,Name2,Name3,Name4,Line,経費Name,経費ToolTip,式Name,経費環境) VALUES ("
                        sSql = sSql & nId(i - 1).ToString & ","
                        sSql = sSql & ThatsNull(dtLabor3.Rows(0).Item("Big")) & ","
                        sSql = sSql & ThatsNull(dtLabor3.Rows(0).Item("Mdl")) & ","
                        sSql = sSql & i.ToString & ","
                        ' Text values double their single quotes to stay inside the SQL literals,
                        ' while Big, Mdl and 経費環境 go in unquoted, as read from the template.
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Field1")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Field2")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Field3")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Field4")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Field5")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Field6")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Field7")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Name1")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(sName(i - 1), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Name3")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("Name4")), "'", "''") & "',"
                        If i = 16 Then
                            '建設機械
                            sSql = sSql & "1,"
                        Else
                            sSql = sSql & "0,"
                        End If
                        sSql = sSql & "'" & Replace(sName(i - 1), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("経費ToolTip")), "'", "''") & "',"
                        sSql = sSql & "'" & Replace(ThatsNull(dtLabor3.Rows(0).Item("式Name")), "'", "''") & "',"
                        sSql = sSql & ThatsNull(dtLabor3.Rows(0).Item("経費環境")) & ")"
                        Call clsDb.Execute(sSql)
                    Next i
                End If
                dtLabor3.Dispose()
            End Using
        End If

        Call clsDb.ConnectionClose()
        Call clsDb.ConnectionDispose()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

#End Region

End Class
