' Copies cover-print settings from an older year's database into a newer one, picks a route by the
' source year, then patches and rechecks the copied rows. A caller sets SourcePath, TargetPath,
' SourceYear and the progress range, calls OldToNew, then reads NeedCompact, which a route sets
' True once its main copy finishes. Each route opens ClassHandleDatabase handles on both files and
' turns the target handle's last error into a raised error, so one handler closes both handles and
' rethrows. The 2008-and-later route also copies the matching user cover files and rewraps text
' using doc's fonts to decide which 印刷 rows get 位置=3.
Option Strict Off
Option Explicit On

Friend Class ClassCov
    ''' <summary>
    ''' Replaces the documents created by the field initialisers; both serve only as measuring
    ''' surfaces for the width and height helpers, which read and overwrite doc.Style as they go.
    ''' </summary>
    Public Sub New()
        doc = New C1.C1Preview.C1PrintDocument
        pdfDoc = New C1.C1Pdf.C1PdfDocument
    End Sub

    ''' <summary>
    ''' コンバート時の右ファイルパス
    ''' </summary>
    Friend Property SourcePath As String
        Get
            Return msSourcePath
        End Get
        Set(ByVal value As String)
            ' OldToNewUserCover reads this property, not its own argument, to find the user cover
            ' file, so it must hold the real path before OldToNew runs.
            msSourcePath = value
        End Set
    End Property

    ''' <summary>
    ''' コンバート時の左ファイルパス
    ''' </summary>
    Friend Property TargetPath As String
        Get
            Return msTargetPath
        End Get
        Set(ByVal value As String)
            msTargetPath = value
        End Set
    End Property

    ''' <summary>
    ''' コンバート時の右ファイル年度
    ''' </summary>
    Friend Property SourceYear As Integer
        Get
            Return mnSourceYear
        End Get
        Set(ByVal value As Integer)
            ' Decides the route in OldToNew and the 印刷 row filter in OldToNewUserCover.
            mnSourceYear = value
        End Set
    End Property

    ''' <summary>
    ''' コンバート時の左ファイル年度
    ''' </summary>
    Friend Property TargetYear As Integer
        Get
            Return mnTargetYear
        End Get
        Set(ByVal value As Integer)
            mnTargetYear = value
        End Set
    End Property

    ''' <summary>
    ''' コンバート時のコンパクトの必要をセットするプロパティ
    ''' </summary>
    Friend Property NeedCompact As Boolean
        Get
            Return mbNeedCompact
        End Get
        Set(ByVal value As Boolean)
            ' OldToNew passes the backing field ByRef, so a route's bNeedCompact = True lands
            ' here; a route that returns early or fails leaves the value as it was.
            mbNeedCompact = value
        End Set
    End Property

    ''' <summary>
    ''' コンバート時の進捗ステータス範囲１をセットするプロパティ
    ''' </summary>
    Friend WriteOnly Property PerRange1 As Integer
        Set(ByVal value As Integer)
            ' With PerRange2 this bounds the slice of the wait form's bar that ShowPercent maps
            ' 0–100 onto; both start at 0, so every report is 0 until they are set.
            mnPerArea1 = value
        End Set
    End Property

    ''' <summary>
    ''' コンバート時の進捗ステータス範囲２をセットするプロパティ
    ''' </summary>
    Friend WriteOnly Property PerRange2 As Integer
        Set(ByVal value As Integer)
            mnPerArea2 = value
        End Set
    End Property

#Region "進捗表示"

    ''' <summary>
    ''' 進捗ステータスをセット
    ''' </summary>
    ''' <param name="nPercent">現状のパーセント</param>
    Private Sub ShowPercent(nPercent As Integer)
        Dim nNowPercent As Integer

        ' Linear mapping with Int rounding down; with PerRange1=10, PerRange2=50 and nPercent=40
        ' this gives Int(40*40/100)+10 = 26, and nPercent=100 gives exactly 50.
        nNowPercent = Int((mnPerArea2 - mnPerArea1) * nPercent / 100) + mnPerArea1

        Call mdlMain.frmWait.SetPercent(nNowPercent)
    End Sub

#End Region

#Region "数値/文字操作系"

    ''' <summary>
    ''' Backing fields for the properties above; the two documents are the only state shared by the
    ''' measuring helpers.
    ''' </summary>
    Dim msSourcePath As String
    Dim msTargetPath As String
    Dim msSourceCDPathLastYear As String
    Dim mnSourceYear As Integer
    Dim mnTargetYear As Integer
    Dim mbNeedCompact As Boolean
    Dim mnPerArea1 As Integer
    Dim mnPerArea2 As Integer
    ''' <summary>
    ''' Each helper that measures sets doc.Style first, so measurements always use the font of the
    ''' row being checked.
    ''' </summary>
    Dim doc As New C1.C1Preview.C1PrintDocument
    Dim pdfDoc As New C1.C1Pdf.C1PdfDocument

#End Region

#Region "旧データから新データへコンバート"

    ''' <summary>
    '''     旧データから新データへコンバート
    ''' </summary>
    Friend Sub OldToNew()
        ' Years below 2005 or above 2099 match no case, so nothing is converted and NeedCompact
        ' keeps its value.
        Select Case mnSourceYear
            Case 2005 To 2007
                ' The fields are passed ByRef, so the route writes NeedCompact directly.
                Call OldToNewFrom2005(mnSourceYear, mnTargetYear, msSourcePath,
                                      msTargetPath, mbNeedCompact)
            Case 2008 To 2099
                Call OldToNewFrom2008(mnSourceYear, mnTargetYear, msSourcePath,
                                      msTargetPath, mbNeedCompact)
        End Select
    End Sub

    ''' <summary>
    '''     2005-2007年度版から新データへコンバート
    ''' </summary>
    ''' <param name="nSourceYear">旧データ年度</param>
    ''' <param name="nTargetYear">新データ年度</param>
    ''' <param name="sSourcePath">旧データパス</param>
    ''' <param name="sTargetPath">新データパス</param>
    ''' <param name="bNeedCompact">コンパクトが必要かを返す引数, True:必要</param>
    Private Sub OldToNewFrom2005(ByRef nSourceYear As Integer,
                                 ByRef nTargetYear As Integer, ByRef sSourcePath As String,
                                 ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        Dim clsDb As New ClassHandleDatabase
        Dim clsDbNew As New ClassHandleDatabase

        ' Any error from here on jumps to the handler, which closes both handles and rethrows to
        ' the caller.
        On Error GoTo Err_Renamed

        Call ShowPercent(0)

        ' A missing file ends the route silently: no connection is opened, progress stays at 0 and
        ' NeedCompact is unchanged.
        If System.IO.File.Exists(sSourcePath) = False Then Exit Sub
        If System.IO.File.Exists(sTargetPath) = False Then Exit Sub

        Call ShowPercent(20)

        ' clsDb reads the old file and clsDbNew writes the new one; both must be open before the
        ' SQL below runs.
        clsDb.ConnectionPath = sSourcePath
        clsDb.ConnectionOpen()

        clsDbNew.ConnectionPath = sTargetPath
        clsDbNew.ConnectionOpen()

        Call ShowPercent(40)
        Const sTableName As String = "CoverItem"

        'クエリー作成
        Dim sSql As String
        Dim sSql2 As String = ""
        Dim sColumnName As String = ""

        ' Column names come from the old database's CoverItem; for columns A and B the loop builds
        ' ",CoverItem.A=LinkHikitugi.A,CoverItem.B=LinkHikitugi.B".
        For Each sColumnName In clsDb.GetDbFieldNames("CoverItem")
            sSql2 = sSql2 & ",CoverItem." & sColumnName & "=LinkHikitugi." &
                    sColumnName
        Next
        ' Mid from position 2 drops the leading comma; with no columns the string stays empty and
        ' the statement ends up as "SET ;".
        If sSql2 <> "" Then sSql2 = Mid$(sSql2, 2)

        sSql = ""
        sSql = sSql & "UPDATE CoverItem INNER JOIN LinkHikitugi "
        sSql = sSql & "ON (CoverItem.CoverID=LinkHikitugi.CoverID) "
        ' Every CoverItem column is overwritten from the LinkHikitugi row with the same CoverID;
        ' CoverItem rows without a match are left alone.
        sSql = sSql & "SET " & sSql2 & ";"

        ' ExecuteSQL is given both handles and the table name; its outcome is read only through
        ' clsDbNew's last error on the next line.
        Call ExecuteSQL(clsDb, clsDbNew, sTableName, New String() {sSql})
        ' Converts the handle's stored error into a VB error so the On Error handler runs.
        If clsDbNew.GetLastErrNumber <> 0 Then Err.Raise(clsDbNew.GetLastErrNumber, , clsDbNew.GetLastErrDescription)

        'v14以降より、内容/手数料欄に関しては、指定行出力にはじく必要がない。
        'v14より、[13:内容] [14:手数料] は、[15:内容A] [16:内容] [17:手数料] に分離
        clsDbNew.Execute("UPDATE CoverItem SET EditableLines=-1 WHERE CoverID BETWEEN 14 AND 17")

        Call ShowPercent(80)
        '印刷テーブルコピー
        Const sTableName2 As String = "印刷"
        ' The row condition leaves out rows where Ptn1 is 2 or more and Ptn3 is 2; for example
        ' Ptn1=3, Ptn3=2 is skipped while Ptn1=1, Ptn3=2 is copied.
        Call CopyTable(clsDb, clsDbNew, sTableName2, "NOT (Ptn1>=2 AND Ptn3=2)", "")
        If clsDbNew.GetLastErrNumber <> 0 Then Err.Raise(clsDbNew.GetLastErrNumber, , clsDbNew.GetLastErrDescription)

        Call ShowPercent(90)

        ' Handles are closed and disposed in the same order as in the handler.
        Call clsDb.ConnectionClose()
        Call clsDb.ConnectionDispose()
        Call clsDbNew.ConnectionClose()
        Call clsDbNew.ConnectionDispose()

        ' Set only after both copies succeeded; the 2005 route has no user cover step.
        bNeedCompact = True
        Call ShowPercent(100)
        Exit Sub

' After the connections are closed, the error is passed on to the caller. NeedCompact is left
' unchanged.
Err_Renamed:
        ' The exception is captured before cleanup so that the closing calls cannot replace it
        ' before it is rethrown.
        Dim exErr As Exception = Err.GetException()
        If Not clsDb Is Nothing Then
            Call clsDb.ConnectionClose()
            Call clsDb.ConnectionDispose()
        End If
        If Not clsDbNew Is Nothing Then
            Call clsDbNew.ConnectionClose()
            Call clsDbNew.ConnectionDispose()
        End If
        ' Moves the wait form to the end of its range even on failure, before the exception
        ' reaches the caller.
        Call ShowPercent(100)
        Throw exErr
    End Sub

    '2008年以降
    ''' <summary>
    '''     2008年以降データから新データへコンバート
    ''' </summary>
    ''' <param name="nSourceYear">旧データ年度</param>
    ''' <param name="nTargetYear">新データ年度</param>
    ''' <param name="sSourcePath">旧データパス</param>
    ''' <param name="sTargetPath">新データパス</param>
    ''' <param name="bNeedCompact">コンパクトが必要かを返す引数, True:必要</param>
    Private Sub OldToNewFrom2008(ByRef nSourceYear As Integer,
                                 ByRef nTargetYear As Integer, ByRef sSourcePath As String,
                                 ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        Dim clsDb As New ClassHandleDatabase
        Dim clsDbNew As New ClassHandleDatabase

        On Error GoTo Err_Renamed

        Call ShowPercent(0)

        ' Same silent early exit as the 2005 route when either file is missing.
        If System.IO.File.Exists(sSourcePath) = False Then Exit Sub
        If System.IO.File.Exists(sTargetPath) = False Then Exit Sub

        Call ShowPercent(20)

        clsDb.ConnectionPath = sSourcePath
        clsDb.ConnectionOpen()

        clsDbNew.ConnectionPath = sTargetPath
        clsDbNew.ConnectionOpen()

        Call ShowPercent(40)
        '表紙項目設定テーブルコピー
        Const sTableName As String = "CoverItem"

        ' An empty condition copies every CoverItem row, unlike the 2005 route, which updates rows
        ' through LinkHikitugi.
        Call CopyTable(clsDb, clsDbNew, sTableName, "", "")
        If clsDbNew.GetLastErrNumber <> 0 Then Err.Raise(clsDbNew.GetLastErrNumber, , clsDbNew.GetLastErrDescription)

        ' Both patch steps run after the copy, so they test and add rows in the target as it now
        ' stands; they catch their own errors and never reach the handler.
        Call ConvertCoverItemTo2017(clsDbNew)
        Call ConvertCoverItemTo2023(clsDbNew)

        Call ShowPercent(80)
        '印刷テーブルコピー
        Const sTableName2 As String = "印刷"
        '14以降で種別のの項目に対し変更がある為、ワードラップの改行チェックを行う
        Call CopyTable(clsDb, clsDbNew, sTableName2, "", "")
        If clsDbNew.GetLastErrNumber <> 0 Then Err.Raise(clsDbNew.GetLastErrNumber, , clsDbNew.GetLastErrDescription)
        ' Runs on the target after 印刷 is copied and may set 位置=3 on rows whose text would wrap.
        Call CheckCoverWordWrap(clsDbNew)

        Call ShowPercent(90)

        ' The main handles are closed before the user cover step, which opens its own handles on
        ' different files.
        Call clsDb.ConnectionClose()
        Call clsDb.ConnectionDispose()
        Call clsDbNew.ConnectionClose()
        Call clsDbNew.ConnectionDispose()

        ' Set before the user cover step. A failure there is passed on and does not change this
        ' flag.
        bNeedCompact = True

        'ユーザー設定の表紙印刷項目もコンバート
        Call OldToNewUserCover(sSourcePath, sTargetPath)

        Call ShowPercent(100)
        Exit Sub

' Reached also when OldToNewUserCover throws; the main handles were already closed at that point
' and are closed again here.
Err_Renamed:
        Dim exErr As Exception = Err.GetException()
        If Not clsDb Is Nothing Then
            Call clsDb.ConnectionClose()
            Call clsDb.ConnectionDispose()
        End If
        If Not clsDbNew Is Nothing Then
            Call clsDbNew.ConnectionClose()
            Call clsDbNew.ConnectionDispose()
        End If
        Call ShowPercent(100)
        Throw exErr
    End Sub

    ''' <summary>
    ''' 旧表紙項目設定を新表示項目設定へコンバートエラー回避
    ''' </summary>
    ''' <param name="clsDbTarget">旧コンバート元DBハンドル</param>
    Private Sub ConvertCoverItemTo2017(ByRef clsDbTarget As ClassHandleDatabase)
        ' Every failure below is skipped and cleared at the end, so a partial patch never stops
        ' the conversion.
        On Error Resume Next
        '空なら'宛'に変換
        Dim bNameBlank As Boolean = True
        ' CoverID 4 is the only row tested; Word1–6 and WordT1–6 all count, and any non-empty
        ' value leaves the row untouched.
        Using dt As DataTable = clsDbTarget.DataTable("SELECT * FROM CoverItem WHERE CoverID=4;")
            If dt.Rows.Count > 0 Then
                For nPtn As Integer = 1 To 6

                    ' Stops at the first filled column; with Word3 = any text the loop ends at
                    ' nPtn=3 and no update follows.
                    If ThatsNull(dt.Rows(0).Item("Word" & nPtn.ToString)).Length > 0 Then
                        bNameBlank = False
                        Exit For
                    End If
                    If ThatsNull(dt.Rows(0).Item("WordT" & nPtn.ToString)).Length > 0 Then
                        bNameBlank = False
                        Exit For
                    End If
                Next
            Else
                ' With no CoverID 4 row there is nothing to fill, so the update is skipped.
                bNameBlank = False
            End If
            dt.Dispose()
        End Using

        ' All twelve label columns get the same text only when every one was empty.
        If bNameBlank = True Then
            clsDbTarget.Execute("UPDATE CoverItem SET " &
                                "Word1='宛　　先'," &
                                "Word2='宛　　先'," &
                                "Word3='宛　　先'," &
                                "Word4='宛　　先'," &
                                "Word5='宛　　先'," &
                                "Word6='宛　　先'," &
                                "WordT1='宛　　先'," &
                                "WordT2='宛　　先'," &
                                "WordT3='宛　　先'," &
                                "WordT4='宛　　先'," &
                                "WordT5='宛　　先'," &
                                "WordT6='宛　　先' " &
                                "WHERE CoverID=4")
        End If
        '法定福利費がなければ追加する()
        If clsDbTarget.ExecuteScalarInteger("SELECT CoverID FROM CoverItem WHERE CoverID=81") = 0 Then
            ' A result of 0 is taken as "row absent"; the new row is appended with CoverOrder 31
            ' and the same label in all twelve Word columns.
            clsDbTarget.AddNew("CoverItem")
            clsDbTarget.AddData("CoverID", 81)
            clsDbTarget.AddData("Name", "法定福利費")
            clsDbTarget.AddData("Word1", "法定福利費")
            clsDbTarget.AddData("Word2", "法定福利費")
            clsDbTarget.AddData("Word3", "法定福利費")
            clsDbTarget.AddData("Word4", "法定福利費")
            clsDbTarget.AddData("Word5", "法定福利費")
            clsDbTarget.AddData("Word6", "法定福利費")
            clsDbTarget.AddData("WordT1", "法定福利費")
            clsDbTarget.AddData("WordT2", "法定福利費")
            clsDbTarget.AddData("WordT3", "法定福利費")
            clsDbTarget.AddData("WordT4", "法定福利費")
            clsDbTarget.AddData("WordT5", "法定福利費")
            clsDbTarget.AddData("WordT6", "法定福利費")
            clsDbTarget.AddData("NameIsTitle", 0)
            clsDbTarget.AddData("EditableTitle", -1)
            clsDbTarget.AddData("EditableLines", 0)
            clsDbTarget.AddData("Type", 0)
            clsDbTarget.AddData("Lines", 1)
            clsDbTarget.AddData("CoverOrder", 31)
            clsDbTarget.AddData("NoValue", 0)
            clsDbTarget.AddData("ValueList", "")

            ' AddNew, AddData and AddUpdate must run in this order for one row; a failure in any
            ' of them is skipped by Resume Next.
            clsDbTarget.AddUpdate()
        End If

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Adds CoverID 83 and 85 with CoverOrder 32 and 33 when 83 is absent, catching and clearing
    ''' any error like the 2017 step.
    ''' </summary>
    Private Sub ConvertCoverItemTo2023(ByRef clsDbTarget As ClassHandleDatabase)
        On Error Resume Next
        '税抜金額がなければ追加する
        If clsDbTarget.ExecuteScalarInteger("SELECT CoverID FROM CoverItem WHERE CoverID=83") = 0 Then
            clsDbTarget.AddNew("CoverItem")
            clsDbTarget.AddData("CoverID", 83)
            clsDbTarget.AddData("Name", "税抜金額")
            clsDbTarget.AddData("Word1", "税抜金額")
            clsDbTarget.AddData("Word2", "税抜金額")
            clsDbTarget.AddData("Word3", "税抜金額")
            clsDbTarget.AddData("Word4", "税抜金額")
            clsDbTarget.AddData("Word5", "税抜金額")
            clsDbTarget.AddData("Word6", "税抜金額")
            clsDbTarget.AddData("WordT1", "税抜金額")
            clsDbTarget.AddData("WordT2", "税抜金額")
            clsDbTarget.AddData("WordT3", "税抜金額")
            clsDbTarget.AddData("WordT4", "税抜金額")
            clsDbTarget.AddData("WordT5", "税抜金額")
            clsDbTarget.AddData("WordT6", "税抜金額")
            clsDbTarget.AddData("NameIsTitle", 0)
            clsDbTarget.AddData("EditableTitle", -1)
            clsDbTarget.AddData("EditableLines", 0)
            clsDbTarget.AddData("Type", 0)
            clsDbTarget.AddData("Lines", 1)
            clsDbTarget.AddData("CoverOrder", 32)
            clsDbTarget.AddData("NoValue", 0)
            clsDbTarget.AddData("ValueList", "")

            clsDbTarget.AddUpdate()

            ' CoverID 85 is added under the same test as 83, with no separate check of its own.
            clsDbTarget.AddNew("CoverItem")
            clsDbTarget.AddData("CoverID", 85)
            clsDbTarget.AddData("Name", "消費税率")
            clsDbTarget.AddData("Word1", "消費税率")
            clsDbTarget.AddData("Word2", "消費税率")
            clsDbTarget.AddData("Word3", "消費税率")
            clsDbTarget.AddData("Word4", "消費税率")
            clsDbTarget.AddData("Word5", "消費税率")
            clsDbTarget.AddData("Word6", "消費税率")
            clsDbTarget.AddData("WordT1", "消費税率")
            clsDbTarget.AddData("WordT2", "消費税率")
            clsDbTarget.AddData("WordT3", "消費税率")
            clsDbTarget.AddData("WordT4", "消費税率")
            clsDbTarget.AddData("WordT5", "消費税率")
            clsDbTarget.AddData("WordT6", "消費税率")
            clsDbTarget.AddData("NameIsTitle", 0)
            clsDbTarget.AddData("EditableTitle", -1)
            clsDbTarget.AddData("EditableLines", 0)
            clsDbTarget.AddData("Type", 0)
            clsDbTarget.AddData("Lines", 1)
            clsDbTarget.AddData("CoverOrder", 33)
            clsDbTarget.AddData("NoValue", 0)
            clsDbTarget.AddData("ValueList", "")

            clsDbTarget.AddUpdate()
        End If

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    '''     ユーザー設定の表紙印刷項目コンバート
    ''' </summary>
    ''' <param name="sSourcePath">旧データパス</param>
    ''' <param name="sTargetPath">新データパス</param>
    Private Sub OldToNewUserCover(ByVal sSourcePath As String, ByVal sTargetPath As String)
        ' Opens its own handles and, like the main routes, closes them and rethrows on failure.
        Dim clsDb As New ClassHandleDatabase
        Dim clsDbNew As New ClassHandleDatabase
        Dim sSourcePath2, sTargetPath2, sFileName As String

        On Error GoTo Err_Renamed

        ' The parameters are overwritten: both paths are rebuilt from the SourcePath and
        ' TargetPath properties.
        sSourcePath2 = AddYenMark(System.IO.Path.GetDirectoryName(SourcePath))
        sFileName = System.IO.Path.GetFileName(SourcePath)
        ' Replace changes every "LpCover" in the file name, so "LpCover.mdb" becomes
        ' "LpCoverUser.mdb"; a name without it stays unchanged.
        sFileName = Replace(sFileName, "LpCover", "LpCoverUser")
        sSourcePath = sSourcePath2 & sFileName

        sTargetPath2 = AddYenMark(System.IO.Path.GetDirectoryName(TargetPath))
        sFileName = System.IO.Path.GetFileName(TargetPath)
        sFileName = Replace(sFileName, "LpCover", "LpCoverUser")
        sTargetPath = sTargetPath2 & sFileName

        ' Either user file missing ends the step with no copy and no error.
        If System.IO.File.Exists(sSourcePath) = False Then Exit Sub
        If System.IO.File.Exists(sTargetPath) = False Then Exit Sub

        clsDb.ConnectionPath = sSourcePath
        clsDb.ConnectionOpen()

        clsDbNew.ConnectionPath = sTargetPath
        clsDbNew.ConnectionOpen()

        ' Reads the SourceYear field, so it follows the year set on the object, not anything
        ' passed in.
        Select Case mnSourceYear
            Case Is <= 2021
                '印刷テーブルコピー
                '2022 item39追加によるズレによりpattern13以降はコピーしない→削除するupdate
                Call CopyTable(clsDb, clsDbNew, "印刷", "Ptn1<13", "")
            Case Else
                Call CopyTable(clsDb, clsDbNew, "印刷", "", "")
        End Select
        If clsDbNew.GetLastErrNumber <> 0 Then Err.Raise(clsDbNew.GetLastErrNumber, , clsDbNew.GetLastErrDescription)

        Call clsDb.ConnectionClose()
        Call clsDb.ConnectionDispose()
        Call clsDbNew.ConnectionClose()
        Call clsDbNew.ConnectionDispose()
        Exit Sub

Err_Renamed:
        Dim exErr As Exception = Err.GetException()
        If Not clsDb Is Nothing Then
            Call clsDb.ConnectionClose()
            Call clsDb.ConnectionDispose()
        End If
        If Not clsDbNew Is Nothing Then
            Call clsDbNew.ConnectionClose()
            Call clsDbNew.ConnectionDispose()
        End If
        ' Progress is forced to the end here too before rethrowing to OldToNewFrom2008's handler.
        Call ShowPercent(100)
        Throw exErr
    End Sub

    ''' <summary>
    ''' 一部内容欄の種別ワードラップ設定がされている箇所を抽出している。
    ''' 改行コードがあるものは問題がないが、無いものはワードラップがされていないことがあるため
    ''' ワードラップがされないものにConvert時に改行を加える。
    ''' </summary>
    Private Sub CheckCoverWordWrap(ByRef clsDbTarget As ClassHandleDatabase)
        ' An error inside CheckCoverWordWrap2 returns here and resumes at the next statement, so
        ' the failing row is skipped and the loop goes on with the next one.
        On Error Resume Next

        Dim sSQL As String = ""
        sSQL = "SELECT * FROM 印刷"
        ' With the query limited to 種別=99, every row reaches the Is < 100 branch below.
        sSQL &= " WHERE [種別]=99"
        sSQL &= " ORDER BY Ptn1,Ptn2,Ptn3"
        Dim sError As String = ""

        Using dt As DataTable = clsDbTarget.DataTable(sSQL)
            For i As Integer = 0 To dt.Rows.Count - 1
                ' 0, 97 and 98 are left alone; other values below 900 are checked.
                Select Case ThatsNullNum(dt.Rows(i).Item("種別"))
                    Case 0, 97, 98
                        'なにもしない
                    Case Is < 100
                        Call CheckCoverWordWrap2(clsDbTarget, dt.Rows(i), sError)
                    Case Is <= 899
                        Call CheckCoverWordWrap2(clsDbTarget, dt.Rows(i), sError)
                End Select
            Next
            dt.Dispose()
        End Using

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 一部内容欄の種別ワードラップ設定がされている箇所を抽出している。
    ''' 改行コードがあるものは問題がないが、無いものはワードラップがされていないことがあるため
    ''' ワードラップがされないものにConvert時に改行を加える。
    ''' ※１レコード品
    ''' </summary>
    Private Sub CheckCoverWordWrap2(ByRef clsDbTarget As ClassHandleDatabase, ByRef dr As DataRow, ByRef sError As String)
        ' Both factors are 1, so font sizes and positions are used as stored.
        Const nIrumeX As Double = 1
        Const nIrumeY As Double = 1
        Dim nLeft As Double
        Dim nRight As Double
        Dim nTop As Double
        Dim nBottom As Double
        Dim lWidth As Double
        Dim lHeight As Double

        ' Rows with no text are never changed.
        Dim sTemp As String = ThatsNull(dr.Item("Data"))
        If sTemp.Length = 0 Then
            Exit Sub
        End If
        ' The line-break count before rewrapping; a change after CheckWordWrap is what triggers
        ' the update.
        Dim nCr As Integer = CountCr(sTemp)

        Dim sFontName As String = "ＭＳ 明朝"
        If ThatsNull(dr.Item("Font")).Length > 0 Then sFontName = ThatsNull(dr.Item("Font"))

        ' Falls back to the size already on doc.Style when the row has no positive size.
        Dim sFontSize As Single = doc.Style.FontSize
        If ThatsNullNum(dr.Item("FontSize")) > 0 Then
            sFontSize = CDbl(ThatsNullNum(dr.Item("FontSize"))) * nIrumeX
        End If

        ' The style must be set before measuring, because CheckWordWrap measures against
        ' doc.Style.Font.
        Call SetDocStyleFont(sFontName, sFontSize, CBool(ThatsNullNum(dr.Item("太字"))),
                             CBool(ThatsNullNum(dr.Item("斜体"))), False, False)
        doc.Style.TextColor =
            System.Drawing.ColorTranslator.FromOle(ThatsNullInt(dr.Item("色")))
        doc.Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Top

        ' 位置 0 and 3 both align left; only centred text (2) measures trailing spaces.
        Select Case ThatsNullInt(dr.Item("位置"))
            Case 0
                doc.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
                doc.Style.MeasureTrailingSpaces = False
            Case 1
                doc.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
                doc.Style.MeasureTrailingSpaces = False
            Case 2
                doc.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
                doc.Style.MeasureTrailingSpaces = True
            Case 3
                doc.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
                doc.Style.MeasureTrailingSpaces = False
        End Select

        'インチ変換する
        nLeft = CDbl(ThatsNullNum(dr.Item("X1"))) / doc.ConvertUnit(1,
                                                                    C1.C1Preview.UnitTypeEnum.Twip) * nIrumeY
        nRight = CDbl(ThatsNullNum(dr.Item("X2"))) / doc.ConvertUnit(1,
                                                                     C1.C1Preview.UnitTypeEnum.Twip) * nIrumeY
        nTop = CDbl(ThatsNullNum(dr.Item("Y1"))) / doc.ConvertUnit(1,
                                                                   C1.C1Preview.UnitTypeEnum.Twip) * nIrumeY
        nBottom = CDbl(ThatsNullNum(dr.Item("Y2"))) / doc.ConvertUnit(1,
                                                                      C1.C1Preview.UnitTypeEnum.Twip) * nIrumeY

        ' The width and height limits are X2 and Y2 themselves; X1 and Y1 do not enter them.
        lWidth = nRight
        lHeight = nBottom

        ' Rows already at 位置 3 are not rewrapped, so their count cannot change.
        Select Case ThatsNullInt(dr.Item("位置"))
            Case 0, 1, 2
                sTemp = CheckWordWrap(sTemp, lWidth, lHeight)
            Case 3
                'なにもしない
        End Select

        '変換前と変化があったものはDB更新
        'もともと、ワードラップなしという想定で作成されているから力技
        If nCr <> CountCr(sTemp) Then
            ' InvariantCulture keeps a '.' decimal separator in the SQL whatever the machine's
            ' locale.
            Dim inv As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
            Dim sql As String = "UPDATE 印刷 SET 位置=3 "
            ' The row is found by its pattern keys, 種別 and three coordinates, since no single key
            ' is read from it.
            sql &= "WHERE " &
                   "Ptn1=" & ThatsNullNum(dr.Item("Ptn1")).ToString(inv) &
                   " AND Ptn2=" & ThatsNullNum(dr.Item("Ptn2")).ToString(inv) &
                   " AND Ptn3=" & ThatsNullNum(dr.Item("Ptn3")).ToString(inv) &
                   " AND 種別=" & ThatsNullNum(dr.Item("種別")).ToString(inv) &
                   " AND x1=" & ThatsNullNum(dr.Item("x1")).ToString(inv) &
                   " AND y1=" & ThatsNullNum(dr.Item("y1")).ToString(inv) &
                   " AND x2=" & ThatsNullNum(dr.Item("x2")).ToString(inv)

            clsDbTarget.Execute(sql)
        End If

    End Sub

    '改行数を返す
    Private Function CountCr(ByVal s As String) As Integer
        Dim n As Integer
        Dim pos As Integer = s.IndexOf(vbCr)
        Do While pos > -1
            n += 1
            ' Searching from pos + 1 moves past the break just found, so the loop ends.
            pos = s.IndexOf(vbCr, pos + 1)
        Loop
        Return n
    End Function


    ''' <summary>
    ''' Replaces doc.Style.Font; an empty name or zero size keeps the current font's value, and the
    ''' unit always comes from the current font.
    ''' </summary>
    Private Sub SetDocStyleFont(Optional sFontName As String = "",
                                Optional wFontSize As Single = 0,
                                Optional bBold As Boolean = False,
                                Optional bItalic As Boolean = False,
                                Optional bUnderline As Boolean = False,
                                Optional bStrikeout As Boolean = False)
        On Error Resume Next
        If sFontName = "" Then sFontName = doc.Style.Font.Name
        If wFontSize = 0 Then wFontSize = doc.Style.Font.Size

        ' Flags are OR-ed, so bold and italic together give Bold Or Italic.
        Dim style As FontStyle = FontStyle.Regular
        If bBold = True Then style = style Or FontStyle.Bold
        If bItalic = True Then style = style Or FontStyle.Italic
        If bUnderline = True Then style = style Or FontStyle.Underline
        If bStrikeout = True Then style = style Or FontStyle.Strikeout

        ' The gdiCharSet argument is 128 for the two named fonts and 1 for all others.
        Select Case sFontName
            Case "ＭＳ 明朝", "ＭＳ ゴシック"
                doc.Style.Font =
                    New Font(sFontName, wFontSize, style, doc.Style.Font.Unit,
                             CType(128, Byte))
            Case Else
                doc.Style.Font =
                    New Font(sFontName, wFontSize, style, doc.Style.Font.Unit,
                             CType(1, Byte))
        End Select
        ' A font that cannot be built is skipped, leaving the previous style font in place.
        If Err.Number > 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds sText line by line so that no line is wider than lWidth, and returns the result;
    ''' sText itself is not changed.
    ''' </summary>
    Private Function CheckWordWrap(ByRef sText As String, lWidth As Double, lHeight As Double) As String
        On Error Resume Next

        Dim i As Integer
        Dim sWork As String
        Dim dW As Double
        Dim lHeightPlus As Double
        Dim sWork2 As String = ""
        Dim sWork3 As String = ""
        Dim nLen As Integer = Len(sText)

        ' Walks the text one character at a time; dW is the height of that character and is added
        ' only when a wrap happens.
        For i = 1 To nLen
            sWork = Mid$(sText, i, 1)
            dW = GetTextHeightPrinter(sWork)

            ' An existing CR closes the current line with vbCrLf, so CR and CRLF both come out as
            ' CRLF and the count of vbCr is kept.
            If sWork = vbCr Then
                sWork2 = sWork2 & sWork3 & vbCrLf
                sWork3 = ""
            ElseIf sWork = vbLf Then

            ElseIf GetTextWidthPrinter(sWork3 & sWork, 1) <= lWidth Then
                sWork3 = sWork3 & sWork
            Else
                ' Only wrapped lines add height; lines ended by an existing CR do not.
                lHeightPlus = lHeightPlus + dW
                sWork2 = sWork2 & sWork3 & vbCrLf
                sWork3 = sWork
            End If

            ' A zero height means no limit; otherwise the text is cut once wrapped lines exceed
            ' lHeight, keeping the character that caused the last wrap and dropping the rest.
            If lHeightPlus > lHeight AndAlso lHeight > 0 Then Exit For
        Next i

        ' Completed lines plus the unfinished last line.
        CheckWordWrap = sWork2 & sWork3

        If Err.Number Then
            Err.Clear()
        End If
    End Function

    Private Function GetTextWidthPrinter(ByVal s As String) As Double
        ' The one-argument overload applies a factor of 1.02.
        Return GetTextWidthPrinter(s, 1.02)
    End Function

    Private Function GetTextWidthPrinter(ByVal s As String, ByVal wHoseiWidth As Double) As Double
        On Error Resume Next
        ' A factor outside 0.9–1.1 is reset to 1.
        If wHoseiWidth < 0.9 OrElse wHoseiWidth > 1.1 Then wHoseiWidth = 1
        s = ThatsNull(s)
        If s.Length = 0 Then
            GetTextWidthPrinter = 0
            Exit Function
        End If

        ' Asc reads only the first character, so any string starting with CR or LF measures as 0.
        Select Case Asc(s)
            Case 13, 10
                GetTextWidthPrinter = 0
            Case Else
                ' GetTextCorrectWidth's result is divided by 96; a zero result sends the
                ' measurement to GetTextWidthPrinter2 instead.
                GetTextWidthPrinter = GetTextCorrectWidth(s, doc.Style.Font) / 96
                If GetTextWidthPrinter = 0 Then
                    GetTextWidthPrinter = GetTextWidthPrinter2(s, wHoseiWidth)
                End If
                GetTextWidthPrinter *= wHoseiWidth
        End Select
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' MeasureStringを利用せず計測
    ''' </summary>
    ''' <param name="s">文字</param>
    ''' <param name="wHoseiWidth">調整値</param>
    Private Function GetTextWidthPrinter2(ByVal s As String, ByVal wHoseiWidth As Double) As Double
        ' The same guards as GetTextWidthPrinter: factor clamped, empty text and a leading CR or
        ' LF give 0.
        On Error Resume Next
        If wHoseiWidth < 0.9 OrElse wHoseiWidth > 1.1 Then wHoseiWidth = 1
        s = ThatsNull(s)
        If s.Length = 0 Then
            GetTextWidthPrinter2 = 0
            Exit Function
        End If

        Select Case Asc(s)
            Case 13, 10
                GetTextWidthPrinter2 = 0
            Case Else
                Select Case doc.Style.FontName
                    Case "ＭＳ 明朝", "ＭＳ ゴシック"
                        '２分のワンポイントの横で全角２文字
                        Dim l As Double = CDbl(doc.Style.Font.SizeInPoints /
                                               doc.ConvertUnit(1,
                                                               C1.C1Preview.UnitTypeEnum.Point))

                        ' Half the size per Shift_JIS byte, so a full-width character counts two
                        ' halves; for 12 points and one unit = 72 points, "あA" is 3 bytes and
                        ' gives 0.25.
                        GetTextWidthPrinter2 = (l / 2) * System.Text.Encoding.GetEncoding("Shift_JIS").
                            GetBytes(s).Length

                    Case Else
                        'ほかのフォントは大体全角１文字 
                        Dim bSingleChar As Boolean
                        ' A trailing half- or full-width space gets "_" appended so the space is
                        ' counted; the width of "_" alone is subtracted afterwards.
                        If s.Substring(s.Length - 1, 1) = " " OrElse s.Substring(s.Length - 1, 1) = "　" Then
                            s &= "_"
                            bSingleChar = True
                        End If

                        Dim szMeasure As SizeF = pdfDoc.MeasureString(s, doc.Style.Font)
                        ' MeasureString's width is in points and is turned into document units.
                        GetTextWidthPrinter2 = szMeasure.Width /
                                               doc.ConvertUnit(1,
                                                               C1.C1Preview.UnitTypeEnum.Point)
                        If GetTextWidthPrinter2 > 0 AndAlso bSingleChar = True Then
                            Dim dSingleWidth As Double = pdfDoc.MeasureString("_",
                                doc.Style.Font).Width /
                                doc.ConvertUnit(1,
                                C1.C1Preview.UnitTypeEnum.Point)
                            GetTextWidthPrinter2 -= dSingleWidth
                        End If

                        ' Last fallback: measure through the document's direct graphics and scale
                        ' the width of "あ" by the ratio of the two measured widths.
                        If GetTextWidthPrinter2 = 0 Then
                            doc.RenderDirectGraphicsBegin(0, 0)

                            Dim szW1, szW2 As Double
                            Using gr As Graphics = doc.CurrentDirectGraphics
                                With gr
                                    szW1 = .MeasureString(s, doc.Style.Font,
                                                          New SizeF(1000, 1000),
                                                          New StringFormat _
                                                          (StringFormatFlags.
                                                           DisplayFormatControl), 0, 0).Width
                                    szW2 = .MeasureString("あ", doc.Style.Font).Width
                                    .Dispose()
                                End With
                            End Using

                            GetTextWidthPrinter2 = GetTextWidthPrinter("あ") * szW1 / szW2

                            ' Ends the direct graphics opened above; every Begin here is followed
                            ' by this End unless an error skips it.
                            doc.RenderDirectGraphicsEnd()
                        End If
                End Select
                GetTextWidthPrinter2 *= wHoseiWidth
        End Select
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Returns one line's height in document units, times the number of lines when s holds CR, plus
    ''' optional underline room.
    ''' </summary>
    Private Function GetTextHeightPrinter(ByVal s As String,
                                          Optional bUnderLine As Boolean = False) As Double
        On Error Resume Next
        If s = "" Then
            GetTextHeightPrinter = 0
            Exit Function
        End If

        Select Case Asc(s)
            Case 13, 10 'Chr10,13の文字位置の判定は、IndexOfで探します。
                GetTextHeightPrinter = 0
            Case Else
                ' Font.GetHeight gives the line spacing in pixels, turned into document units.
                GetTextHeightPrinter =
                    doc.Style.Font.
                    GetHeight() / doc.ConvertUnit(1,
                                                  C1.C1Preview.UnitTypeEnum.Pixel)

                If GetTextHeightPrinter = 0 Then
                    ' The graphics fallback is used only when the document is in start/end mode;
                    ' otherwise a zero height is returned as is.
                    If doc.IsStartEndDocMode = True Then
                        doc.RenderDirectGraphicsBegin(0, 0)
                        Dim szH1, szH2 As Double
                        Using gr As Graphics = doc.CurrentDirectGraphics
                            With gr
                                szH1 = .MeasureString(s, doc.Style.Font).Height
                                szH2 = .MeasureString("あ", doc.Style.Font).Height
                                .Dispose()
                            End With
                        End Using

                        GetTextHeightPrinter = GetTextHeightPrinter("あ") * szH1 / szH2

                        doc.RenderDirectGraphicsEnd()
                    End If
                End If

                ' The CR count plus one is the line count: "AB" & vbCr & "CD" has one CR, so the
                ' height doubles.
                If s.IndexOf(vbCr) > -1 Then
                    GetTextHeightPrinter *=
                        (s.Length - s.Replace(vbCr, "").Length) + 1
                End If

                ' Adds 20 twips per line for the underline, converted to document units.
                If bUnderLine = True Then
                    '多重行でのアンダーライン判定はまあいいでしょ・・・
                    If s.IndexOf(vbCr) = -1 Then
                        GetTextHeightPrinter +=
                            20 / doc.ConvertUnit(1,
                                                 C1.C1Preview.UnitTypeEnum.Twip)
                    Else
                        GetTextHeightPrinter +=
                            (20 / doc.ConvertUnit(1,
                                                  C1.C1Preview.UnitTypeEnum.Twip)) *
                            ((s.Length - s.Replace(vbCr, "").Length) + 1)
                    End If
                End If
        End Select
        If Err.Number Then
            Err.Clear()
        End If
    End Function

#End Region

End Class
