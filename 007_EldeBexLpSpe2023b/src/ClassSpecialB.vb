' Serves as the entry point a host application creates under a ProgId: it takes connections, file
' paths and data tables through its setters, and ShowForm then opens any databases still missing,
' reads the parent application's settings and picks one of three paths by the special code. Codes
' between 90000 and 100000 go to the plant estimate, codes starting with "P" go to the package
' form, and all others open the chain of special forms, replaying stored history if there is any.
' Every piece of state lives in module-level globals (the gclsDb* wrappers, gtOyaInfo, gtVariable,
' frmSpecials, gClsSpe), so setters have to be called before ShowForm, and calls share that state.
' ShowForm's Finally closes only the databases it opened itself, but it clears all four wrapper
' references.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
''' <summary>
''' The ProgId attribute sets the programmatic identifier used when this class is registered for
''' COM.
''' </summary>
<ProgId("clsSpe_NET.clsSpe")> _
Public Class ClassSpecialB
    '他のアプリケーション(LandCS2023c)用フォーム表示コード

#Region " 用意した公開イベント "
    '進行状況を常に表示します
    Public Event Progress(ByVal sender As Object, ByVal e As ProgressEventArgs)
    '=================================================
    'PURPOSE:進行状況を発生させるRaiseEventProgressをコードで発生
    'ARGUMENT:
    '   sSpeCode                IN      特殊コード
    '   sProgress               IN      進行状況を表示
    '=================================================
    Public Sub RaiseEventProgress(ByVal sSpeCode As String, ByVal sProgress As String)
        ' ShowForm raises this while finishing. Because it is Public, callers outside the class
        ' can raise it too, and handlers always receive this instance as the sender.
        Dim e As New ProgressEventArgs

        'このイベントにデータを挿入します
        e.SpeCode = sSpeCode
        e.Progress = sProgress

        'イベント発行
        RaiseEvent Progress(Me, e)
    End Sub

