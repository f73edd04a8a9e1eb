' Migrates tables and rows from a source database of an earlier year into a target database
' through ClassHandleDatabase connections, and reports progress to frmWait. The caller fills the
' properties first: paths, years, the three selection flags, the progress range, and the set and
' Cri file paths. It then calls OldToNew, which picks a routine by source year, or
' OldToNewLastYear, which copies a whole database into a freshly copied target. The 2000–2002 and
' 2003–2022 routines share helpers that add a 970 row to the index table, rebuild Val970_Ind, copy
' selected PlantTable rows, put 97000 in front of long codes, copy Val records recursively under
' new codes and rebuild Cri link data. The helpers swallow their own errors, while a failure in a
' top routine closes its connections and is rethrown. The counter mnVal970NewCode and the map
' mdicVal970NewCode are shared by OldToNewFrom2002_970 and OldToNewFrom2002_970Sub.
Imports System.IO

''' <summary>
''' The paths and years must be set before OldToNew or OldToNewLastYear is called, because those
''' dispatchers pass these fields straight on to the year routines. The code map below keeps its
''' entries for the life of the instance.
''' </summary>
Friend Class ClassVal

    ''' <summary>
    ''' Becomes True when OldToNewFrom2002_Cri finishes its link work without an error. Nothing in
    ''' the class sets it back to False, so it stays True for later runs on the same instance.
    ''' </summary>
    Private mbNeedCompactCri As Boolean

    ''' <summary>
    ''' Paths of the older and newer Cri databases. OldToNewFrom2002_Cri returns at once unless both
    ''' files exist, and it also opens the old one directly to look for Cri_PackageStand.
    ''' </summary>
    Private msOldLpCri As String
    Private msNewLpCri As String

    ''' <summary>
    ''' Read only by the 2000–2002 routine, as the source of its PlantTable rows. When the file is
    ''' absent, both the planting step and the soil step there are skipped.
    ''' </summary>
    Private msOldLpSet As String                    '旧ランドプランナーセットファイル名(最新)

    Private msSourcePath As String                  '移行元ファイルパス
    Private msTargetPathLastYear As String          '移行先ファイルパス(前年度)
    Private msTargetPath As String                  '移行先ファイルパス
    ''' <summary>
    ''' Copied as the blank starting database when the last-year target file does not exist yet.
    ''' </summary>
    Private msSourceCDPathLastYear As String        'CDファイルパス(前年度用)

    ''' <summary>
    ''' Chooses the branch in OldToNew and is appended to the 970 index text in
    ''' OldToNewFrom2002_ValInd. At 2002 or below it also turns on the Message and Zappi rewrites in
    ''' OldToNewFrom2002_970Sub.
    ''' </summary>
    Private mnSourceYear As Integer                 '移行元年度
    Private mnTargetYearLastYear As Integer         '移行先年度(前年度)
    Private mnTargetYear As Integer                 '移行先年度

    ''' <summary>
    ''' Each compact flag is written only through the ByRef parameter at the end of a successful
    ''' routine, and is never reset here.
    ''' </summary>
    Private mbNeedCompactLastYear As Boolean        '圧縮要否(前年度)
    Private mbNeedCompact As Boolean                '圧縮要否

    ''' <summary>
    ''' Progress bounds of the wait window. ShowPercent maps a step value from 0 to 100 onto the
    ''' range from mnPerArea1 to mnPerArea2.
    ''' </summary>
    Private mnPerArea1 As Integer
    Private mnPerArea2 As Integer

    ''' <summary>
    ''' Each flag gates one group of steps: user values (index rows, Val tables, Cri links,
    ''' SpeHistory), planting rows with Kind from 1100 to 1599, and rows whose Kind starts with 9.
    ''' </summary>
    Private mbHikitugiUserVal As Boolean            'ユーザーデータベース選択済み
    Private mbHikitugiSyokusai As Boolean           '植栽選択済み
    Private mbHikitugiKairyouzai As Boolean         '土・改良材 選択済み

    ''' <summary>
    ''' Counter behind new codes that start with 97009. OldToNewFrom2002_970 seeds it from the
    ''' largest Val970 code in the target, and OldToNewFrom2002_970Sub increments it before building
    ''' each new code.
    ''' </summary>
    Private mnVal970NewCode As Integer

    ''' <summary>
    ''' Compared with the second field of a soil header's Number text. A match means later rows
    ''' under that header get a mixture value.
    ''' </summary>
    Private Const mcsSyokusaiRitu = "混合割合"

    '2004年 移行時の書き換え追加コード処理
    Private mdicVal970NewCode As New Dictionary(Of String, String)