#End Region

    ''' <summary>
    ''' Reads seven fixed keys from the ValVariable section of LandSetting.xml in the application
    ''' folder into gtVariable, and replaces any earlier array. ShowForm calls it only in the
    ''' general branch and sets gtVariable to Nothing in its Finally, so the values last only for
    ''' one call.
    ''' </summary>
    Private Sub LoadValVariable()
        Const SEC_VAL As String = "ValVariable"
        Dim sPath As String
        sPath = My.Application.Info.DirectoryPath
        ' Adds a trailing separator so the file name joins correctly, for example "C:\App" becomes
        ' "C:\App\LandSetting.xml".
        If Right(sPath, 1) <> "\" Then sPath = sPath & "\"
        sPath = sPath & "LandSetting.xml"

        ' ReDim without Preserve creates indices 0 to 6 and discards the previous contents.
        ReDim gtVariable(6)
        gtVariable(0).Key = "算" : gtVariable(0).Item = GetXmlSettingStr(sPath, SEC_VAL, gtVariable(0).Key)
        gtVariable(1).Key = "式" : gtVariable(1).Item = GetXmlSettingStr(sPath, SEC_VAL, gtVariable(1).Key)
        gtVariable(2).Key = "円" : gtVariable(2).Item = GetXmlSettingStr(sPath, SEC_VAL, gtVariable(2).Key)
        gtVariable(3).Key = "数" : gtVariable(3).Item = GetXmlSettingStr(sPath, SEC_VAL, gtVariable(3).Key)
        gtVariable(4).Key = "数A" : gtVariable(4).Item = GetXmlSettingStr(sPath, SEC_VAL, gtVariable(4).Key)
        gtVariable(5).Key = "材" : gtVariable(5).Item = GetXmlSettingStr(sPath, SEC_VAL, gtVariable(5).Key)
        gtVariable(6).Key = "単" : gtVariable(6).Item = GetXmlSettingStr(sPath, SEC_VAL, gtVariable(6).Key)
    End Sub


    ''' <summary>
    ''' Returns the new valuation code, or "" when nothing was made, for example when the general
    ''' chain is cancelled. Neither Try has a Catch, so an exception reaches the caller after both
    ''' Finally blocks have run.
    ''' </summary>
    Public Function ShowForm(ByRef sSpeCode As String, ByRef sValCode As String, _
            ByVal frmParent As Form, ByVal sAutoCalcCondition As String, ByVal sBookCondition As String, _
            ByVal nSpecialCodeHosei As Integer, _
            ByVal sBeforeValCode As String, _
            ByVal sBookAutoCalcCondition As String) As String
        'sSpeCode               IN/OUT      特殊コード
        'sValCode               IN/OUT      積算コード
        'frmParent              IN          親のフォーム
        'sAutoCalcCondition     IN          自動積算の条件 閉じる時[,|空白][算数回数]=[基数]
        'sBookCondition         IN          帳票から印刷されるときの定型文の条件
        'nSpecialCodeHosei      IN          特殊コードの補正
        '                                   1=建設資材用  2=公共骨材総合単価用
        'sBeforeValCode         IN          変更前の積算コード（所掌外処理への対応）
        'sBookAutoCalcCondition IN          帳票用の自動計算条件か否か
        Dim nNodeCnt As Integer
        ' A single-element array passed to every ShowSpecialForm call; it is set to "" before the
        ' first call.
        Dim vText(0) As Object
        Dim vHistory() As String
        Dim sNewValCode As String = ""
        Dim sHistorySpe As String = ""
        ' Each flag records whether this call created that wrapper, so the Finally closes and
        ' disposes only those and leaves wrappers the host supplied open.
        Dim bCriDbOpen As Boolean, bValDbOpen As Boolean, bSetDbOpen As Boolean, bWorkDbOpen As Boolean

        '既に開かれている場合はこちらも開く
        If gclsDbCri Is Nothing AndAlso gsDbCriPath.Length > 0 Then
            gclsDbCri = New ClassHandleDatabase
            gclsDbCri.ConnectionPath = gsDbCriPath
            bCriDbOpen = True
        End If

        If gclsDbVal Is Nothing AndAlso gsDbValPath.Length > 0 Then
            gclsDbVal = New ClassHandleDatabase
            gclsDbVal.ConnectionPath = gsDbValPath
            bValDbOpen = True
        End If

        If gclsDbSet Is Nothing AndAlso gsDbSetPath.Length > 0 Then
            gclsDbSet = New ClassHandleDatabase
            gclsDbSet.ConnectionPath = gsDbSetPath
            bSetDbOpen = True
        End If

        If gclsDbWork Is Nothing AndAlso gsDbWorkPath.Length > 0 Then
            gclsDbWork = New ClassHandleDatabase
            gclsDbWork.ConnectionPath = gsDbWorkPath
            bWorkDbOpen = True
        End If

        Try
        ' GetParentInfo queries gclsDbSet and gclsDbCri, so it must run after the wrappers above
        ' exist.
        GetParentInfo()

        '１．使用単価を初期化
        InitCriCodeRange()

        '２．条件付き書式の色を初期化
        InitColor()

        '文字列の分割文字を設定
        gsSep = Chr(1)

        '所掌外処理への対応
        gsBeforeValCode = sBeforeValCode

        gfrmParent = frmParent

        gnPriceFieldCnt = 0

        ' Both bounds are exclusive, so whole codes 90001 to 99999 take this branch and 90000
        ' falls through to the checks that follow.
        If (ThatsNullNum(sSpeCode, 0) > 90000) And (ThatsNullNum(sSpeCode, 0) < 100000) Then
            '090000～随意見積

            If sAutoCalcCondition.Length = 0 Then

                '公算見積の初期設定を行う
                Using frmPlant As New FormPlantCalc
                    ' The plant form is shown only when no auto-calc condition was passed; it may
                    ' fill in the condition, which is read back afterwards.
                    frmPlant.ValCode = sValCode
                    frmPlant.SpeCode = sSpeCode
                    frmPlant.AutoCalcCondition = sAutoCalcCondition
                    sNewValCode = frmPlant.ShowForm(frmParent)
                    sAutoCalcCondition = frmPlant.AutoCalcCondition
                End Using

            End If

            ' If the form returned "" or was skipped, MakePlantValData builds the result from the
            ' codes and the condition.
            If sNewValCode = "" Then

                '公算見積の表示処理
                sNewValCode = MakePlantValData(sValCode, sSpeCode, sAutoCalcCondition)

            End If

        ElseIf sSpeCode.Substring(0, 1) = "P" Then   '港湾工事費用計算用定型
            Using frmPackageSpe As New FormPackageSpe

                sNewValCode = frmPackageSpe.ShowForm(frmParent, sSpeCode, sValCode, sBookCondition, nSpecialCodeHosei)
            End Using


        Else
            Try
                '項目を配列に格納...
                '１．旧履歴を取得する...
                gsProcName = "clsSpe.ShowForm (履歴を取得中)"

                vText(0) = ""

                ' These globals persist between calls, so each one is reset before a new chain is
                ' built. Clearing gsMakeInfo also discards any value the host set through MakeInfo
                ' before this call.
                gnHarborLevel = 0       '複合単価の格納Noを制御し、レベル毎に単価が変えれるようにする

                gbOnceInfo2 = False
                gsSpeCodeOya = sSpeCode

                gsMakeInfo = ""

                ReDim gtVariable(0)

                ' Publishes this instance through a global; ShowForm never sets it back to
                ' Nothing.
                gClsSpe = Me
                gfrmParent = frmParent
                ' Both conditions are kept globally as well as passed on, because the dispatch
                ' below tests the local copies.
                gsAutoCalcCondition = sAutoCalcCondition        '公技研積算用自動計算条件
                gsBookAutoCalcCondition = sBookAutoCalcCondition    '帳票用自動計算条件

                'select が searchorder と同じ順番かつ
                'プロパティ順番の参照がやりやすくなる為　順番を固定
                '使わなくても指定しておく。
                SetPropertyOrder()

                LoadValVariable()

                ' A code of 120 or more characters is looked up by exact Code, and OyaYear from
                ' GetParentInfo decides the table: 2002 uses SpeHistory in the val database, any
                ' other year uses _SpeHistory in the work database. A shorter code fetches the
                ' history stored for the special code among rows whose Code is 17 characters long.
                ' Single quotes are doubled so the value stays inside the SQL literal.
                If Len(sValCode) >= 120 Then
                    Select Case gtOyaInfo.OyaYear
                        Case 2002
                            sHistorySpe = gclsDbVal.ExecuteScalarString("SELECT TOP 1 History FROM SpeHistory WHERE Code='" & Replace(sValCode, "'", "''") & "';")
                        Case Else
                            sHistorySpe = gclsDbWork.ExecuteScalarString("SELECT TOP 1 History FROM _SpeHistory WHERE Code='" & Replace(sValCode, "'", "''") & "';")
                    End Select
                Else
                    sHistorySpe = gclsDbVal.ExecuteScalarString("SELECT TOP 1 History FROM SpeHistory WHERE Special='" & Replace(sSpeCode, "'", "''") & "' AND LEN(Code)=17;")
                End If

                '３．フォームを表示.............
                '通常のケース
                gsProcName = "clsSpe.ShowForm (フォームを表示中...)"
                ' The first matching case wins: with no history and no conditions the chain opens
                ' interactively, the auto-calc condition takes priority over the book condition,
                ' and only when both are empty is stored history replayed.
                If sHistorySpe = "" And sAutoCalcCondition = "" And (sBookAutoCalcCondition = "") Then
                    '通常........
                    ShowSpecialForm(sSpeCode, sValCode, "", "", vText, True, True, sBookCondition)
                ElseIf sAutoCalcCondition <> "" Then
                    'clsPlant連携用の自動計算
                    ShowSpecialForm(sSpeCode, sValCode, "", "", vText, False, True, sBookCondition)

                ElseIf sBookAutoCalcCondition <> "" Then
                    ShowSpecialForm(sSpeCode, sValCode, "", "", vText, False, True, sBookCondition, sBookAutoCalcCondition)

                Else
                    '定型――計算器タイプの設計代価用
                    vHistory = Split(sHistorySpe, gsSep & "-01")
                    ' Splitting "A" & Chr(1) & "-01B" on Chr(1) & "-01" gives "A" and "B". Split
                    ' drops the delimiter, so every piece after the first gets "-01" put back and
                    ' loses only the Chr(1).
                    For nNodeCnt = 0 To UBound(vHistory)

                        If nNodeCnt = 0 Then
                            ' Only the first piece carries the special and valuation codes; the
                            ' pieces after it are passed with empty codes.
                            ShowSpecialForm(sSpeCode, sValCode, "", vHistory(nNodeCnt), vText, False, False, sBookCondition)

                        Else
                            vHistory(nNodeCnt) = "-01" & vHistory(nNodeCnt)
                            ShowSpecialForm("", "", "", vHistory(nNodeCnt), vText, False, False, sBookCondition)

                        End If

                    Next nNodeCnt

                    ' In this replay path the buttons are refreshed, and the root form is shown
                    ' modally from here.
                    RefreshAllButton()

                    ' Cancel is allowed only for the shorter codes, the ones whose history was
                    ' looked up by special code.
                    frmSpecials(1).ButtonCancel.Enabled = (Len(sValCode) < 120)

                    ' The result is preset to -2, so if the dialog leaves it unchanged, the check
                    ' after it treats the chain as cancelled.
                    frmSpecials(1).gnResult = -2

                    frmSpecials(1).ShowDialog()

                End If

                ' The wait cursor stays until the outer Finally puts back the default.
                Cursor.Current = Cursors.WaitCursor
                '４．代価表を作成....
                gsProcName = "clsSpe.ShowForm (代価表を作成中...)"
                ' On -2 nothing is output, and sNewValCode keeps "".
                If frmSpecials(1).gnResult = -2 Then
                    'ESCキーを押された時...
                Else

                    '開いている画面を全部チェックする
                    For nNodeCnt = gnSpeCount To 1 Step -1

                        ' Walks from the last opened form down to the root and processes only
                        ' forms whose result is 0. History is written only if the root form also
                        ' ended with 0.
                        If frmSpecials(nNodeCnt).gnResult = 0 Then
                            frmSpecials(nNodeCnt).UpdateGridPrice()

                            If frmSpecials(nNodeCnt).gbMakeVals Then    '代価表を作る場合

                                frmSpecials(nNodeCnt).G_ValOutput()

                            End If

                            '特殊代価使用履歴をSpeHistoryに保存
                            If frmSpecials(nNodeCnt).gbMakeVals And (frmSpecials(1).gnResult = 0) Then

                                frmSpecials(nNodeCnt).OutputHistoryVal() '2004/12/27 追加

                                If gbStaffMode Then
                                    ' Work history is written only in staff mode for years from
                                    ' 2003 on, the same years whose history lookup above reads
                                    ' _SpeHistory from the work database.
                                    If gtOyaInfo.OyaYear >= 2003 Then
                                        frmSpecials(nNodeCnt).OutputHistoryWork()
                                    End If
                                End If

                            End If
                        End If

                    Next nNodeCnt

                    ' The chain's result comes from the root form alone.
                    sNewValCode = frmSpecials(1).gsNewValCode

                End If

            Finally
                ' Runs even when the chain throws, so forms are closed and gtVariable is cleared
                ' before the exception leaves the method.
                RaiseEventProgress(sSpeCode, "終了しています...")
                'フォームを閉じる...
                CloseSpeForm()        'すべての特殊フォームを閉じる

                gtVariable = Nothing

            End Try

        End If

        Finally
        ' Only wrappers created by this call are closed here.
        If bCriDbOpen Then
            gclsDbCri.ConnectionClose("", True)
            gclsDbCri.ConnectionDispose()
        End If
        ' The reference is cleared whoever created it, but the path kept in gsDbCriPath lets a
        ' later call build a new wrapper.
        gclsDbCri = Nothing

        If bValDbOpen Then
            gclsDbVal.ConnectionClose("", True)
            gclsDbVal.ConnectionDispose()
        End If
        gclsDbVal = Nothing

        If bSetDbOpen Then
            gclsDbSet.ConnectionClose("", True)
            gclsDbSet.ConnectionDispose()
        End If
        gclsDbSet = Nothing

        If bWorkDbOpen Then
            gclsDbWork.ConnectionClose("", True)
            gclsDbWork.ConnectionDispose()
        End If
        gclsDbWork = Nothing

        If gclsInfo IsNot Nothing Then
            'gclsInfoは最後にアンロードしておく必要あり　2009.7.23
            gclsInfo.UnloadForm()
            gclsInfo = Nothing
        End If
        If gclsInfoBeforeVal IsNot Nothing Then
            gclsInfoBeforeVal.UnloadForm()
            gclsInfoBeforeVal = Nothing
        End If

        ' マウスポインタを元に戻す............
        Cursor.Current = Cursors.Default
        End Try

        ' Resets the legacy Err object, so a normal return leaves no stale error number for the
        ' caller.
        If Err.Number <> 0 Then Err.Clear()

        Return sNewValCode

    End Function

    ''' <summary>
    ''' 代価表を作成するための頭情報を作成
    ''' </summary>
    ''' <param name="sSpeCode">頭特殊コード</param>
    ''' <param name="sValCode">頭特殊コードが使用されている代価表の積算コード</param>
    ''' <remarks>LandCSを介した特殊値を参照する項目の表示のため</remarks>
    ''' <history>
    ''' 2017.05.02 下請業者特殊対応
    ''' </history>
    Public Sub MakeDefaultHistory(ByVal sSpeCode As String, ByVal sValCode As String)
        ' Sets only the globals the forms need, then hands the work to each form that is already
        ' open.
        gsSep = Chr(1)

        gsSpeCodeOya = sSpeCode
        gClsSpe = Me

        'frmSpecialsの頭から、特殊コード、積算コードが一致する場合、
        'MakeDefaultHistoryを実行し、gsMakeInfoのみ作成する
        For nNodeCnt As Integer = 1 To gnSpeCount
            ' Both codes must match; every matching form is called, and if no forms are open
            ' nothing happens.
            If frmSpecials(nNodeCnt).gsSpeCode = sSpeCode And frmSpecials(nNodeCnt).gsValCode = sValCode Then
                frmSpecials(nNodeCnt).MakeDefaultHistory(sSpeCode, sValCode)
            End If
        Next

        ' gClsSpe points at this instance only while the loop runs.
        gClsSpe = Nothing
    End Sub