#Region "プロパティー関係"

    Friend Property IsHikitugiUserVal() As Boolean
        Get
            Return mbHikitugiUserVal
        End Get
        Set(ByVal value As Boolean)
            mbHikitugiUserVal = value
        End Set
    End Property
    Friend Property IsHikitugiSyokusai() As Boolean
        Get
            Return mbHikitugiSyokusai
        End Get
        Set(ByVal value As Boolean)
            mbHikitugiSyokusai = value
        End Set
    End Property
    Friend Property IsHikitugiKairyouzai() As Boolean
        Get
            Return mbHikitugiKairyouzai
        End Get
        Set(ByVal value As Boolean)
            mbHikitugiKairyouzai = value
        End Set
    End Property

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
    ''' Read-only here; only OldToNewFrom2002_Cri sets the underlying field.
    ''' </summary>
    Friend ReadOnly Property NeedCompactCri() As Boolean
        Get
            Return mbNeedCompactCri
        End Get
    End Property

    ''' <summary>
    ''' Write-only bounds used by ShowPercent. With both left at 0, every progress update shows 0.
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

    Friend Property OldLpSet() As String
        Get
            Return msOldLpSet
        End Get
        Set(ByVal Value As String)
            msOldLpSet = Value
        End Set
    End Property
    Friend Property OldLpCri() As String
        Get
            Return msOldLpCri
        End Get
        Set(ByVal Value As String)
            msOldLpCri = Value
        End Set
    End Property
    Friend Property NewLpCri() As String
        Get
            Return msNewLpCri
        End Get
        Set(ByVal Value As String)
            msNewLpCri = Value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Callers pass Int(...) results, which are Double. CInt rounds them to the nearest whole
    ''' number before the Integer overload scales the value.
    ''' </summary>
    Private Sub ShowPercent(nPercent As Double)
        ShowPercent(CInt(nPercent))
    End Sub

    Private Sub ShowPercent(nPercent As Integer)
        ' Scales the step into the window range and truncates with Int. With mnPerArea1=20,
        ' mnPerArea2=60 and a step of 33, the bar shows Int(40*33/100)+20 = 13+20 = 33.
        frmWait.SetPercent(CInt(Int((mnPerArea2 - mnPerArea1) * nPercent / 100) + mnPerArea1))
    End Sub

    ' SQL文字列リテラル用に単一引用符をエスケープする
    Private Function SqlText(ByVal sValue As String) As String
        ' Doubling each single quote keeps the text inside one SQL literal, so it's becomes it''s.
        ' Callers still add the surrounding quotes themselves.
        Return Replace(sValue, "'", "''")
    End Function

    ' 数値項目用：空の場合はNULLを返す
    Private Function SqlNumOrNull(ByVal vValue As Object) As String
        ' The value goes into the SQL without quotes, so a non-empty value must already be numeric
        ' text. An empty one becomes the keyword NULL, as in the LinkNewCriPS price columns.
        Dim sValue As String = ThatsNull(vValue)
        If sValue.Length = 0 Then Return "NULL"
        Return sValue
    End Function

    Friend Sub OldToNewLastYear()
        ' Runs only when mnSourceYear and mnTargetYear are both 2005 or later. The routine then
        ' works on the last-year target path and year and reports through mbNeedCompactLastYear;
        ' other years leave everything untouched.
        If mnSourceYear >= 2005 And mnTargetYear >= 2005 Then OldToNewLastYear_2003To2099(mnSourceYear, mnTargetYearLastYear, msSourcePath, msTargetPathLastYear, mbNeedCompactLastYear)
    End Sub

    Friend Sub OldToNew()
        ' Errors from any step are passed on to the caller. Each routine sets mbNeedCompact only at
        ' its end, so a failed step leaves it unchanged. Source years outside 2000 to 2023 do nothing.
        Select Case mnSourceYear
            ' Years 2000 to 2002 take the oldest path, whose planting and soil rows come from the
            ' set file in msOldLpSet rather than from the source.
            Case 2000 To 2002
                OldToNewFrom2002(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
            ' Years 2003 to 2022 read planting and soil rows straight from the source database.
            Case 2003 To 2022
                OldToNewFrom2003(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
            ' Select Case uses the first arm that matches, so this arm runs only when
            ' gnCurrentYear lies outside 2000 to 2022.
            Case gnCurrentYear
                OldToNewFromCurrent(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
        End Select

    End Sub

    ''' <summary>
    ''' Copies a whole source database into the last-year target. An existing target is renamed to a
    ''' dated .Old backup, and a fresh copy of the CD database takes its place. The Info2 and
    ''' InfoCri folders are then copied beside it, followed by every source table except two. Of the
    ''' ByRef parameters, only bNeedCompact is written back.
    ''' </summary>
    Private Sub OldToNewLastYear_2003To2099(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)

        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase
        Dim nCnt As Integer
        Dim vSource As String()
        Dim bKan As Boolean

        ' Any error from here on goes to the handler at the end, which closes both connections and
        ' rethrows.
        On Error GoTo L_ERR_OldToNewLastYear_2003To2099

        ShowPercent(0)

        ' A missing source is not an error: progress jumps to 100 and the compact flag is left as
        ' it was.
        If File.Exists(sSourcePath) = False Then
            ShowPercent(100)
            Exit Sub
        End If

        ShowPercent(3)

        ' The rename happens only when gsToday is non-empty. With an empty gsToday, an existing
        ' target stays in place, the copy below is skipped, and the tables are copied into the
        ' existing file.
        If File.Exists(sTargetPath) And Len(gsToday) > 0 Then
            'LpValを LpVal(Today).Old に移動する(既に同名ファイルがあれば削除)
            DeleteFile(GetFilePath(sTargetPath), "LpVal" & gsToday & ".Old")
            ' File.Move fails when the destination exists, which is why an earlier backup with the
            ' same name is deleted first. These concatenations rely on GetFilePath returning the
            ' folder with its trailing separator.
            File.Move(sTargetPath, GetFilePath(sTargetPath) & "LpVal" & gsToday & ".Old")
        End If
        ' Creating the folder first lets File.Copy succeed on a run where the target folder does
        ' not exist yet.
        If System.IO.Directory.Exists(GetFilePath(sTargetPath)) = False Then
            System.IO.Directory.CreateDirectory(GetFilePath(sTargetPath))
        End If
        If File.Exists(sTargetPath) = False Then
            ' A copied file keeps the attributes of its source, so the read-only flag is cleared
            ' before the new target is opened for writing.
            File.Copy(msSourceCDPathLastYear, sTargetPath)

            Dim att = File.GetAttributes(sTargetPath)
            att = att And Not FileAttributes.ReadOnly
            File.SetAttributes(sTargetPath, att)
            ' Called only on a freshly copied target, never on one that already existed.
            gclsHandleDao.ChangeMdb(sTargetPath)
        End If

        ShowPercent(5)

        ' Each folder is created before CopyFolder runs, so the copy always has a destination.
        If Not Directory.Exists(GetFilePath(sTargetPath) & "Info2\") Then
            Directory.CreateDirectory(GetFilePath(sTargetPath) & "Info2\")
        End If
        CopyFolder(GetFilePath(sSourcePath) & "Info2\", GetFilePath(sTargetPath) & "Info2\")

        ShowPercent(7)

        If Not Directory.Exists(GetFilePath(sTargetPath) & "InfoCri\") Then
            Directory.CreateDirectory(GetFilePath(sTargetPath) & "InfoCri\")
        End If
        CopyFolder(GetFilePath(sSourcePath) & "InfoCri\", GetFilePath(sTargetPath) & "InfoCri\")

        ShowPercent(10)

        ' Both connections stay open for the whole table loop. They are closed before the compact
        ' flag is set.
        clsDbSource.ConnectionPath = sSourcePath
        clsDbSource.ConnectionOpen()
        clsDbTarget.ConnectionPath = sTargetPath
        clsDbTarget.ConnectionOpen()

        ' The table list comes from the source, so a table present only in the target keeps its
        ' rows untouched.
        vSource = clsDbSource.GetDbTableNames
        For nCnt = 0 To vSource.Length - 1
            ' Progress runs from 20 to 80 across the tables. With 4 tables, the second one
            ' (nCnt=1) shows Int(2/4*60)+20 = 50.
            ShowPercent(Int((nCnt + 1) / vSource.Length * 60) + 20)
            ' Names are upper-cased so the matching ignores case.
            Select Case UCase(vSource(nCnt))
                ' These two tables are skipped, so the target keeps its own contents for them.
                Case "VAL_IND_TOP", "SPEDEV"            '移行しない
                Case "VERSION"                          'COMMENTは残したい
                    Dim sVersionComment As String
                    ' Only the Comment column is carried over, and only when the source has a
                    ' non-empty one. The UPDATE has no WHERE clause, so every Version row in the
                    ' target receives it.
                    sVersionComment = clsDbSource.ExecuteScalarString("SELECT Comment FROM Version;")
                    If sVersionComment.Length > 0 Then clsDbTarget.Execute("UPDATE Version SET Comment='" & SqlText(sVersionComment) & "';")
                Case Else
                    'そのまま移行（フィールド追加・取り除き・名称変更 対策をとる）
                    CopyTable(clsDbSource, clsDbTarget, vSource(nCnt), "", "")
                    ' The outcome of CopyTable is read from the target's last-error number, and a
                    ' non-zero value is re-raised so the handler closes the connections and
                    ' rethrows. The same check follows the other CopyTable and ExecuteSQL calls in
                    ' the year routines.
                    If clsDbTarget.GetLastErrNumber <> 0 Then Err.Raise(clsDbTarget.GetLastErrNumber, , clsDbTarget.GetLastErrDescription)
            End Select
        Next
        ' After the copy, a target Val_Ind with a Val_Index column gets 1 on the row with Code
        ' '860' and 0 on every row where Val_Index is null. Val_IndD below is treated the same
        ' way, and each table is checked on its own.
        bKan = clsDbTarget.IsExistDbField("Val_Ind", "Val_Index")
        If bKan = True Then
            clsDbTarget.Execute("UPDATE Val_Ind  SET Val_Index=1 WHERE Code='860';")
            clsDbTarget.Execute("UPDATE Val_Ind  SET Val_Index=0 WHERE ISNULL(Val_Index);")
        End If
        bKan = clsDbTarget.IsExistDbField("Val_IndD", "Val_Index")
        If bKan = True Then
            clsDbTarget.Execute("UPDATE Val_IndD SET Val_Index=1 WHERE Code='860';")
            clsDbTarget.Execute("UPDATE Val_IndD SET Val_Index=0 WHERE ISNULL(Val_Index);")
        End If


        ShowPercent(90)

        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()
        clsDbTarget.ConnectionClose()
        clsDbTarget.ConnectionDispose()

        ShowPercent(100)

        ' Set only after both connections closed without error. An early return or a failure
        ' leaves the caller's flag unchanged.
        bNeedCompact = True

        Exit Sub

L_ERR_OldToNewLastYear_2003To2099:
        ' The exception is captured first, so the original error is the one rethrown after the
        ' cleanup calls.
        Dim exErr As Exception = Err.GetException()

        If clsDbSource Is Nothing = False Then
            clsDbSource.ConnectionClose()
            clsDbSource.ConnectionDispose()
        End If
        If clsDbTarget Is Nothing = False Then
            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If

        ' Progress is forced to 100 even on failure, and the error is passed on to the caller.
        ShowPercent(100)

        Throw exErr

    End Sub

    ''' <summary>
    ''' Migrates a 2000–2002 source into an existing target step by step under the three selection
    ''' flags. Planting and soil rows are read from the msOldLpSet file instead of the source. A
    ''' third connection serves that file and LpEmptyFile.mdb, and the handler closes all three
    ''' before rethrowing.
    ''' </summary>
    Private Sub OldToNewFrom2002(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)

        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbDoboku As New ClassHandleDatabase
        Dim clsDbHikitugiSet As New ClassHandleDatabase

        On Error GoTo HIKITUGI_ERR

        ShowPercent(0)

        '必要ファイルのチェック
        If System.IO.File.Exists(sSourcePath) = False Or System.IO.File.Exists(sTargetPath) = False Then
            ' Unlike the last-year routine, nothing is created here: the source and the target
            ' must both already exist.
            ShowPercent(100)
            Exit Sub
        End If

        ShowPercent(2)

        clsDbSource.ConnectionPath = sSourcePath
        clsDbSource.ConnectionOpen()

        clsDbDoboku.ConnectionPath = sTargetPath
        clsDbDoboku.ConnectionOpen()

        ' The steps below run in this order: the 970 row of the index table, the Val970_Ind
        ' rebuild, planting rows, soil rows, Val records under new codes, and finally Cri links.
        ' The helpers swallow their own errors, so a failure inside one of them does not reach
        ' HIKITUGI_ERR.
        ShowPercent(4)

        ' その他の移行
        If mbHikitugiUserVal = True Then Call OldToNewFrom2002_ValInd(clsDbDoboku)

        ShowPercent(6)

        ' 9xx指数
        If mbHikitugiUserVal = True Then Call OldToNewFrom2002_970Ind(clsDbSource, clsDbDoboku)

        ShowPercent(7)

        ' 植栽の移行
        If mbHikitugiSyokusai = True Then
            ' 最新の植栽ファイルがあるかどうか
            If System.IO.File.Exists(msOldLpSet) Then
                ' Planting rows are copied from the set file, limited to Kinds from 1100 to 1599
                ' that appear in LinkHikitugi. The set connection is closed before the target is
                ' post-processed.
                clsDbHikitugiSet.ConnectionPath = msOldLpSet
                clsDbHikitugiSet.ConnectionOpen()
                CopyTable(clsDbHikitugiSet, clsDbDoboku, "PlantTable", "Kind IN (SELECT Kind FROM LinkHikitugi WHERE [Kind]>='1100' AND [Kind]<='1599')", "")
                If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                clsDbHikitugiSet.ConnectionClose()
                clsDbHikitugiSet.ConnectionDispose()

                ' HC is rounded to two places on the copied planting rows, so 1.234 becomes 1.23.
                ' OldToNewFrom2002_Syokusai then rewrites the long codes inside Code, matching
                ' rows on Kind, Col and this rounded HC.
                clsDbDoboku.Execute("UPDATE PlantTable SET HC=ROUND(HC,2) WHERE [Kind]>='1100' AND [Kind]<='1599';")

                '2004年 コード→JW
                OldToNewFrom2002_Syokusai(clsDbDoboku)
            End If
        End If

        ShowPercent(8)

        '土・改良材の移行
        '' 2019/09/25
        '' 土・改良材の移行の条件にmsOldLpSetが存在する
        If mbHikitugiKairyouzai = True Then
            ' The soil step needs the set file too. Without it, nothing below runs, including the
            ' code prefixing and the HC adjustment.
            If System.IO.File.Exists(msOldLpSet) Then
                Dim sSQL As String
                Dim bKan As Boolean
                ' The same connection object is pointed at the set file again after the planting
                ' step disposed it.
                clsDbHikitugiSet.ConnectionPath = msOldLpSet
                clsDbHikitugiSet.ConnectionOpen()
                ' Soil rows are those whose Kind starts with 9 and appears in LinkHikitugi.
                CopyTable(clsDbHikitugiSet, clsDbDoboku, "PlantTable", "Kind IN (SELECT Kind FROM LinkHikitugi WHERE LEFT(Kind,1)='9')", "")
                If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                clsDbDoboku.Execute("UPDATE PlantTable SET HC=ROUND(HC,2) WHERE LEFT(Kind,1)='9';")
                clsDbHikitugiSet.ConnectionClose()
                clsDbHikitugiSet.ConnectionDispose()

                '2004 JW客土・外土→7コード
                '2006土・改良土の除外処理 2009/03/17 を修正し2009/05/21
                sSQL = ""
                ' Puts 97000 in front of each soil-row Code of 18 or more characters that does not
                ' start with 970 or 160. An 18-character code becomes 23 characters long. Because
                ' a prefixed code starts with 970, it is never prefixed twice.
                sSQL = sSQL & "UPDATE PlantTable "
                sSQL = sSQL & "SET Code='97000'&[Code] "
                sSQL = sSQL & "WHERE LEFT([Kind],1)='9' AND "
                sSQL = sSQL & "      LEN([Code])>=18 AND LEFT([Code],3)<>'970' AND LEFT([Code],3)<>'160';"
                clsDbDoboku.Execute(sSQL)

                ''2002で作成されているアーマーロックの土民材を本来の値DB比に合わせる。NO.1063
                'Armor Lockは0.4% 0.1%の2段階の指定があり0.4%
                '0.4%指定で0.1%が指定できなかった問題に対応 2018/05/23
                Dim nRow As Integer
                '指定の土民値を変更しないで使う
                Using DataTableKairyouzai As DataTable = clsDbDoboku.DataTable("SELECT Kind,Col,HC FROM PlantTable WHERE LEFT(Kind,1)='9' ORDER BY Kind,Col,HC;")

                    ' Walks the soil rows in Kind, Col, HC order. When a row has HC 0.04 and the
                    ' next row's HC is not 0.1, that next row's HC becomes 0.1. Rows 0.04, 0.06
                    ' end as 0.04, 0.1, while 0.04, 0.1 stay as they are. The next row is taken by
                    ' position, and a 0.04 on the last row changes nothing.
                    For nRow = 0 To DataTableKairyouzai.Rows.Count - 1
                        If CDec(ThatsNullNum(DataTableKairyouzai.Rows(nRow).Item("HC"))) = 0.04 Then
                            '次の行がある場合　また、HC=0.1 0.4の下にHC=0.1がある場合はスキップ
                            If (nRow + 1 <= DataTableKairyouzai.Rows.Count - 1) AndAlso CDec(ThatsNullNum(DataTableKairyouzai.Rows(nRow + 1).Item("HC"))) <> 0.1 Then
                                ' The UPDATE matches on Kind, Col and the old HC read from the
                                ' snapshot, so every row sharing those three values changes
                                ' together.
                                clsDbDoboku.Execute("UPDATE PlantTable SET HC=0.1 WHERE Kind='" & SqlText(ThatsNull(DataTableKairyouzai.Rows(nRow + 1).Item("Kind"))) & "' AND Col=" & ThatsNull(DataTableKairyouzai.Rows(nRow + 1).Item("Col")) & " AND HC=" & ThatsNull(DataTableKairyouzai.Rows(nRow + 1).Item("HC")) & ";")
                            End If
                        End If
                    Next
                End Using

                '機能UP
                Select Case nSourceYear
                    ' Only a 2000 source gets the extra soil conversion. It runs only when
                    ' LpEmptyFile.mdb beside the source is missing or has no Cover table.
                    Case 2000
                        bKan = False
                        If System.IO.File.Exists(GetFilePath(sSourcePath) & "LpEmptyFile.mdb") = True Then
                            clsDbHikitugiSet.ConnectionPath = GetFilePath(sSourcePath) & "LpEmptyFile.mdb"
                            clsDbHikitugiSet.ConnectionOpen()
                            bKan = clsDbHikitugiSet.IsExistTable("Cover")
                            clsDbHikitugiSet.ConnectionClose()
                            clsDbHikitugiSet.ConnectionDispose()
                        End If
                        If bKan = False Then OldToNewFrom2002_Kairyouzai(clsDbDoboku)
                End Select


            End If
        End If
        ' その他の移行
        If mbHikitugiUserVal = True Then Call OldToNewFrom2002_970(clsDbSource, clsDbDoboku)

        '7コードの規制用コードの移行
        If mbHikitugiUserVal = True Then Call OldToNewFrom2002_Cri(clsDbDoboku, nSourceYear, nTargetYear)

        ShowPercent(95)

        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()
        clsDbDoboku.ConnectionClose()
        clsDbDoboku.ConnectionDispose()

        ShowPercent(100)

        ' Reached only when every step finished without an error reaching the handler.
        bNeedCompact = True

        Exit Sub

HIKITUGI_ERR:
        Dim exErr As Exception = Err.GetException()

        If clsDbSource Is Nothing = False Then
            clsDbSource.ConnectionClose()
            clsDbSource.ConnectionDispose()
        End If
        If clsDbDoboku Is Nothing = False Then
            clsDbDoboku.ConnectionClose()
            clsDbDoboku.ConnectionDispose()
        End If
        If clsDbHikitugiSet Is Nothing = False Then
            clsDbHikitugiSet.ConnectionClose()
            clsDbHikitugiSet.ConnectionDispose()
        End If

        ShowPercent(100)

        Throw exErr

    End Sub

    ''' <summary>
    ''' Migrates a 2003–2022 source into an existing target with the same steps and order as the
    ''' 2000–2002 routine, with these differences. Planting and soil rows come from the source
    ''' itself, and the 0.04 HC adjustment and the 2000-only conversion are absent. SpeHistory is
    ''' copied at the end.
    ''' </summary>
    Private Sub OldToNewFrom2003(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)

        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbDoboku As New ClassHandleDatabase

        On Error GoTo HIKITUGI_ERR

        ShowPercent(0)

        '必要ファイルのチェック
        If System.IO.File.Exists(sSourcePath) = False Or System.IO.File.Exists(sTargetPath) = False Then
            ShowPercent(100)
            Exit Sub
        End If

        ShowPercent(2)

        clsDbSource.ConnectionPath = sSourcePath
        clsDbSource.ConnectionOpen()

        clsDbDoboku.ConnectionPath = sTargetPath
        clsDbDoboku.ConnectionOpen()

        ' As in the older routine, the 970 row and the Val970_Ind rebuild come first when user
        ' values are selected.
        ShowPercent(4)

        ' その他の移行
        If mbHikitugiUserVal = True Then Call OldToNewFrom2002_ValInd(clsDbDoboku)
        ShowPercent(6)

        ' 9xx指数
        If mbHikitugiUserVal = True Then Call OldToNewFrom2002_970Ind(clsDbSource, clsDbDoboku)

        ShowPercent(7)

        ' 植栽の移行
        If mbHikitugiSyokusai = True Then
            '2019/09/17 LpSpecialHistoryのパス参照を外す
            CopyTable(clsDbSource, clsDbDoboku, "PlantTable", "Kind IN (SELECT Kind FROM LinkHikitugi WHERE [Kind]>='1100' AND [Kind]<='1599')", "")
            ' The planting rows come from the source. HC is rounded before
            ' OldToNewFrom2002_Syokusai runs, because that method matches rows by exact HC.
            If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)

            clsDbDoboku.Execute("UPDATE PlantTable SET HC=ROUND(HC,2) WHERE [Kind]>='1100' AND [Kind]<='1599';")

            '2004年 コード→JW
            OldToNewFrom2002_Syokusai(clsDbDoboku)
        End If

        ShowPercent(8)

        ' 土・改良材の移行
        ' Lp2003は注意
        If mbHikitugiKairyouzai = True Then
            ' Soil rows are copied from the source, rounded, and then prefixed exactly as in the
            ' 2000–2002 routine.
            Dim sSQL As String

            ' '2017 LpSpecialHistoryのパス参照を外す
            CopyTable(clsDbSource, clsDbDoboku, "PlantTable", "Kind IN (SELECT Kind FROM LinkHikitugi WHERE LEFT(Kind,1)='9')", "")
            If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
            clsDbDoboku.Execute("UPDATE PlantTable SET HC=ROUND(HC,2) WHERE LEFT(Kind,1)='9';")

            '2004年 JW客土→7コード
            '2006土・改良土の除外処理
            sSQL = ""
            sSQL = sSQL & "UPDATE PlantTable "
            sSQL = sSQL & "SET Code='97000'&[Code] "
            sSQL = sSQL & "WHERE LEFT([Kind],1)='9' AND LEN([Code])>=18 AND LEFT([Code],3)<>'970' AND LEFT([Code],3)<>'160';"
            clsDbDoboku.Execute(sSQL)
        End If

        ' その他の移行
        If mbHikitugiUserVal = True Then Call OldToNewFrom2002_970(clsDbSource, clsDbDoboku)

        '7コードの規制用コードの移行
        If mbHikitugiUserVal = True Then Call OldToNewFrom2002_Cri(clsDbDoboku, nSourceYear, nTargetYear)

        ' Val records and Cri links are already migrated at this point. SpeHistory follows, again
        ' only for user values, and its rows are rewritten with the 97000 prefix.
        ShowPercent(90)

        '2003専用機能[特別仕様比較表]の追従
        If mbHikitugiUserVal = True Then OldToNewFrom2003_SpeHistory(clsDbSource, clsDbDoboku)

        ShowPercent(95)

        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()
        clsDbDoboku.ConnectionClose()
        clsDbDoboku.ConnectionDispose()

        ' The flag is set after the connections close and before the last progress update. A
        ' failure leaves it unchanged.
        bNeedCompact = True

        ShowPercent(100)

        Exit Sub

HIKITUGI_ERR:
        Dim exErr As Exception = Err.GetException()

        If clsDbSource Is Nothing = False Then
            clsDbSource.ConnectionClose()
            clsDbSource.ConnectionDispose()
        End If
        If clsDbDoboku Is Nothing = False Then
            clsDbDoboku.ConnectionClose()
            clsDbDoboku.ConnectionDispose()
        End If

        ShowPercent(100)

        Throw exErr

    End Sub

    ''' <summary>
    ''' Migrates from a source of the current year by walking the source's table list. For each
    ''' table name, the user-value, planting and soil groups each decide on their own what to do,
    ''' and a name that matches no case is skipped.
    ''' </summary>
    Private Sub OldToNewFromCurrent(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)

        ' Holds up to three statements that are passed together to ExecuteSQL for one table.
        Dim sSQL(0 To 2) As String

        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbDoboku As New ClassHandleDatabase

        Dim vSource As String()
        Dim nCnt As Integer

        On Error GoTo HIKITUGI_ERR

        ShowPercent(0)

        '必要ファイルのチェック
        If System.IO.File.Exists(sSourcePath) = False Or System.IO.File.Exists(sTargetPath) = False Then
            ShowPercent(100)
            Exit Sub
        End If

        ShowPercent(10)

        clsDbSource.ConnectionPath = sSourcePath
        clsDbSource.ConnectionOpen()

        clsDbDoboku.ConnectionPath = sTargetPath
        clsDbDoboku.ConnectionOpen()

        vSource = clsDbSource.GetDbTableNames
        For nCnt = 0 To vSource.Length - 1
            ' Progress runs from 20 to 80 over the tables, as in the last-year copy.
            ShowPercent(Int((nCnt + 1) / vSource.Length * 60) + 20)
            If mbHikitugiUserVal = True Then
                Select Case UCase(vSource(nCnt))
                    ' Both table names call the same method, which picks its table from geAppType.
                    ' If the source has both, the second call finds the 970 row already in the
                    ' target and inserts nothing.
                    Case "VAL_IND", "VAL_INDD"
                        OldToNewFromCurrent_ValInd(clsDbSource, clsDbDoboku)
                    ' These tables are copied whole, with Code given as the last CopyTable
                    ' argument.
                    Case "AUTOSAVE", "VAL160", "VAL950", "VAL960", "VAL970"
                        CopyTable(clsDbSource, clsDbDoboku, vSource(nCnt), "", "Code")
                        If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                        ' 2010以降、データベース連携　2012.5.15
                    Case "AUTOSAVES", "VAL160S", "VAL950S", "VAL960S", "VAL970S"
                        ' The S tables are copied only for rows whose ValCode appears in
                        ' LinkHikitugi.
                        CopyTable(clsDbSource, clsDbDoboku, vSource(nCnt), "ValCode IN (SELECT ValCode FROM LinkHikitugi)", "")
                        If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                    ' The _IND tables are copied whole, with ID given as the last argument.
                    Case "VAL160_IND", "VAL950_IND", "VAL960_IND", "VAL970_IND"
                        CopyTable(clsDbSource, clsDbDoboku, vSource(nCnt), "", "ID")
                        If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                    ' PlantTable is handled further down under the planting and soil flags, and
                    ' Val_IndExplain is skipped. SpeHistory is copied for Codes present in
                    ' LinkHikitugi.
                    Case "PLANTTABLE"
                    Case "VAL_INDEXPLAIN"
                    Case "SPEHISTORY"

                        CopyTable(clsDbSource, clsDbDoboku, vSource(nCnt), "Code IN (SELECT Code FROM LinkHikitugi)", "")
                        If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                    Case Else
                        ' Any other name of the form VAL plus three digits, such as VAL123, gets
                        ' three steps. First, prices, user code and JPer are taken from
                        ' LinkHikitugi by Code. Next, Search1 and Search2 are taken only where
                        ' LinkHikitugi has a MakeDay. Last, rows whose Code has 18 or more
                        ' characters are copied. VAL160, VAL950, VAL960 and VAL970 never reach
                        ' here, because their own case comes first.
                        If UCase(vSource(nCnt)) Like "VAL###" Then
                            sSQL(0) = "UPDATE " & vSource(nCnt) & " INNER JOIN LinkHikitugi "
                            sSQL(0) = sSQL(0) & "ON (" & vSource(nCnt) & ".Code=LinkHikitugi.Code) "
                            sSQL(0) = sSQL(0) & "SET " & vSource(nCnt) & ".ValPrice1=LinkHikitugi.ValPrice1," & vSource(nCnt) & ".ValPrice2=LinkHikitugi.ValPrice2," & vSource(nCnt) & ".UserCode=LinkHikitugi.UserCode," & vSource(nCnt) & ".JPer=LinkHikitugi.JPer;"
                            ' ExecuteSQL receives both connections, the table name and the
                            ' statements. Its outcome is checked through the target's last-error
                            ' number, as with CopyTable.
                            ExecuteSQL(clsDbSource, clsDbDoboku, vSource(nCnt), New String() {sSQL(0)})
                            If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                            sSQL(0) = "UPDATE " & vSource(nCnt) & " INNER JOIN LinkHikitugi "
                            sSQL(0) = sSQL(0) & "ON (" & vSource(nCnt) & ".Code=LinkHikitugi.Code) "
                            sSQL(0) = sSQL(0) & "SET " & vSource(nCnt) & ".Search1=LinkHikitugi.Search1," & vSource(nCnt) & ".Search2=LinkHikitugi.Search2 "
                            sSQL(0) = sSQL(0) & "WHERE NOT ISNULL(LinkHikitugi.MakeDay) AND LinkHikitugi.MakeDay<>'';"
                            ExecuteSQL(clsDbSource, clsDbDoboku, vSource(nCnt), New String() {sSQL(0)})
                            If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)

                            CopyTable(clsDbSource, clsDbDoboku, vSource(nCnt), "LEN(Code)>=18", "Code")
                            If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                        End If

                        ' Names of the form VAL plus three digits and S, such as VAL123S, get a
                        ' fixed sequence. Quantity2 is updated where Code and ValCode both match.
                        ' Then rows whose ValCode appears in LinkHikitugi with 18 or more
                        ' characters are deleted, and those same LinkHikitugi rows are inserted. A
                        ' name cannot match both patterns, because the lengths differ by one.
                        If UCase(vSource(nCnt)) Like "VAL###S" Then
                            sSQL(0) = "UPDATE " & vSource(nCnt) & " INNER JOIN LinkHikitugi "
                            Rem 2020年版において Kind,ValCode も比較するよう修正
                            sSQL(0) = sSQL(0) & "ON (" & vSource(nCnt) & ".Code=LinkHikitugi.Code) AND (" & vSource(nCnt) & ".ValCode=LinkHikitugi.ValCode) "
                            sSQL(0) = sSQL(0) & "SET " & vSource(nCnt) & ".Quantity2=LinkHikitugi.Quantity2;"

                            ''2020年版では Code,ValCodeで比較するよう修正
                            ''業者さんの入力ミスのデータがあることを踏まえてもこのやり方でよいとする 'NO2181 'NO2182

                            '代価構成で下代価に土民材を登録していて上書き移行
                            sSQL(1) = "DELETE * "
                            sSQL(1) = sSQL(1) & "FROM " & vSource(nCnt) & " "
                            sSQL(1) = sSQL(1) & "WHERE ValCode IN (SELECT ValCode FROM LinkHikitugi WHERE LEN(ValCode)>=18);"

                            'ﾊｽﾜ代価対応。移行対象はValCodeだけでよい。
                            sSQL(2) = "INSERT INTO " & vSource(nCnt) & " "
                            sSQL(2) = sSQL(2) & "SELECT * "
                            sSQL(2) = sSQL(2) & "FROM LinkHikitugi "
                            sSQL(2) = sSQL(2) & "WHERE LEN(ValCode)>=18;"


                            ' The statements run in array order, so the Quantity2 update comes
                            ' before the delete, and the delete before the insert. Without the
                            ' delete, the insert would add a second copy of rows already present.
                            ExecuteSQL(clsDbSource, clsDbDoboku, vSource(nCnt), New String() {sSQL(0), sSQL(1), sSQL(2)})
                            If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                        End If
                End Select
            End If
            '移行種別により、移行しないテーブルを設定する
            '植栽を移行するかどうか
            If mbHikitugiSyokusai = True Then
                ' Copies planting rows with Kind 1100 to 1599 listed in LinkHikitugi. When soil is
                ' also selected, PlantTable is copied a second time for Kinds starting with 9.
                Select Case UCase(vSource(nCnt))
                    Case "PLANTTABLE"
                        CopyTable(clsDbSource, clsDbDoboku, "PlantTable", "Kind IN (SELECT Kind FROM LinkHikitugi WHERE Kind>='1100' AND Kind<='1599')", "")
                        If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                End Select
            End If
            If mbHikitugiKairyouzai = True Then
                Select Case UCase(vSource(nCnt))
                    Case "PLANTTABLE"
                        CopyTable(clsDbSource, clsDbDoboku, "PlantTable", "Kind IN (SELECT Kind FROM LinkHikitugi WHERE LEFT(Kind,1)='9')", "")
                        If clsDbDoboku.GetLastErrNumber <> 0 Then Err.Raise(clsDbDoboku.GetLastErrNumber, , clsDbDoboku.GetLastErrDescription)
                End Select
            End If
        Next

        ShowPercent(90)

        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()
        clsDbDoboku.ConnectionClose()
        clsDbDoboku.ConnectionDispose()

        ShowPercent(100)

        ' Set only after the whole table loop and the cleanup succeeded.
        bNeedCompact = True

        Exit Sub

HIKITUGI_ERR:
        Dim exErr As Exception = Err.GetException()

        If clsDbSource Is Nothing = False Then
            clsDbSource.ConnectionClose()
            clsDbSource.ConnectionDispose()
        End If
        If clsDbDoboku Is Nothing = False Then
            clsDbDoboku.ConnectionClose()
            clsDbDoboku.ConnectionDispose()
        End If

        ShowPercent(100)

        Throw exErr

    End Sub

    'Val_Indは随時増えるため Val_Indを直接参照
    Private Sub OldToNewFromCurrent_ValInd(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase)

        ' Adds the source's 970 row to the target's index table (Val_IndD or Val_Ind, chosen by
        ' geAppType) when the target lacks one, copying the source's Index text. Errors are
        ' cleared at the end, so the caller carries on without it.
        Dim nTargetTableMaxNo As Integer
        Dim bExistValIND970 As Boolean = False
        Dim bFromValIND970 As Boolean
        Dim sValIND As String = ""
        Dim sValIND970 As String = ""

        On Error GoTo L_ERR_OldToNewFromCurrent_ValInd

        ' Only these two app types choose a table name.
        Select Case geAppType
            Case genmAppType.appDoboku
                sValIND = "Val_IndD"
            Case genmAppType.appZouen
                sValIND = "Val_Ind"
        End Select

        '移行元代価指数テーブル抽出
        Using datTable970Ind = clsDbSource.DataTable("SELECT [ID],[Index] FROM " & sValIND & " WHERE Code='970';")

            ' Only the first 970 row of the source counts, and its ID must be above 0.
            If datTable970Ind.Rows.Count > 0 Then
                If CDec(ThatsNullNum(datTable970Ind.Rows(0).Item("id"))) > 0 Then
                    '970が存在すればレコードあり
                    bExistValIND970 = True
                    sValIND970 = ThatsNull(datTable970Ind.Rows(0).Item("Index"))
                End If
            End If
            datTable970Ind.Dispose()
        End Using

        ' Without a 970 row in the source there is nothing to add.
        If bExistValIND970 = False Then Exit Sub

        '移行先代価指数テーブル抽出
        bFromValIND970 = clsDbTarget.ExecuteScalarInteger("SELECT [ID] FROM " & sValIND & " WHERE Code='970';") <> 0

        ' A non-zero ID from the target means a 970 row already exists. Only when it does not is
        ' the maximum ID fetched.
        If bFromValIND970 = False Then
            nTargetTableMaxNo = clsDbTarget.ExecuteScalarInteger("SELECT MAX([ID]) AS MAXID FROM " & sValIND)
        End If

        ' The new row gets ID = max + 1, so a target whose largest ID is 12 gets 13, with both
        ' flags TRUE and Val_Index 0. When the maximum comes back as 0, no row is added.
        If bFromValIND970 = False And bExistValIND970 = True And nTargetTableMaxNo > 0 Then
            Dim sUpdate As String = ""
            sUpdate = sUpdate & "INSERT INTO " & sValIND & " "
            sUpdate = sUpdate & "([ID],Code,Val_Index,[Index],IndexFlg,ViewFlg) "
            sUpdate = sUpdate & "VALUES "
            sUpdate = sUpdate & "(" & nTargetTableMaxNo + 1 & ",'970',0,'" & SqlText(sValIND970) & "',TRUE,TRUE);"
            clsDbTarget.Execute(sUpdate)
        End If

        Exit Sub
L_ERR_OldToNewFromCurrent_ValInd:
        ' Clearing the error ends the method quietly, and the calling routine does not see the
        ' failure.
        Err.Clear()

    End Sub

    ' Val_Ind(代価指数)の移行
    ' ２００３年に適応
    ' 注） 引数のクラスは開いていること
    Private Sub OldToNewFrom2002_ValInd(ByRef clsDbTarget As ClassHandleDatabase)

        ' Makes sure the target's index table (Val_IndD or Val_Ind, chosen by geAppType) has a 970
        ' row. Its Index text is a fixed prefix for the app type followed by the source year, so a
        ' 2002 source gives the prefix followed by 2002. An existing 970 row is updated in place;
        ' otherwise one is inserted.
        Dim nTargetTableMaxNo As Integer
        Dim sSQL As String
        Dim nMatchValue As Integer
        Dim sValIND970 As String = ""
        Dim sTempTableName As String = ""

        On Error GoTo L_ERR_OldToNewFrom2002_ValInd

        Select Case geAppType
            Case genmAppType.appDoboku
                sTempTableName = "Val_IndD"
                sValIND970 = "ﾗﾝﾄﾞ" & mnSourceYear
            Case genmAppType.appZouen
                sTempTableName = "Val_Ind"
                sValIND970 = "見積ﾗﾝﾄﾞ" & mnSourceYear
        End Select

        '―――― Val_IndD or Val_Indテーブル更新 ――――
        nMatchValue = clsDbTarget.ExecuteScalarInteger("SELECT [ID] FROM " & sTempTableName & " WHERE Code='970';")
        ' With no 970 row yet, the maximum ID is fetched so the new row takes the next one. If
        ' that maximum comes back as 0, the new row gets ID 1.
        If nMatchValue = 0 Then
            nTargetTableMaxNo = clsDbTarget.ExecuteScalarInteger("SELECT MAX([ID]) AS MAXID FROM " & sTempTableName)
        End If

        If nMatchValue = 0 Then
            sSQL = "INSERT INTO " & sTempTableName & " "
            sSQL = sSQL & "([ID],Code,Val_Index,[Index],IndexFlg,ViewFlg) "
            sSQL = sSQL & "VALUES "
            ' Here the flags are written as -1, the numeric form of True in this SQL, while the
            ' UPDATE branch uses TRUE.
            sSQL = sSQL & "(" & nTargetTableMaxNo + 1 & ",'970',0,'" & sValIND970 & "',-1,-1);"
        Else
            sSQL = "UPDATE " & sTempTableName & " "
            sSQL = sSQL & "SET [Index]='" & sValIND970 & "',[IndexFlg]=TRUE,[ViewFlg]=TRUE "
            sSQL = sSQL & "WHERE [ID]=" & nMatchValue.ToString
        End If

        clsDbTarget.Execute(sSQL)

        Exit Sub

L_ERR_OldToNewFrom2002_ValInd:

        ' Errors are cleared, so the migration routine moves on to its next step.
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Rebuilds Val970_Ind in the target from the source's index tables. The source's Val_IndD or
    ''' Val_Ind lists codes in ID order. For each code other than 970 and 160, its
    ''' Val&lt;code&gt;_Ind rows are renumbered into one ID sequence and written with 97000-prefixed
    ''' codes; 160 is copied as Val160_Ind instead. Under On Error Resume Next, a failing statement
    ''' is skipped and the rest continues.
    ''' </summary>
    Private Sub OldToNewFrom2002_970Ind(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase)

        Dim nID As Integer
        Dim sValIND970 As String
        Dim sValIND As String = ""
        Dim nValIND970Ran As Integer

        Dim sSQL As String

        On Error Resume Next

        Select Case geAppType
            Case genmAppType.appDoboku
                sValIND = "Val_IndD"
            Case genmAppType.appZouen
                sValIND = "Val_Ind"
        End Select

        ' All existing rows are removed first, so the table holds only what this run writes.
        clsDbTarget.Execute("DELETE * FROM Val970_Ind;")

        Using datTable970Ind = clsDbSource.DataTable("SELECT [Code],[Index] FROM " & sValIND & " ORDER BY [ID];")

            ' nID is the last ID written and starts at -1. Int rounds toward negative infinity, so
            ' the first row with id 1 gets Int(-1/10000)*10000+10001 = -10000+10001 = 1.
            nID = -1
            For nValIND970Ran = 0 To datTable970Ind.Rows.Count - 1

                ' The list entry's Index text is used as BigIndex on the row that opens each 10000
                ' block.
                sValIND970 = ThatsNull(datTable970Ind.Rows(nValIND970Ran).Item("Index"))

                ' The Code is compared as a number, so the texts 970 and 160 select the special
                ' cases.
                Select Case ThatsNullNum(datTable970Ind.Rows(nValIND970Ran).Item("Code"))
                    Case 970
                        Continue For
                    Case 160
                        ' Val160_Ind is copied as a whole, with StrtCode as the last argument.
                        ' Under Resume Next, a failure there simply moves on to the next list
                        ' entry.
                        Call CopyTable(clsDbSource, clsDbTarget, "Val160_Ind", "", "StrtCode")

                    Case Else
                        ' The table name is built from the Code text, so Code 950 reads
                        ' Val950_Ind.
                        Using data970Indx = clsDbSource.DataTable("SELECT * FROM Val" & ThatsNull(datTable970Ind.Rows(nValIND970Ran).Item("Code")) & "_Ind ORDER BY [ID];")
                            For nValIND970RecordCnt = 0 To data970Indx.Rows.Count - 1 '1ﾚｺｰﾄﾞ行

                                '１行大見出しの場合は大見出し登録が先に作成される
                                '見出しの行の並びには除外される行があって１００の次が１０１でないことがある

                                Dim sStart970Code As String = ""
                                Dim sEnd970Code As String = ""
                                Dim sBig970Code As String = ""
                                Dim sMdl970Code As String = ""
                                Dim sSml970Code As String = ""

                                'IDを詰める
                                '2021年版は10000始まり
                                If ThatsNullNum(data970Indx.Rows(nValIND970RecordCnt).Item("id")) = 1 Then
                                    nID = Int(nID / 10000) * 10000 + 10001
                                Else
                                    If (ThatsNullNum(data970Indx.Rows(nValIND970RecordCnt).Item("id")) - 1) Mod 100 = 0 Then
                                        nID = Int(nID / 100) * 100 + 101
                                    Else
                                        nID = nID + 1
                                    End If
                                End If

                                '１行大見出しの場合
                                If Len(Trim(ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("BigIndex")))) > 0 Then
                                    ' A row with BigIndex text first gets its own heading row.
                                    ' That row has codes 97000999, the BigIndex wrapped in
                                    ' brackets as MdlIndex and a full-width space as SmlIndex. Its
                                    ' BigIndex holds the list's Index text only when nID opens a
                                    ' 10000 block: 1, 10001, 20001 and so on.
                                    sStart970Code = "97000999"
                                    sEnd970Code = "97000999"
                                    If (nID - 1) Mod 10000 = 0 Then
                                        sBig970Code = sValIND970
                                    End If
                                    sMdl970Code = "＜ " & ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("BigIndex")) & " ＞"
                                    sSml970Code = "　"

                                    sSQL = "INSERT INTO Val970_Ind ([ID],StrtCode,EndCode,BigIndex,MdlIndex,SmlIndex) VALUES (" & nID.ToString & ",'" & SqlText(sStart970Code) & "','" & SqlText(sEnd970Code) & "','" & SqlText(sBig970Code) & "','" & SqlText(sMdl970Code) & "','" & SqlText(sSml970Code) & "');"
                                    clsDbTarget.Execute(sSQL)
                                End If

                                '見出しの場合
                                If Len(Trim(ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("MdlIndex"))) & Trim(ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("SmlIndex")))) = 0 Then
                                    ' A row with no MdlIndex and no SmlIndex is written only when
                                    ' StrtCode and EndCode differ. With equal codes, only the
                                    ' bracket heading above remains, if there was one.
                                    If ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("StrtCode")) <> ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("EndCode")) Then
                                        '１行大見出しを登録した場合の訂正　見出しのレコードは行頭が100の次であると確認
                                        If Len(Trim(ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("BigIndex")))) > 0 Then '2017
                                            ' When the bracket heading above already used nID,
                                            ' this row moves to the next hundred plus one, so nID
                                            ' 1 becomes 101 and the two rows never share an ID.
                                            nID = Int(nID / 100) * 100 + 101
                                        End If
                                        ' Codes get the 97000 prefix, so StrtCode 100 becomes
                                        ' 97000100.
                                        sStart970Code = "97000" & ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("StrtCode"))
                                        sEnd970Code = "97000" & ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("EndCode"))
                                        ' The list's Index text goes into BigIndex only at the
                                        ' start of a block, and only when no bracket heading was
                                        ' written for this row.
                                        If (nID - 1) Mod 10000 = 0 And Len(Trim(ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("BigIndex")))) = 0 Then
                                            sBig970Code = sValIND970
                                        Else
                                            sBig970Code = ""
                                        End If
                                        ' For this heading form, MdlIndex takes the BigIndex text
                                        ' as it stands.
                                        sMdl970Code = ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("BigIndex"))
                                        sSml970Code = "　"
                                        sSQL = "INSERT INTO Val970_Ind ([ID],StrtCode,EndCode,BigIndex,MdlIndex,SmlIndex) VALUES (" & nID.ToString & ",'" & SqlText(sStart970Code) & "','" & SqlText(sEnd970Code) & "','" & SqlText(sBig970Code) & "','" & SqlText(sMdl970Code) & "','" & SqlText(sSml970Code) & "');"
                                        clsDbTarget.Execute(sSQL)

                                    End If
                                Else
                                    ' A detail row gets the same ID shift after a bracket heading,
                                    ' then keeps its own MdlIndex and SmlIndex.
                                    If Len(Trim(ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("BigIndex")))) > 0 Then
                                        nID = Int(nID / 100) * 100 + 101
                                    End If
                                    sStart970Code = "97000" & ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("StrtCode"))
                                    sEnd970Code = "97000" & ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("EndCode"))
                                    If (nID - 1) Mod 10000 = 0 And Len(Trim(ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("BigIndex")))) = 0 Then
                                        sBig970Code = sValIND970
                                    Else
                                        sBig970Code = ""
                                    End If
                                    sMdl970Code = ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("MdlIndex"))
                                    sSml970Code = ThatsNull(data970Indx.Rows(nValIND970RecordCnt).Item("SmlIndex"))
                                    sSQL = "INSERT INTO Val970_Ind ([ID],StrtCode,EndCode,BigIndex,MdlIndex,SmlIndex) VALUES (" & nID.ToString & ",'" & SqlText(sStart970Code) & "','" & SqlText(sEnd970Code) & "','" & SqlText(sBig970Code) & "','" & SqlText(sMdl970Code) & "','" & SqlText(sSml970Code) & "');"
                                    clsDbTarget.Execute(sSQL)
                                End If


                            Next
                            data970Indx.Dispose()
                        End Using
                End Select

            Next
            datTable970Ind.Dispose()
        End Using

        ' Clears whatever error Resume Next left behind, so it does not linger for the caller.
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ' コード文字列→JW
    Private Sub OldToNewFrom2002_Syokusai(ByRef clsDbTarget As ClassHandleDatabase)

        ' Rewrites planting Codes in the target. Each Code is a semicolon-separated list, and
        ' every element that is numeric and at least 18 characters long gets 97000 in front. An
        ' 18-digit element followed by ;X becomes 97000 plus that element, still followed by ;X.
        ' Shorter or non-numeric elements stay as they are. Errors are skipped and then cleared.
        On Error Resume Next

        Dim sSQL As String
        Dim sCodes() As String
        Dim nCnt As Integer
        Dim bChanged As Boolean

        '検索条件文
        'ハスワリストについてはランドデータを全て品種に足すことからすることになった 2020/03/25
        sSQL = ""
        sSQL = sSQL & "SELECT [Code],[Kind],[Col],[HC] "
        sSQL = sSQL & "FROM PlantTable "
        sSQL = sSQL & "WHERE [Kind]>='1100' AND [Kind]<='1599' AND "
        ' Codes that already start with 970 or 160 are left out, so a second run does not prefix
        ' them again. The test looks only at the start of the whole list.
        sSQL = sSQL & "      LEN([Code])>=18 AND LEFT([Code],3)<>'970' AND LEFT([Code],3)<>'160';"
        Using datTableSyokusai = clsDbTarget.DataTable(sSQL)
            For nRecordCnt = 0 To datTableSyokusai.Rows.Count - 1

                bChanged = False
                sCodes = Split(ThatsNull(datTableSyokusai.Rows(nRecordCnt).Item("Code")), ";")
                For nCnt = LBound(sCodes) To UBound(sCodes)
                    If IsNumeric(sCodes(nCnt)) And Len(sCodes(nCnt)) >= 18 Then
                        sCodes(nCnt) = "97000" & sCodes(nCnt)
                        bChanged = True
                    End If
                Next

                ' Rows where no element changed are not written back.
                If bChanged = True Then
                    ' The row is found by Kind, Col and the HC read above, so all rows sharing
                    ' those three values receive the same Code.
                    clsDbTarget.Execute("UPDATE PlantTable SET Code='" & SqlText(Join(sCodes, ";")) & "' WHERE Kind='" & SqlText(ThatsNull(datTableSyokusai.Rows(nRecordCnt).Item("Kind"))) & "' AND Col=" & ThatsNull(datTableSyokusai.Rows(nRecordCnt).Item("Col")) & " AND HC=" & ThatsNull(datTableSyokusai.Rows(nRecordCnt).Item("HC")) & ";")
                End If

            Next
            datTableSyokusai.Dispose()
        End Using

        Err.Clear()

    End Sub