#Region "PROPERTY"

    ''' <summary>
    ''' Wraps a connection supplied by the host, creating the wrapper if needed, and records its
    ''' path. Because the wrapper already exists when ShowForm starts, ShowForm does not close it;
    ''' it only clears the reference, and the saved path lets the next call rebuild one.
    ''' </summary>
    Public Sub SetDbLpVal(ByVal Value As OleDbConnection)
        If gclsDbVal Is Nothing Then
            gclsDbVal = New ClassHandleDatabase
        End If
        gclsDbVal.SetCon(Value)
        gsDbValPath = gclsDbVal.ConnectionPath
    End Sub

    Public Sub SetDbLpCri(ByRef Value As OleDbConnection)
        If gclsDbCri Is Nothing Then
            gclsDbCri = New ClassHandleDatabase
        End If
        gclsDbCri.SetCon(Value)
        gsDbCriPath = gclsDbCri.ConnectionPath
    End Sub

    Public Sub SetDbLpSet(ByRef Value As OleDbConnection)
        If gclsDbSet Is Nothing Then
            gclsDbSet = New ClassHandleDatabase
        End If
        gclsDbSet.SetCon(Value)
        gsDbSetPath = gclsDbSet.ConnectionPath
    End Sub

    Public Sub SetDbLpWork(ByRef Value As OleDbConnection)
        If gclsDbWork Is Nothing Then
            gclsDbWork = New ClassHandleDatabase
        End If
        gclsDbWork.SetCon(Value)
        gsDbWorkPath = gclsDbWork.ConnectionPath
    End Sub


    ''' <summary>
    ''' LpValデータベースファイルのパスをLandCSに伝える
    ''' </summary>

    Public WriteOnly Property LpValPath() As String
        Set(ByVal Value As String)
            ' ShowForm uses these paths only when no wrapper exists yet.
            gsDbValPath = Value
        End Set
    End Property

    ''' <summary>
    ''' LpCriデータベースファイルのパスをLandCSに伝える
    ''' </summary>
    Public WriteOnly Property LpCriPath() As String
        Set(ByVal Value As String)
            gsDbCriPath = Value
        End Set
    End Property

    ''' <summary>
    ''' LpSetデータベースファイルのパスをLandCSに伝える
    ''' </summary>
    Public WriteOnly Property LpSetPath() As String
        Set(ByVal Value As String)
            gsDbSetPath = Value
        End Set
    End Property

    ''' <summary>
    ''' LpWorkデータベースのパスをLandCSに伝える
    ''' </summary>
    Public WriteOnly Property LpWorkPath() As String
        Set(ByVal Value As String)
            gsDbWorkPath = Value
        End Set
    End Property


    ''' <summary>
    ''' 使用積算資料のデータテーブルの取得・設定
    ''' </summary>

    Public Property DataTableUsedCri() As DataTable
        Get
            ' Returns the shared global table itself, not a copy, so changes the caller makes are
            ' seen by this code.
            Return gdtUsedCri
        End Get
        Set(ByVal Value As DataTable)
            gdtUsedCri = Value
        End Set
    End Property

    ''' <summary>
    ''' 積算コードのデータテーブルの取得・設定
    ''' </summary>

    Public Property DataTableValCode() As DataTable
        Get
            Return gdtValCode
        End Get
        Set(ByVal Value As DataTable)
            gdtValCode = Value
        End Set
    End Property

    ''' <summary>
    ''' 積算保存データテーブルの取得・設定
    ''' </summary>

    Public Property DataTableValSave() As DataTable
        Get
            Return gdtValSave
        End Get
        Set(ByVal Value As DataTable)
            gdtValSave = Value
        End Set
    End Property

    ''' <summary>
    ''' 作業環境データテーブルの設定
    ''' </summary>

    Public WriteOnly Property DataTableWorkSetting() As DataTable
        Set(ByVal Value As DataTable)
            ' Write-only; the table is read elsewhere through the global.
            gdtWorkSetting = Value
        End Set
    End Property

    ''' <summary>
    ''' StaffMode 作業環境かどうか
    ''' </summary>

    Public Property StaffMode() As Boolean
        Get
            ' ShowForm reads this to decide whether to write work history.
            Return gbStaffMode
        End Get
        Set(ByVal Value As Boolean)
            '特殊代価が作業環境かどうか
            gbStaffMode = Value
        End Set
    End Property

    ''' <summary>
    ''' MakeInfo 台帳
    ''' </summary>

    Public Property MakeInfo() As String
        Get
            ' Read this after ShowForm to get the value it built; the general branch resets it at
            ' the start of each call.
            Return gsMakeInfo
        End Get
        Set(ByVal Value As String)
            '新規作成開始時に一度だけ設定するのみとする
            gsMakeInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' バージョンを取得
    ''' </summary>

    Public ReadOnly Property Version() As String
        Get
            Return My.Application.Info.Version.Major & "." & _
                My.Application.Info.Version.Minor & "." & _
                My.Application.Info.Version.Revision
        End Get
    End Property

#End Region


    ''' <summary>
    ''' gtOyaInfo情報をLpSetから取得
    ''' </summary>
    ''' <remarks>2012.12.03 ただし、gtOyaInfoを返さないclsSpeには別に宣言の必要がある</remarks>
    Private Sub GetParentInfo()
        ' Starts from defaults (year 2002, version 10000) and overwrites them from Environ rows 60
        ' and 61 in the settings database. Because of On Error Resume Next, a failing statement is
        ' skipped and the earlier value stays.
        Dim sSql As String
        Dim vSplit() As String
        On Error Resume Next

        gtOyaInfo.OyaApp = geOyaApp.eOyaZouen               '必ず設定する
        gtOyaInfo.OyaYear = 2002                            '初期は2002年
        gtOyaInfo.OyaVersion = 10000                        '1.0

        sSql = "SELECT TOP 1 SetName FROM Environ WHERE [ID]=60;"
        Using dT As DataTable = gclsDbSet.DataTable(sSql)
            If dT IsNot Nothing AndAlso dT.Rows.Count > 0 Then
                If Not IsDBNull(dT.Rows(0)("SetName")) Then
                    gtOyaInfo.OyaApp = CInt(ThatsNull(dT.Rows(0)("SetName")))
                End If
            End If
        End Using

        sSql = "SELECT TOP 1 SetName FROM Environ WHERE [ID]=61;"
        Using dT As DataTable = gclsDbSet.DataTable(sSql)      'v3.6 親アプリのバージョンを取得
            If dT IsNot Nothing AndAlso dT.Rows.Count > 0 Then
                ' A non-zero length counts as True. The value must split into exactly four
                ' comma-separated parts, or the defaults are kept.
                If Len(dT.Rows(0)("SetName")) Then
                    vSplit = Split(dT.Rows(0)("SetName"), ",")     '年月,日,No
                    If UBound(vSplit) = 3 Then
                        gtOyaInfo.OyaYear = CInt(Trim(vSplit(0)))           '年月
                        ' For "2003,1,2,3" the year becomes 2003 and the version 1*10000 + 2*100 +
                        ' 3 = 10203.
                        gtOyaInfo.OyaVersion = CInt(Trim(vSplit(1)) * CDbl(10000) + Trim(vSplit(2)) * CDbl(100) + Trim(vSplit(3))) '日.No
                    End If
                End If
            End If
        End Using
        '親アプリで設定
        gbCriExistExterior = (gclsDbCri.ExecuteScalarInteger("SELECT COUNT(StrtCode) AS CNT FROM Cri_Ind WHERE LEFT(StrtCode,3)='995';") > 0)  '社内単価があるか否か

        'Cri_KBは一般見積の為　存在しなければメーカー単価は存在しないことになる
        gbCriExistMaker = False
        ' The count query runs only if Cri_KB exists, so a missing table reads as no data instead
        ' of a query error.
        If gclsDbCri.IsExistTable("Cri_KB") Then
            gbCriExistKensetu = (gclsDbCri.ExecuteScalarDecimal("SELECT COUNT(Code) FROM Cri_KB") > 0)     '建設物価があるか否か 
        Else
            gbCriExistKensetu = False '存在しないことにする
        End If

        '1.4.0 5桁発注者積算資料に変更.................
        'v3.6　仕手見積用に処理方法をカスタマイズ
        For n As Integer = 0 To gUseCriNo.GetUpperBound(0)              'クライアント親アプリで設定
            For n2 As Integer = 0 To gUseCriNo.GetUpperBound(1)
                ' Every element is reset first, and then column 1 of each row gets 2 as its
                ' default before the stored settings are read.
                gUseCriNo(n, n2).Init()
            Next
            gUseCriNo(n, 1).nCriNo = 2      '建設物価は一番目に移動  2012.09.26 変更
        Next

        For n As Integer = 0 To gUseCriNo.GetUpperBound(0)              'クライアント親アプリで設定
            For n2 As Integer = 0 To gUseCriNo.GetUpperBound(1)
                With gUseCriNo(n, n2)
                    ' The setting names end with the indices joined together, for example n=0 and
                    ' n2=1 give "...積算資料01". The current value is passed as the default.
                    .nCriNo = GetDBSettingNumValueInteger( _
                        genumSettingType.eSetWIN, "使用単価_積算資料" & n & n2, True, gUseCriNo(n, n2).nCriNo)

                    .eCriHikaku = GetDBSettingNumValueInteger( _
                        genumSettingType.eSetWIN, "使用単価_比較方法" & n & n2, True, gUseCriNo(n, n2).eCriHikaku)
                    ' The flag is stored as -1 or 0, and comparing with -1 turns it back into a
                    ' Boolean.
                    .bExpandDigit = GetDBSettingNumValueInteger( _
                        genumSettingType.eSetWIN, "使用単価_平均有効桁拡張" & n & n2, True, If(gUseCriNo(n, n2).bExpandDigit _
                        , -1, 0)) = -1
                    ' Each element has six rounding entries, 0 to 5, and their setting names add
                    ' n3 as a third digit.
                    For n3 As Integer = 0 To 5
                        .nCriRound(n3).nPos = GetDBSettingNumValueInteger( _
                            genumSettingType.eSetWIN, "使用単価_平均丸め桁" & n & n2 & n3, True, gUseCriNo(n, n2).nCriRound(n3).nPos)
                        .nCriRound(n3).nMethod = GetDBSettingNumValueInteger( _
                            genumSettingType.eSetWIN, "使用単価_平均丸め方法" & n & n2 & n3, True, gUseCriNo(n, n2).nCriRound(n3).nMethod)
                    Next
                End With
            Next
        Next

        ' Clears any error that Resume Next swallowed so it does not leak to the caller.
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub RefreshAllButton()
        Dim nNodeCnt As Integer
        Dim sChildKey As String
        Dim vKey() As String
        Dim sSpeCode As String
        Dim nFormIndex As Integer

        ' Refreshes the root form and its child forms, but only when the root reports children;
        ' with none, no form is refreshed, not even the root.
        gsProcName = "clsSpe.RefreshAllButton"

        '編集中の項目がある時だけすべてのボタンを押下した状態にする、なければすべてのボタンを解除押下
        With frmSpecials(1)
            sSpeCode = frmSpecials(1).gsSpeCode
            sChildKey = .GetChildSpeCode(sSpeCode)

            If Len(sChildKey) Then
                ' With root "A" and children "B" & vbTab & "C", the keys are A, B, C, and they are
                ' refreshed in the order C, B, A.
                vKey = Split(frmSpecials(1).gsSpeCode & vbTab & sChildKey, vbTab)


                For nNodeCnt = UBound(vKey) To 0 Step -1
                    nFormIndex = GetFormNumber(vKey(nNodeCnt))
                    '編集中の項目がある時だけすべてのボタンを押下した状態にする、なければすべてのボタンを解除押下
                    frmSpecials(nFormIndex).RefreshButton()
                Next
            End If
        End With

    End Sub

    'SearchOrderとほとんど同じ。違う点は関数内に入れた。
    'でないとselectが定数だけにならない。
    Private Sub SetPropertyOrder()
        ' Index 0 and index 46 hold the start and end markers, with a fixed order between them.
        ' Adding a property means moving every later index, including the end marker.
        gePropertyOrder(0) = genmProperty.ePropertyStart
        gePropertyOrder(1) = genmProperty.eType
        gePropertyOrder(2) = genmProperty.eItem
        gePropertyOrder(3) = genmProperty.eGridItem
        gePropertyOrder(4) = genmProperty.eNo
        gePropertyOrder(5) = genmProperty.eListIndex
        gePropertyOrder(6) = genmProperty.eCaption
        gePropertyOrder(7) = genmProperty.eRound
        gePropertyOrder(8) = genmProperty.eNumOnly
        gePropertyOrder(9) = genmProperty.eText
        gePropertyOrder(10) = genmProperty.eValue
        gePropertyOrder(11) = genmProperty.eVisible
        gePropertyOrder(12) = genmProperty.eHeadBold
        gePropertyOrder(13) = genmProperty.eHead
        gePropertyOrder(14) = genmProperty.eTitleBold
        gePropertyOrder(15) = genmProperty.eTitle
        gePropertyOrder(16) = genmProperty.eHip
        gePropertyOrder(17) = genmProperty.eInfo1
        gePropertyOrder(18) = genmProperty.eInfo2
        gePropertyOrder(19) = genmProperty.eEnabled
        gePropertyOrder(20) = genmProperty.eLimit
        gePropertyOrder(21) = genmProperty.eMaxBytes
        gePropertyOrder(22) = genmProperty.eLocked
        gePropertyOrder(23) = genmProperty.eLines
        gePropertyOrder(24) = genmProperty.eEditable
        gePropertyOrder(25) = genmProperty.ecCode
        gePropertyOrder(26) = genmProperty.eCName
        gePropertyOrder(27) = genmProperty.ecStand
        gePropertyOrder(28) = genmProperty.eCUnit
        gePropertyOrder(29) = genmProperty.eCPrice
        gePropertyOrder(30) = genmProperty.ePosition
        gePropertyOrder(31) = genmProperty.eArgv
        gePropertyOrder(32) = genmProperty.eAns1
        gePropertyOrder(33) = genmProperty.eAns2
        gePropertyOrder(34) = genmProperty.eAns3
        gePropertyOrder(35) = genmProperty.eAns4
        gePropertyOrder(36) = genmProperty.eAns5
        gePropertyOrder(37) = genmProperty.eAns6
        gePropertyOrder(38) = genmProperty.eAns7
        gePropertyOrder(39) = genmProperty.eAns8
        gePropertyOrder(40) = genmProperty.eAns9
        gePropertyOrder(41) = genmProperty.eAns10
        gePropertyOrder(42) = genmProperty.eOther
        gePropertyOrder(43) = genmProperty.eOther2
        gePropertyOrder(44) = genmProperty.eWidth
        gePropertyOrder(45) = genmProperty.eHistory

        gePropertyOrder(46) = genmProperty.ePropertyEnd

    End Sub


    ''' <summary>用意した特殊単価ProgressEventArgs</summary>
    Public Class ProgressEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Both fields are public and are filled by RaiseEventProgress before the event fires.
        ''' </summary>
        Public SpeCode As String      '特殊コード
        Public Progress As String     '進行状況
    End Class

End Class 'clsSpe