#Region "2004年 土・改良土変更処理"

    ''' <summary>
    ''' Converts soil rows with a 4-character Kind starting with 9 and a Code longer than 3, reading
    ''' them in Kind, Col, HC order. A row with HC 0 is a header whose Number text is split on
    ''' semicolons and rewritten. A later row with HC above 0.05 gets a computed mixture value when
    ''' the header's second field equals mcsSyokusaiRitu. The header values carry over to the
    ''' following rows until the next header with a Number.
    ''' </summary>
    Private Sub OldToNewFrom2002_Kairyouzai(ByRef clsDbTarget As ClassHandleDatabase)

        On Error Resume Next

        Dim nHijyu As Decimal
        Dim vKumiawase(0 To 1) As String
        Dim sCode As String = ""
        Dim nRitu As Decimal
        Dim sNumber2004 As String
        Dim sSQL As String = ""

        '検索条件文
        sSQL = ""
        sSQL = sSQL & "SELECT * "
        sSQL = sSQL & "FROM PlantTable "
        sSQL = sSQL & "WHERE LEFT(Kind,1)='9' AND "
        sSQL = sSQL & "      LEN(Kind)=4 AND "
        sSQL = sSQL & "      LEN(Code)>3 "
        sSQL = sSQL & "ORDER BY Kind, Col, HC;"
        Using datTableKairyouzai = clsDbTarget.DataTable(sSQL)
            For nRecordCnt = 0 To datTableKairyouzai.Rows.Count - 1

                'ヘッダー行(行：0)の時
                'JWに変換
                Select Case CDec(ThatsNullNum(datTableKairyouzai.Rows(nRecordCnt).Item("HC")))
                    'ヘッダー行
                    Case Is = 0
                        ' Example: Number 1.6;X;30 gives nHijyu 1.6 and vKumiawase X and 30, and
                        ' is rewritten as 1.6;30;0. A header with an empty Number changes nothing
                        ' and leaves the previous header's values in force.
                        If ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("Number")).Length > 0 Then '2017
                            nHijyu = CDec(ThatsNullNum(OldToNewFrom2002_Kairyouzai_Split(ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("Number")), 1)))
                            vKumiawase(0) = OldToNewFrom2002_Kairyouzai_Split(ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("Number")), 2)
                            vKumiawase(1) = OldToNewFrom2002_Kairyouzai_Split(ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("Number")), 3)
                            ' The mixture lookup for the rows after this header reads rows of Kind
                            ' 0106.
                            sCode = "0106"

                            sNumber2004 = nHijyu & ";" & vKumiawase(1) & ";0"
                            clsDbTarget.Execute("UPDATE PlantTable SET [Number]='" & SqlText(sNumber2004) & "' WHERE Kind='" & SqlText(ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("Kind"))) & "' AND Col=" & ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("Col")) & " AND HC=" & ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("HC")) & ";")
                        End If
                    ' Rows with HC above 0 but no more than 0.05 are left unchanged.
                    Case Is > 0.05D
                        If vKumiawase(0) = mcsSyokusaiRitu Then
                            '混合割合処理→JWのヘッダーの土比に割合を掛けてセット
                            nRitu = OldToNewFrom2002_Kairyouzai_Ritu(clsDbTarget, sCode, nHijyu, CDec(ThatsNullNum(vKumiawase(1))), CDec(ThatsNullNum(datTableKairyouzai.Rows(nRecordCnt).Item("HC"))))
                            ' The ratio is written with up to four decimals: 0.96 stays 0.96, and
                            ' 1/3 becomes 0.3333.
                            clsDbTarget.Execute("UPDATE PlantTable SET [Number]='" & nRitu.ToString("0.####") & "' WHERE Kind='" & SqlText(ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("Kind"))) & "' AND Col=" & ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("Col")) & " AND HC=" & ThatsNull(datTableKairyouzai.Rows(nRecordCnt).Item("HC")) & ";")
                        End If

                End Select

            Next
            datTableKairyouzai.Dispose()
        End Using

        Err.Clear()

    End Sub

    '4%の指定の場合をJW以降の旧混合土比そのまま  0.5%単位同様に扱う　NO1064
    Private Function OldToNewFrom2002_Kairyouzai_Ritu(ByRef clsDbTarget As ClassHandleDatabase, ByVal sCode As String, ByVal cHijyu As Decimal, ByVal cRitu As Decimal, ByVal cHC As Decimal) As Decimal

        ' Finds the first row with Kind sCode, Col 0 and HC at or above cHC. If its Number is
        ' positive, the result is Number * cRitu / 100 * cHijyu, so Number 2, cRitu 30 and cHijyu
        ' 1.6 give 2*30/100 = 0.6, then 0.96. If that first row's Number is 0 or less, or no row
        ' qualifies, the result stays 0.
        On Error Resume Next

        Using datTableKairyouzai02 = clsDbTarget.DataTable("SELECT * FROM PlantTable WHERE [Kind] = '" & SqlText(sCode) & "' And [Col] = 0 And [HC] >= " & cHC & " Order BY [HC];")
            For nRecordCnt = 0 To datTableKairyouzai02.Rows.Count - 1
                ' The query already filters on HC, so the first row passes this test and the loop
                ' stops after it.
                If CDec(ThatsNullNum(datTableKairyouzai02.Rows(nRecordCnt).Item("HC"))) >= cHC Then
                    If CDec(ThatsNullNum(datTableKairyouzai02.Rows(nRecordCnt).Item("Number"))) > 0 Then
                        OldToNewFrom2002_Kairyouzai_Ritu = CDec(ThatsNullNum(datTableKairyouzai02.Rows(nRecordCnt).Item("Number"))) * cRitu / 100
                        OldToNewFrom2002_Kairyouzai_Ritu = cHijyu * OldToNewFrom2002_Kairyouzai_Ritu
                    End If
                    Exit For
                End If
            Next
        End Using

        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Returns field chNum, counting from 1, of semicolon-separated text: for 1.6;X;30, field 3 is
    ''' 30. Text with no semicolon is field 1 as a whole and empty for every other field. A chNum
    ''' outside 1 to 40 gives an empty string. A field past the end comes back as Nothing, which
    ''' &amp; and = treat like an empty string.
    ''' </summary>
    Private Function OldToNewFrom2002_Kairyouzai_Split(ByVal chStr As String, ByVal chNum As Integer) As String

        Dim nCnt As Integer
        Dim nCnt2 As Integer
        Dim sChr As String
        Dim vSplitChr(40) As String

        On Error GoTo L_ERR_OldToNewFrom2002_Kairyouzai_Split

        If InStr(chStr, ";") = 0 Then
            If chNum = 1 Then
                Return chStr
            Else
                Return ""
            End If
        End If

        If chNum < 1 Or chNum > 40 Then
            Return ""
        End If

        nCnt2 = 0

        ' Characters are appended to the current field until the chNum-th semicolon. At that point
        ' the wanted field is complete and the scan stops.
        For nCnt = 1 To Len(chStr)
            sChr = Mid(chStr, nCnt, 1)
            If sChr = ";" Then
                nCnt2 = nCnt2 + 1
                If nCnt2 = chNum Then
                    Exit For
                End If
            Else
                vSplitChr(nCnt2) = vSplitChr(nCnt2) & sChr
            End If
        Next

        Return vSplitChr(chNum - 1)

L_ERR_OldToNewFrom2002_Kairyouzai_Split:

        ' On an error the function returns its default value, Nothing.
        Err.Clear()

    End Function

#End Region

    ''' <summary>
    ''' Copies the dated Val records of every code in the source index table into the target under
    ''' new codes through OldToNewFrom2002_970Sub. It then adds a Val970_Ind heading for codes
    ''' starting with 97009. mnVal970NewCode is reset from the target first, while mdicVal970NewCode
    ''' keeps entries from earlier calls on this instance. An error ends the method and is cleared.
    ''' </summary>
    Private Sub OldToNewFrom2002_970(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase)

        Dim nRecordMax As Integer
        Dim nRecordCounter As Integer
        Dim sTable As String = ""
        Dim sSQL As String

        On Error GoTo L_ERR_OldToNewFrom2002_970

        ShowPercent(10)

        ' Seeds the counter. An empty maximum, or one that sorts below 97009, gives 1. Otherwise
        ' the digits after the first five characters plus one are used, so 970090000000000007
        ' gives 8. OldToNewFrom2002_970Sub increments before use, so the first new code then ends
        ' in 9.
        Dim vMex As String = clsDbTarget.ExecuteScalarString("SELECT MAX(Code) FROM Val970")
        If vMex = "" Then
            mnVal970NewCode = 1
        Else
            If vMex < "97009" Then
                mnVal970NewCode = 1
            Else
                mnVal970NewCode = CInt(CDec(vMex.Substring(5))) + 1
            End If
        End If

        Select Case geAppType
            Case genmAppType.appDoboku
                sTable = "Val_IndD"
            Case genmAppType.appZouen
                sTable = "Val_Ind"
        End Select
        ' The counter is incremented after each row, and progress is updated whenever it reaches a
        ' multiple of five.
        nRecordCounter = 1

        Using datTable970 = clsDbSource.DataTable("SELECT [Code],[Index] FROM " & sTable & " ORDER BY [ID];")

            ShowPercent(12)

            '進捗表示のため対象レコード数をカウント NO1068
            For nCnt = 0 To datTable970.Rows.Count - 1
                ' A first pass counts the rows so progress can be shown as a fraction. It uses the
                ' same filter as the copy loop: a non-empty MakeDay and an empty or null Special.
                sSQL = "SELECT COUNT(Code)  "
                sSQL = sSQL & "FROM Val" & ThatsNull(datTable970.Rows(nCnt).Item("Code")) & " "
                sSQL = sSQL & "WHERE LEN(MakeDay)>0 AND IIF(ISNULL(Special),True,LEN(Special)=0);"
                nRecordMax = nRecordMax + clsDbSource.ExecuteScalarInteger(sSQL)
            Next

            For nCnt = 0 To datTable970.Rows.Count - 1
                sSQL = "SELECT * "
                sSQL = sSQL & "FROM Val" & ThatsNull(datTable970.Rows(nCnt).Item("Code")) & " "
                sSQL = sSQL & "WHERE LEN(MakeDay)>0 AND IIF(ISNULL(Special),True,LEN(Special)=0);"
                Using dat970Sub = clsDbSource.DataTable(sSQL)
                    For nCnt2 = 0 To dat970Sub.Rows.Count - 1
                        Dim s9707 As String = ThatsNull(dat970Sub.Rows(nCnt2).Item("Code"))
                        ' Codes starting with 97009 are skipped. Every other code starts a
                        ' recursive copy at depth 0.
                        If s9707.StartsWith("97009") = False Then OldToNewFrom2002_970Sub(clsDbSource, clsDbTarget, s9707, 0)

                        nRecordCounter = nRecordCounter + 1
                        If nRecordCounter Mod 5 = 0 Then
                            ' Progress runs from 13 to 75. With 100 rows in total and the counter
                            ' at 50, it shows Int(50/100*62)+13 = 44.
                            ShowPercent(Int(nRecordCounter / nRecordMax * 62) + 13)
                        End If

                    Next
                    dat970Sub.Dispose()
                End Using

            Next
            datTable970.Dispose()
        End Using

        vMex = clsDbTarget.ExecuteScalarString("SELECT MAX(Code) FROM Val970")
        ' When any code starting with 97009 is in the target, a heading row for 97009000 to
        ' 97009999 is added at the start of the next 10000 block, so a maximum ID of 10230 gives
        ' 20001.
        If vMex >= "97009" Then

            '2014追加
            Dim nIDM As Integer = clsDbTarget.ExecuteScalarInteger("SELECT MAX(ID) FROM Val970_Ind")
            nIDM = CInt(Int(nIDM / 10000)) * 10000 + 10001

            clsDbTarget.Execute("INSERT INTO Val970_Ind (ID,StrtCode,EndCode,BigIndex,MdlIndex,SmlIndex) VALUES (" & nIDM.ToString & ",'97009000','97009999','保存代価の下位データ','　','　')")

        End If

        ShowPercent(80)

        Exit Sub

L_ERR_OldToNewFrom2002_970:

        ' Clearing the error lets the caller go on to the Cri step even if some records were not
        ' copied.
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Copies one Val record and its detail rows into the target under a new code and returns that
    ''' code. It recurses for detail rows that point at other long codes. It returns an empty string
    ''' when the depth passes 50 or the source table is missing, and the new code at once when the
    ''' target already has it. Errors are skipped and cleared.
    ''' </summary>
    Private Function OldToNewFrom2002_970Sub(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase, ByVal sCode As String, ByVal nSaikiCnt As Integer) As String

        Dim nCnt As Integer
        Dim bExistTarget As Boolean = False
        Dim bExistSource As Boolean = False
        Dim vFieldsName() As String
        Dim sSQL As String
        Dim sTableName As String
        Dim sCodeOld As String
        Dim sCodeNew As String
        Dim sCodeSub As String
        Dim bTantouTable As Boolean
        Dim nType As Integer

        On Error Resume Next

        If nSaikiCnt > 50 Then Return ""

        ' The new code depends on the first three characters. 160 codes keep their value and go to
        ' Val160. 970 codes get a fresh 97009 code through the map. Any other code gets 97000 in
        ' front and goes to Val970.
        Select Case Left(sCode, 3)

            Case "160"
                nType = 160
                sCodeNew = sCode
                bExistTarget = clsDbTarget.ExecuteScalarString("SELECT Code FROM Val160 WHERE Code='" & SqlText(sCodeNew) & "'").Length > 0

            Case "970"
                nType = 970
                ' A 970 code already in the map counts as present, and its mapped code is returned
                ' without copying again.
                If mdicVal970NewCode.ContainsKey(sCode) Then
                    sCodeNew = mdicVal970NewCode(sCode)
                    bExistTarget = True
                Else
                    mnVal970NewCode += 1
                    ' Builds an 18-character code. Counter 12 gives 18 zeros followed by 12, whose
                    ' last 13 characters are 0000000000012. Adding 97009 in front gives
                    ' 970090000000000012.
                    sCodeNew = New String("0"c, 18)
                    sCodeNew = sCodeNew & mnVal970NewCode.ToString
                    sCodeNew = "97009" & sCodeNew.Substring(sCodeNew.Length - 13)

                    ' The map is filled before the record is copied. A detail row that leads back
                    ' to the same code therefore returns the mapped code instead of recursing
                    ' again.
                    mdicVal970NewCode.Add(sCode, sCodeNew)
                    bExistTarget = False

                End If

            Case Else
                nType = 970
                sCodeNew = "97000" & sCode
                bExistTarget = clsDbTarget.ExecuteScalarString("Select Code FROM Val970 WHERE Code='" & SqlText(sCodeNew) & "'").Length > 0

        End Select

        'すでに存在すれば処理を終了
        If bExistTarget = True Then Return sCodeNew

        '代価ファイルが調書の代価かどうかを調べる
        bTantouTable = clsDbSource.ExecuteScalarString("SELECT Code FROM AutoSave WHERE Code='" & SqlText(sCode) & "'").Length > 0

        ' AutoSave takes priority: a code found there is read from AutoSave and AutoSaves.
        ' Otherwise it is read from Val plus the first three characters, so a code starting with
        ' 950 reads Val950 and Val950s.
        If bTantouTable = True Then
            sTableName = "AutoSave"
        Else
            sTableName = "Val" & Left(sCode, 3)
        End If

        'Val代価テーブルが存在しない場合は終了
        If clsDbSource.IsExistTable(sTableName) = False Then Return ""

        ' Tells the detail step below whether the main row was found. A missing main row skips the
        ' details, but the new code is still returned.
        bExistSource = False

        sSQL = "SELECT * FROM " & sTableName & " WHERE Code='" & SqlText(sCode) & "';"
        Using dat970 = clsDbSource.DataTable(sSQL)

            If dat970.Rows.Count > 0 Then

                bExistSource = True

                ' The column captions of the source row become the INSERT column list, so the
                ' target table needs columns with these names.
                ReDim vFieldsName(dat970.Columns.Count - 1)
                For nCnt = 0 To dat970.Columns.Count - 1
                    vFieldsName(nCnt) = dat970.Columns(nCnt).Caption
                Next

                Dim dic = New Hashtable()
                For nCnt = 0 To vFieldsName.Length - 1
                    dic.Add(vFieldsName(nCnt), ThatsNull(dat970.Rows(0).Item(nCnt)))
                Next

                dic.Item("Code") = sCodeNew

                ' Sources from 2002 or earlier have Message2 merged into Message1.
                If mnSourceYear <= 2002 Then
                    dic.Item("Message1") = OldToNewFrom2002_970Sub_Message1Add2(dic.Item("Message1"), dic.Item("Message2"))
                End If

                ' A JPer of 0 is blanked. A source without JPer gets the column added with an
                ' empty value, so the INSERT always names JPer.
                If dic.ContainsKey("JPer") Then
                    If ThatsNullNum(dic.Item("JPer")) = 0 Then
                        dic.Item("JPer") = ""
                    End If
                Else
                    ReDim Preserve vFieldsName(vFieldsName.Length)
                    vFieldsName(vFieldsName.Length - 1) = "JPer"
                    dic.Add("JPer", "")
                End If

                ' Only for a source table of exactly 18 columns, a numeric Outline is moved into
                ' ValPrice1 and Outline is emptied.
                If dat970.Columns.Count = 18 Then
                    If ThatsNull(dat970.Rows(0).Item("Outline")).Length > 0 Then '2020/03/26
                        '2014
                        If IsNumeric(dat970.Rows(0).Item("Outline")) Then
                            dic.Item("ValPrice1") = dat970.Rows(0).Item("Outline")
                            dic.Item("Outline") = ""
                        End If
                    End If
                End If

                ' vQuite and ConstKikai are written as numbers. ValPrice1, ValPrice2, JPer and
                ' SortOrder are also numbers, but 0 is written as NULL. Every other column is
                ' written as quoted text.
                sSQL = "INSERT INTO Val" & nType.ToString & " ("
                Dim sValue As String = ""
                For nCnt = 0 To vFieldsName.Length - 1
                    Select Case vFieldsName(nCnt)
                        Case "vQuite", "ConstKikai"
                            sSQL = sSQL & vFieldsName(nCnt) & ","
                            sValue = sValue & ThatsNullNum(dic.Item(vFieldsName(nCnt))).ToString & ","

                        Case "ValPrice1", "ValPrice2", "JPer", "SortOrder"
                            sSQL = sSQL & vFieldsName(nCnt) & ","
                            If ThatsNullNum(dic.Item(vFieldsName(nCnt))) <> 0 Then
                                sValue = sValue & ThatsNullNum(dic.Item(vFieldsName(nCnt))).ToString & ","
                            Else
                                sValue = sValue & "NULL,"
                            End If
                        Case Else
                            sSQL = sSQL & vFieldsName(nCnt) & ","
                            sValue = sValue & "'" & SqlText(ThatsNull(dic.Item(vFieldsName(nCnt)))) & "',"
                    End Select
                Next
                ' The trailing commas are trimmed from both lists before the statement runs.
                If sValue.Length > 0 Then
                    sSQL = sSQL.Substring(0, sSQL.Length - 1) & ") VALUES ("
                    sValue = sValue.Substring(0, sValue.Length - 1) & ")"
                    clsDbTarget.Execute(sSQL & sValue)
                End If

            End If '代価ファイル移行
            dat970.Dispose()
        End Using

        '次に補足行を移行（あれば）
        If bExistSource Then

            ' Detail rows come from the same table name with s appended, matched on ValCode equal
            ' to the old code.
            sSQL = "SELECT * FROM " & sTableName & "s WHERE ValCode='" & SqlText(sCode) & "';"
            Using dat970sNo2 = clsDbSource.DataTable(sSQL)
                ReDim vFieldsName(dat970sNo2.Columns.Count - 1)
                For nCnt = 0 To dat970sNo2.Columns.Count - 1
                    vFieldsName(nCnt) = dat970sNo2.Columns(nCnt).Caption
                Next

                Dim dic = New Hashtable()

                For nRecordCnt = 0 To dat970sNo2.Rows.Count - 1
                    dic.Clear()
                    For nCnt = 0 To vFieldsName.Length - 1
                        dic.Add(vFieldsName(nCnt), ThatsNull(dat970sNo2.Rows(nRecordCnt).Item(nCnt)))
                    Next
                    ' Each detail row is re-parented to the new code.
                    dic.Item("ValCode") = sCodeNew
                    '再帰的に調べる
                    '下代価について処理
                    sCodeOld = dic.Item("Code").ToString

                    ' A detail Code of 15 or more characters is migrated first, by recursion one
                    ' level deeper. It is replaced by the returned code when that is not empty;
                    ' shorter codes are kept as they are.
                    If Len(sCodeOld) >= 15 Then
                        sCodeSub = OldToNewFrom2002_970Sub(clsDbSource, clsDbTarget, sCodeOld, nSaikiCnt + 1)
                        If sCodeSub <> "" Then
                            dic.Item("Code") = sCodeSub
                        End If
                    End If

                    If mnSourceYear <= 2002 Then
                        ' For older sources, commas are placed between the characters of Zappi.
                        dic.Item("Zappi") = OldToNewFrom2002_970Sub_AddZappiKanma(dic.Item("Zappi").ToString)
                    End If

                    Dim sSQL2 As String
                    ' PackageStandardCode is written only when the source and target detail tables
                    ' both have that column. From here on, bExistSource holds that result rather
                    ' than its earlier meaning.
                    If clsDbSource.IsExistDbField(sTableName & "s", "PackageStandardCode") = True AndAlso clsDbTarget.IsExistDbField("Val" & nType.ToString & "s", "PackageStandardCode") Then
                        sSQL2 = "INSERT INTO Val" & nType.ToString & "s (ValCode,Zappi,[ID],Code,Quantity,OutLine,Quantity2,PackageStandardCode) VALUES ("
                        bExistSource = True
                    Else
                        sSQL2 = "INSERT INTO Val" & nType.ToString & "s (ValCode,Zappi,[ID],Code,Quantity,OutLine,Quantity2) VALUES ("
                        bExistSource = False
                    End If

                    Dim sValue2 As String = ""
                    For nCnt = 1 To 100

                        ' Choose yields the column names one by one, and its empty eighth entry
                        ' ends the loop. ID is written as a number, a blank quantity as NULL, and
                        ' every other field as quoted text.
                        Dim sField As String = Choose(nCnt, "ValCode", "Zappi", "ID", "Code", "Quantity", "OutLine", "Quantity2", "").ToString
                        If ThatsNull(sField) = "" Then Exit For
                        Select Case sField
                            Case "ID"
                                sValue2 = sValue2 & ThatsNullNum(dic.Item(sField)).ToString & ","
                            Case "Quantity", "Quantity2"
                                If ThatsNull(dic.Item(sField)).Length > 0 Then
                                    sValue2 = sValue2 & ThatsNullNum(dic.Item(sField)).ToString & ","
                                Else
                                    sValue2 = sValue2 & "NULL,"
                                End If
                            Case Else
                                sValue2 = sValue2 & "'" & SqlText(ThatsNull(dic.Item(sField))) & "',"
                        End Select
                    Next
                    If bExistSource = True Then
                        sValue2 = sValue2 & "'" & SqlText(ThatsNull(dic.Item("PackageStandardCode"))) & "',"
                    End If


                    If sValue2.Length > 0 Then
                        sValue2 = sValue2.Substring(0, sValue2.Length - 1) & ")"
                        clsDbTarget.Execute(sSQL2 & sValue2)
                    End If

                Next
                dat970sNo2.Dispose()
            End Using
        End If

        If Err.Number <> 0 Then Err.Clear()

        ' When the table exists but holds no row for the code, the new code is still returned.
        Return sCodeNew

    End Function

    '――――――――――――――――――――――――――――――――――――――
    ' Module : ValInit.bas  Create 2000.3.8  Update 2000.3.8
    ' Procedure : OldToNewFrom2002_970Sub_Message1Add2()
    '       : 値   : Message1(前半)にMessage2(後半)を統合する
    ' Create : 2000.3.8  Update : 2000.3.8
    '――――――――――――――――――――――――――――――――――――――
    Private Function OldToNewFrom2002_970Sub_Message1Add2(ByVal vMessage1 As Object, ByVal vMessage2 As Object) As String

        ' Joins Message1 and Message2 with a line break when both have text. It returns Message1
        ' alone when Message2 is empty, and an empty string when Message1 is empty, even if
        ' Message2 has text.
        On Error Resume Next

        Dim sRet As String = ""
        Dim sMassage1 As String
        Dim sMassage2 As String

        sMassage1 = ThatsNull(vMessage1)
        sMassage2 = ThatsNull(vMessage2)

        If sMassage1.Length > 0 Then
            If sMassage2.Length = 0 Then
                sRet = sMassage1
            Else
                sRet = sMassage1 & vbCrLf & sMassage2
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()

        Return sRet

    End Function

    '――――――――――――――――――――――――――――――――――――――
    ' Module : ValInit.bas  Create 2000.3.8  Update 2000.3.8
    ' Procedure : OldToNewFrom2002_970Sub_AddZappiKanma()
    '       : 値   : 文字列の文字の間にカンマを入れる
    ' Create : 2000.3.8  Update : 2000.3.8
    '――――――――――――――――――――――――――――――――――――――
    Private Function OldToNewFrom2002_970Sub_AddZappiKanma(ByVal vZappi As Object) As String

        ' Puts a comma before each character after the first and skips commas already present. ABC
        ' becomes A,B,C, and AB,C also becomes A,B,C. Empty input returns an empty string, and a
        ' leading comma is kept as the first character.
        On Error Resume Next

        Dim nCnt As Integer
        Dim sRet As String = ""
        Dim sZappi As String
        Dim sChar As String

        sZappi = ThatsNull(vZappi)

        If sZappi.Length = 0 Then Return ""

        sRet = Left(sZappi, 1)

        For nCnt = 2 To sZappi.Length
            sChar = Mid(sZappi, nCnt, 1)
            If sChar <> "," Then
                sRet = sRet & "," & sChar
            End If
        Next

        If Err.Number <> 0 Then Err.Clear()

        Return sRet

    End Function

    ''' <summary>
    ''' Replaces the target's SpeHistory rows whose Code starts with 97000 with every row of the
    ''' source SpeHistory, each Code prefixed by 97000, so 12345 becomes 9700012345. All values are
    ''' written as quoted text under the source's column names. Errors are skipped and cleared.
    ''' </summary>
    Private Sub OldToNewFrom2003_SpeHistory(ByRef clsDbOldH15 As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase)

        On Error Resume Next

        Dim sField As String
        Dim sValue As String
        Dim sSQL As String

        ' Deleting first means a repeated run does not double the copied rows.
        clsDbTarget.Execute("DELETE * FROM SpeHistory WHERE LEFT(Code,5)='97000';")

        Using dsSpeHistory = clsDbOldH15.DataTable("SELECT * FROM SpeHistory;")
            sSQL = "INSERT INTO SpeHistory("
            sField = ""
            For idxcol = 0 To dsSpeHistory.Columns.Count - 1
                sField = sField & dsSpeHistory.Columns(idxcol).Caption & ","
            Next
            ' A source table with no columns stops the method. Exit Sub inside the Using block
            ' still disposes the table.
            If sField.Length = 0 Then Exit Sub '2017
            sField = sField.Substring(0, sField.Length - 1) & ") VALUES ("
            For idxrow = 0 To dsSpeHistory.Rows.Count - 1
                sValue = ""
                For idxcol = 0 To dsSpeHistory.Columns.Count - 1
                    If dsSpeHistory.Columns(idxcol).Caption = "Code" Then
                        sValue = sValue & "'97000" & SqlText(ThatsNull(dsSpeHistory.Rows(idxrow).Item(dsSpeHistory.Columns(idxcol).Caption))) & "',"
                    Else
                        sValue = sValue & "'" & SqlText(ThatsNull(dsSpeHistory.Rows(idxrow).Item(dsSpeHistory.Columns(idxcol).Caption))) & "',"
                    End If
                Next
                If sValue.Length = 0 Then Exit Sub '2017
                sValue = sValue.Substring(0, sValue.Length - 1) & ")"
                clsDbTarget.Execute(sSQL & sField & sValue)
            Next
        End Using

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '旧コード用、新コード用リンクテーブルを生成
    Private Sub OldToNewFrom2002_Cri(ByRef clsDbTarget As ClassHandleDatabase, ByRef nOld As Integer, ByRef nNew As Integer)

        ' Brings Cri data for codes used in the migrated Val160s and Val970s into the new Cri
        ' through temporary link tables, then renumbers package-standard codes. Each Link table is
        ' created by MakeLinkTable from the old or new Cri file and dropped again on the normal
        ' path. Errors are cleared and leave mbNeedCompactCri unchanged.
        Dim nCnt As Integer
        Dim sTable As String
        Dim sSQL As String
        Dim bKan As Boolean

        '2004年 7コード規制品移行 2006 規制品 加工.

        On Error GoTo L_ERR_OldToNewFrom2002_Cri

        If File.Exists(msOldLpCri) = False OrElse File.Exists(msNewLpCri) = False Then Exit Sub

        ShowPercent(81)

        MakeLinkTable(msOldLpCri, clsDbTarget, "Cri", "LinkOldCriCri")
        MakeLinkTable(msOldLpCri, clsDbTarget, "AutoSave", "LinkOldCriAut")
        MakeLinkTable(msOldLpCri, clsDbTarget, "Woody", "LinkOldCriWod")
        ' The Entry table is linked only for a 2000 source, and the matching insert and drop below
        ' use the same condition.
        If nOld = 2000 Then MakeLinkTable(msOldLpCri, clsDbTarget, "Entry", "LinkOldCriEnt")

        MakeLinkTable(msNewLpCri, clsDbTarget, "Cri", "LinkNewCriCri")
        MakeLinkTable(msNewLpCri, clsDbTarget, "AutoSave", "LinkNewCriAut")
        MakeLinkTable(msNewLpCri, clsDbTarget, "Woody", "LinkNewCriWod")

        ShowPercent(85)

        ' If the old AutoSave link has a Price2 column, its rows are copied whole. Otherwise
        ' selected columns are mapped, with Price going into Price1.
        bKan = clsDbTarget.IsExistDbField("LinkOldCriAut", "Price2")

        ' Two passes run, one for Val160s and one for Val970s, and progress shows 88 and then 90.
        For nCnt = 1 To 2

            ShowPercent(86 + nCnt * 2)

            sTable = Choose(nCnt, "Val160s", "Val970s").ToString

            ' The view lists the distinct detail Codes of 13 characters or fewer that none of the
            ' three new link tables holds yet. Only those codes are filled in from the old tables.
            sSQL = ""
            sSQL = sSQL & "SELECT DISTINCT " & sTable & ".Code "
            sSQL = sSQL & "FROM   ((" & sTable & " LEFT JOIN LinkNewCriAut ON " & sTable & ".Code = LinkNewCriAut.Code) "
            sSQL = sSQL & "       LEFT JOIN LinkNewCriCri ON " & sTable & ".Code = LinkNewCriCri.Code) "
            sSQL = sSQL & "       LEFT JOIN LinkNewCriWod ON " & sTable & ".Code = LinkNewCriWod.Code "
            sSQL = sSQL & "WHERE  (LinkNewCriAut.Code Is Null) AND "
            sSQL = sSQL & "       (LinkNewCriCri.Code Is Null) AND "
            sSQL = sSQL & "       (LinkNewCriWod.Code Is Null) AND "
            sSQL = sSQL & "       (LEN(" & sTable & ".Code)<=13);"
            ' A view left over from an earlier run is dropped before it is created again.
            If clsDbTarget.IsExistTable("ValNNNs") Then clsDbTarget.Execute("DROP View ValNNNs;")
            clsDbTarget.Execute("CREATE VIEW ValNNNs AS " & sSQL)

            '調書ファイル

            If bKan = True Then
                sSQL = ""
                sSQL = sSQL & "INSERT INTO LinkNewCriAut "
                sSQL = sSQL & "SELECT LinkOldCriAut.* "
                sSQL = sSQL & "FROM ValNNNs INNER JOIN LinkOldCriAut "
                sSQL = sSQL & "ON ValNNNs.Code=LinkOldCriAut.Code;"
            Else
                sSQL = ""
                sSQL = sSQL & "INSERT INTO LinkNewCriAut "
                sSQL = sSQL & "(Code,cName,cStand,cUnit,Price1,PriceDay) "
                sSQL = sSQL & "SELECT "
                sSQL = sSQL & "LinkOldCriAut.Code,  LinkOldCriAut.cName,  LinkOldCriAut.cStand, "
                sSQL = sSQL & "LinkOldCriAut.cUnit, LinkOldCriAut.Price,  LinkOldCriAut.PriceDay "
                sSQL = sSQL & "FROM ValNNNs INNER JOIN LinkOldCriAut "
                sSQL = sSQL & "ON ValNNNs.Code=LinkOldCriAut.Code;"
            End If
            clsDbTarget.Execute(sSQL)

            '規制品ファイル
            sSQL = ""
            ' ValNNNs is a view, so it is evaluated again for each INSERT. A code already added
            ' from the old AutoSave therefore no longer appears when the Cri, Woody and Entry rows
            ' are added, and the first table that has a code wins. These rows leave PriceDay NULL.
            sSQL = sSQL & "INSERT INTO LinkNewCriAut"
            sSQL = sSQL & "(Code,cName,cStand,cUnit,Price1,Price2,PriceDay) "
            sSQL = sSQL & "SELECT "
            sSQL = sSQL & "LinkOldCriCri.Code   , LinkOldCriCri.cName ,"
            sSQL = sSQL & "LinkOldCriCri.cStand , LinkOldCriCri.cUnit ,"
            sSQL = sSQL & "LinkOldCriCri.Price1 , LinkOldCriCri.Price2,"
            sSQL = sSQL & "NULL "
            sSQL = sSQL & "FROM ValNNNs INNER JOIN LinkOldCriCri "
            sSQL = sSQL & "ON ValNNNs.Code=LinkOldCriCri.Code;"
            clsDbTarget.Execute(sSQL)

            '集計ファイル
            sSQL = ""
            sSQL = sSQL & "INSERT INTO LinkNewCriAut"
            sSQL = sSQL & "(Code,cName,cStand,cUnit,Price1,Price2,PriceDay) "
            sSQL = sSQL & "SELECT "
            sSQL = sSQL & "LinkOldCriWod.Code   , LinkOldCriWod.cName ,"
            sSQL = sSQL & "LinkOldCriWod.cStand , LinkOldCriWod.cUnit ,"
            sSQL = sSQL & "LinkOldCriWod.Price1 , LinkOldCriWod.Price2,"
            sSQL = sSQL & "NULL "
            sSQL = sSQL & "FROM ValNNNs INNER JOIN LinkOldCriWod "
            sSQL = sSQL & "ON ValNNNs.Code=LinkOldCriWod.Code;"
            clsDbTarget.Execute(sSQL)

            If nOld = 2000 Then

                '登録簿
                sSQL = ""
                sSQL = sSQL & "INSERT INTO LinkNewCriAut"
                sSQL = sSQL & "(Code,cName,cStand,cUnit,Price1,Price2,PriceDay) "
                sSQL = sSQL & "SELECT "
                sSQL = sSQL & "LinkOldCriEnt.Code   , LinkOldCriEnt.cName ,"
                sSQL = sSQL & "LinkOldCriEnt.cStand , LinkOldCriEnt.cUnit ,"
                sSQL = sSQL & "LinkOldCriEnt.Price1 , LinkOldCriEnt.Price2,"
                sSQL = sSQL & "NULL "
                sSQL = sSQL & "FROM ValNNNs INNER JOIN LinkOldCriEnt "
                sSQL = sSQL & "ON ValNNNs.Code=LinkOldCriEnt.Code;"
                clsDbTarget.Execute(sSQL)

            End If

            'Aliasの解除
            clsDbTarget.Execute("DROP View ValNNNs;")

        Next

        'Aliasの解除
        clsDbTarget.Execute("DROP Table LinkOldCriAut;")
        ' The link tables are dropped only after both passes, because each pass reads all of them.
        clsDbTarget.Execute("DROP Table LinkOldCriCri;")
        clsDbTarget.Execute("DROP Table LinkOldCriWod;")
        clsDbTarget.Execute("DROP Table LinkNewCriAut;")
        clsDbTarget.Execute("DROP Table LinkNewCriCri;")
        clsDbTarget.Execute("DROP Table LinkNewCriWod;")
        If nOld = 2000 Then
            clsDbTarget.Execute("DROP Table LinkOldCriEnt;")
        End If

        '2017追加
        '旧Cri.mdbにCri_PackageStandがあるかどうか
        Dim clsDbOldCri As New ClassHandleDatabase
        ' The old Cri file is opened directly, only to see whether it has Cri_PackageStand.
        ' Without that table, the renumbering below is skipped.
        clsDbOldCri.ConnectionPath = msOldLpCri
        clsDbOldCri.ConnectionOpen()
        bKan = clsDbOldCri.IsExistTable("Cri_PackageStand")
        clsDbOldCri.ConnectionClose()
        clsDbOldCri.ConnectionDispose()

        '2015
        If bKan = True Then
            MakeLinkTable(msOldLpCri, clsDbTarget, "Cri_PackageStand", "LinkOldCriPS")
            MakeLinkTable(msNewLpCri, clsDbTarget, "Cri_PackageStand", "LinkNewCriPS")
            Dim nCntStand As Integer
            Dim nRow As Integer
            ' Each distinct non-empty PackageStandardCode in the target's Val970s is given a new
            ' code.
            Using datTable970PS = clsDbTarget.DataTable("SELECT PackageStandardCode FROM Val970s WHERE PackageStandardCode<>'' GROUP BY PackageStandardCode;")
                If datTable970PS.Rows.Count > 0 Then

                    'NO1110
                    '6桁のIDについては最大値を採用してはじめて安全である
                    nCntStand = ThatsNullInt(clsDbTarget.ExecuteScalarString("SELECT MAX(PStandCode) FROM LinkNewCriPS WHERE PStandCode>'900000' AND PStandCode<'999999' AND LEN(PStandCode)=6;"))
                    Dim nCntStandVal As Integer = ThatsNullInt(clsDbTarget.ExecuteScalarString("SELECT MAX(PackageStandardCode) FROM Val970s WHERE PackageStandardCode>'900000' AND PackageStandardCode<'999999' AND LEN(PackageStandardCode)=6;"))
                    If nCntStandVal > nCntStand Then nCntStand = nCntStandVal
                    If nCntStand = 0 Then
                        nCntStand = 900000
                    End If

                    ' SortOrder continues after the largest SortOrder among those LinkNewCriPS
                    ' codes, starting at 10001 when there is none.
                    Dim nSortOrder As Integer = ThatsNullInt(clsDbTarget.ExecuteScalarString("SELECT MAX(SortOrder) FROM LinkNewCriPS WHERE PStandCode>'900000' AND PStandCode<'999999';"))
                    If nSortOrder = 0 Then
                        nSortOrder = 10000
                    End If

                    For nRow = 0 To datTable970PS.Rows.Count - 1
                        nCntStand = nCntStand + 1
                        nSortOrder = nSortOrder + 1
                        Dim sOldStand = ThatsNull(datTable970PS.Rows(nRow).Item("PackageStandardCode"))
                        ' Every Val970s row with the old code takes the new one.
                        clsDbTarget.Execute("UPDATE Val970s SET PackageStandardCode='" & ThatsNull(nCntStand) & "' WHERE PackageStandardCode='" & SqlText(sOldStand) & "';")
                        'Cri_PackageStandより移行する
                        Using datCriOldPS = clsDbTarget.DataTable("SELECT * FROM LinkOldCriPS WHERE PStandCode='" & SqlText(sOldStand) & "';")
                            ' When the old Cri defines the old code, its entry is added to the new
                            ' Cri under the new code, with a fixed prefix on pName and the next
                            ' SortOrder; empty prices are written as NULL. Otherwise the new Cri's
                            ' own entry for the old code, if it has one, is renamed to the new
                            ' code.
                            If datCriOldPS.Rows.Count > 0 Then
                                sSQL = ""
                                sSQL = sSQL & "INSERT INTO LinkNewCriPS"
                                sSQL = sSQL & "(PStandCode, pName, pStand, pUnit, Price, PriceAvg, PriceMin, PriceKen, PriceKei, LandCode, SortOrder) "
                                '2016
                                sSQL = sSQL & "VALUES ("
                                sSQL = sSQL & "'" & ThatsNull(nCntStand) & "',"
                                sSQL = sSQL & "'(参考)" & SqlText(ThatsNull(datCriOldPS.Rows(0).Item("pName"))) & "',"
                                sSQL = sSQL & "'" & SqlText(ThatsNull(datCriOldPS.Rows(0).Item("pStand"))) & "',"
                                sSQL = sSQL & "'" & SqlText(ThatsNull(datCriOldPS.Rows(0).Item("pUnit"))) & "',"
                                sSQL = sSQL & SqlNumOrNull(datCriOldPS.Rows(0).Item("Price")) & ","
                                sSQL = sSQL & SqlNumOrNull(datCriOldPS.Rows(0).Item("PriceAvg")) & ","
                                sSQL = sSQL & SqlNumOrNull(datCriOldPS.Rows(0).Item("PriceMin")) & ","
                                sSQL = sSQL & SqlNumOrNull(datCriOldPS.Rows(0).Item("PriceKen")) & ","
                                sSQL = sSQL & SqlNumOrNull(datCriOldPS.Rows(0).Item("PriceKei")) & ","
                                sSQL = sSQL & "'" & SqlText(ThatsNull(datCriOldPS.Rows(0).Item("LandCode"))) & "',"
                                sSQL = sSQL & ThatsNull(nSortOrder) & ")"
                                clsDbTarget.Execute(sSQL)
                            Else
                                clsDbTarget.Execute("UPDATE LinkNewCriPS SET PStandCode='" & ThatsNull(nCntStand) & "' WHERE PStandCode='" & SqlText(sOldStand) & "';")
                            End If
                        End Using
                    Next

                End If
            End Using
            'Aliasの解除
            clsDbTarget.Execute("DROP Table LinkOldCriPS;")
            clsDbTarget.Execute("DROP Table LinkNewCriPS;")
        End If

        ' Reached only when all of the Cri work above finished without an error.
        mbNeedCompactCri = True

        Exit Sub

L_ERR_OldToNewFrom2002_Cri:

        ' The error is cleared, so the calling routine continues and still sets its compact flag.
        If Err.Number <> 0 Then Err.Clear()

    End Sub

End Class
