' Starts the price-management application and holds the state the rest of it shares. Main reads
' marker files beside the executable to set staff and help modes, checks that LpSet.mdb exists and
' can be opened exclusively, then picks a data folder under File, either automatically or through
' dlgFileOpen. OpenMdb connects the four module-level database handles, and Main then reads
' feature flags, the 親ランド type and year, and the ten price names through them before showing the
' forms. CheckMdbVersion and GetVersionInArea gate folder selection by comparing each database's
' stored Ver with a range kept in LpSet.mdb. CloseMdb releases the handles, and a later OpenMdb
' rebuilds them.
Option Strict Off
Option Explicit On

Imports System.IO

'------------------------------------------------------------------------------------------------------
'   単価登録モジュール
'------------------------------------------------------------------------------------------------------
Friend Module mdlMain


    '説明会バージョン
    Friend Const gnYear As Integer = 2023
    Friend Enum genumOyaType
        eMit = 0     '見積用
        eDob = 1    '堂々
    End Enum
    ''' <summary>
    ''' Members 0 to 3 are used as indexes into the sVer(3) array in CheckMdbVersion, so their order
    ''' must match the array slots.
    ''' </summary>
    Friend Enum genumMdb
        eSizaiSekisan
        eSet
        eVal
        eBox
        eEnd
    End Enum

    ''' <summary>
    ''' The next three are filled in Main from Environ rows 60 and 61 of LpSet.mdb.
    ''' </summary>
    Friend geOyaType As genumOyaType        '親ランドの種類
    Friend gnOyaYear As Integer             '親ランドの年度
    Friend gsOyaTitle As String             '親ランドの年度を含んだランドのタイトル

    Friend gbNeedSave As Boolean

    '判コピー
    Friend gbStaffMode As Boolean
    Friend gbMakeHelpMode As Boolean
    Friend gbStaffOnlyCriMode As Boolean
    Friend gsAppPath As String
    Friend gsPriceDay As String

    'タイトル用
    Friend gsTitle As String

    Friend Const gnCodeKeta積算資料 As Integer = 10
    Friend Const gnCodeKetaランド As Integer = 11
    Friend Const gnCodeKeta保存単価 As Integer = 12
    Friend Const gnCodeKeta自動保存 As Integer = 13
    Friend Const gnCodeKeta県単価 As Integer = 14
    Friend Const gnCodeKeta建設物価 As Integer = 15

    Friend glColorCri As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black)
    Friend glColorUser As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue)
    Friend Const glGridColorAltenate As Integer = &HF8E4D8
    Friend Const glGridColorNotEditable As Integer = &HC0FFFF
    Friend Const glColorLand As Integer = &H800000
    Friend Const glColorArrow As Integer = &H808080
    Friend Const glColorKen As Integer = &H6000

    Friend gsMdbDir As String

    Friend gbExistExterior As Boolean
    Friend gbExistPastPackage As Boolean
    Friend gbExistCriPref As Boolean
    Friend glPriceFieldMax As Integer
    Friend glPrefPriceFieldMax As Integer
    Friend gbExistCriKensetu As Boolean

    Friend gsPastPackageName(,) As String

    Friend geCriKind As genumCriKind

    ''' <summary>
    ''' Each kind is a distinct bit (eNon is 0), so values can be combined with Or and tested with
    ''' And.
    ''' </summary>
    Friend Enum genumCriKind
        eSizaiSekisan = &H1    '積算資料
        eSizaiKensetu = &H200  '建設資材
        eKikai = &H400         '機械
        eOther = &H800         '機械以外
        eRoumu = &H2         'ランド労務単価
        eExt = &H4           '外壁まがい
        eWood = &H8             '木造住宅
        eWoodKensetu = &H1000   '木造住宅 建設物価
        eWoodStand = &H10    '木造住宅標準
        eUser = &H20         'ユーザー単価
        eGomi = &H40         'ゴミ箱
        ePref = &H80         'ランド積算県単価
        ePack = &H100         '住宅パッケージ単価
        eMemo = &H2000
        eNon = 0              '--
    End Enum
    ''' <summary>
    ''' Aliases that reuse the genumCriKind bit values, so the two enums compare equal member for
    ''' member.
    ''' </summary>
    Friend Enum geCriObjectConst
        ePrefSelect = genumCriKind.ePref
        eKensetu = genumCriKind.eSizaiKensetu
        eKensetu4P = genumCriKind.eWoodKensetu
    End Enum

    ''' <summary>
    ''' Counting starts at 1, so the implicit values run up to eMain = 12.
    ''' </summary>
    Friend Enum genumHelpId
        eNone = 1
        eCriIndexMove         '2･0単価(ヘルプ識別用)
        eCriIndexCopy         '2･0単価を最新単価に置き換える
        eFileOpen             '2･0開く
        eFind                 '2･0単価検索
        eGomi                 '2･0ゴミ箱
        eImport                  '個別反映
        ePriceName             '2･0単価名
        ePrintSet
        eUniformly
        ePreview             '2･0プレビュー
        eMain                 '2･0単価メインフォーム
    End Enum

    ''' <summary>
    ''' All four handles are replaced by OpenMdb with paths under gsAppPath, and set to Nothing by
    ''' CloseMdb.
    ''' </summary>
    Friend gclsDbCri As New classHandleDatabase
    Friend gclsDbSet As New classHandleDatabase
    Friend gclsDbVal As New classHandleDatabase
    Friend gclsDbBox As New classHandleDatabase

    ''' <summary>
    ''' Ten slots, indexes 0 to 9, which map to 地区名 IDs 1 to 10.
    ''' </summary>
    Friend gsPriceName(9) As String

    Friend frmPrint As New formPrint
    Friend frmTop As New formTop
    Friend dlgFindTemp As New dlgFind

    Friend Sub Main()

        gsAppPath = AddYenMark(My.Application.Info.DirectoryPath)
        gsPriceDay = Format(Today, "yyyy/MM/dd")

        ' Each mode is switched on only by the presence of a marker file in the application
        ' folder; LpStaffCri also forces staff mode on.
        gbStaffMode = File.Exists(gsAppPath & "LpStaff")

        gbMakeHelpMode = File.Exists(gsAppPath & "_MakeHelpMode")

        gbStaffOnlyCriMode = File.Exists(gsAppPath & "LpStaffCri")
        If gbStaffOnlyCriMode = True Then gbStaffMode = True

        If gbMakeHelpMode = True Then
            frmMain.WindowState = FormWindowState.Normal
            frmMain.Height = 645
            frmMain.Width = 862
            frmMain.Top = (Screen.GetWorkingArea(frmMain).Height - frmMain.Height) / 2
            frmMain.Left = (Screen.GetWorkingArea(frmMain).Width - frmMain.Width) / 2
        End If


        If gbStaffMode Then
            gsTitle = "単価管理" & gnYear & " - スタッフモード"
        Else
            If gbMakeHelpMode Then
                gsTitle = "単価管理"
            Else
                gsTitle = "単価管理" & gnYear
            End If
        End If

        If File.Exists(gsAppPath & "File\LpSet.mdb") = False Then
            MsgBox("File\LpSet.mdb(設定)ファイルが見つかりません。", MsgBoxStyle.Critical, gsTitle)
            Application.Exit()
            Exit Sub
        End If

        Try
            ' FileShare.None makes this open fail while any other process holds the file, which is
            ' how a running related application is detected; the stream is closed at once.
            Dim h As FileStream = File.Open(gsAppPath & "File\LpSet.mdb", FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            h.Close()
        Catch ex As Exception
            'スタッフモードの場合は、ファイル書き込みプロテクトのエラーを処理しない
            If gbStaffMode = False Then
                MsgBox("関連アプリケーションを終了してください", MsgBoxStyle.Critical, gsTitle)
                Application.Exit()
                Exit Sub
            Else
                ' In staff mode the failure is ignored, so start-up continues even when the file
                ' is locked or read-only.
                Err.Clear()
            End If
        End Try

        ''''File'ディレクトリに複数のDB群がある場合には、DB選択ダイアログを開いてどの年度を使うか
        '2014･0〜開き直すため冗長処理スタート　By Vステップの前処理(チェック)
        Dim nCriExistFileCnt As Integer = 0
        ' Counts the subfolders of File that contain LpCri.mdb. Exactly one such folder allows the
        ' selection dialog to be skipped.
        Dim sfn() As String = Directory.GetDirectories(gsAppPath & "File")
        For i As Integer = 0 To sfn.GetUpperBound(0)
            If File.Exists(sfn(i) & "\" & "LpCri.mdb") = True Then nCriExistFileCnt += 1
        Next i

        Using dlg As New dlgFileOpen
            dlg.MdbDir = dlg.GetMdbDir  'File'ディレクトリに１組であれば自動ピックアップ
            ' Cancel starts False, so when the dialog is never shown the auto-picked MdbDir is
            ' accepted.
            dlg.Cancel = False
            '２014･0〜開き直すため冗長処理スタート　By Vステップの前処理(チェック)
            If nCriExistFileCnt = 1 Then
                ' With one data folder the dialog appears only if CheckMdbVersion reports a
                ' problem (any non-zero result).
                If CheckMdbVersion(gsAppPath & "File\" & dlg.MdbDir & "\") <> 0 Then
                    dlg.ShowDialog()  '★複数の場合は必ず選択ステップへ
                    '２014･0〜開き直すため冗長処理エンド　By Vステップの前処理(チェック)
                End If
            Else
                dlg.ShowDialog()  '★複数の場合は必ず選択ステップへ
            End If
            If dlg.Cancel = True Then
                Application.Exit()
                Exit Sub
            End If
            gsMdbDir = dlg.MdbDir
        End Using

        'ソート等　高速化対応
        '======ウェイト
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        ' Needs gsMdbDir set above, because three of the four connection paths are built from it.
        OpenMdb()

        'ｶｰｿﾙ解除時におこる遅れを避けるため一度執行
        gclsDbCri.BeginTrans()

        'このプロジェクトの機能を使用できるかを取得する
        gbExistExterior = GetHaveExterior()
        gbExistPastPackage = GetHavePastPackageData()

        '親ランドの使用機能取得
        geOyaType = GetOyaType()
        gnOyaYear = GetOyaYear()

        ' Only 0 and 1 are handled; any other number read from row 60 leaves gsOyaTitle unset.
        Select Case geOyaType
            Case genumOyaType.eMit
                gsOyaTitle = "見積ランド" & gnOyaYear
            Case genumOyaType.eDob
                gsOyaTitle = "ランド" & gnOyaYear
        End Select

        InitPriceName()


        frmMain.Show()
        frmTop.Show()
        frmPrint.Hide()

        '======ウェイトリセット
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Friend Function GetHaveExterior() As Boolean
        On Error GoTo L0
        ' True when Cri_Ind has at least one StrtCode beginning with 995. Any error jumps to L0
        ' and returns the default False.
        GetHaveExterior = gclsDbCri.ExecuteScalarNum("SELECT COUNT(StrtCode) AS CNT FROM Cri_Ind WHERE LEFT(StrtCode,3)='995';") > 0
        Exit Function
L0:
        Err.Clear()
    End Function

    ''' <summary>
    ''' Fills gsPastPackageName with one row per Special_Package record (SpecialCode -1, DataOrder
    ''' &gt; 0, in DataOrder order) plus a final sentinel row. Errors are skipped by Resume Next.
    ''' </summary>
    Friend Function GetHavePastPackageData() As Boolean
        On Error Resume Next

        Dim n As Integer
        Using dt As DataTable = gclsDbVal.DataTable("SELECT * FROM Special_Package WHERE SpecialCode=-1 AND DataOrder>0 ORDER BY DataOrder;")
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                GetHavePastPackageData = True
                ' One extra row is allocated so that the sentinel fits at index Rows.Count.
                ReDim gsPastPackageName(dt.Rows.Count, 1)
                For i As Integer = 0 To dt.Rows.Count - 1
                    gsPastPackageName(i, 0) = ThatsNull(dt.Rows(i).Item("J1"))
                    gsPastPackageName(i, 1) = ThatsNull(dt.Rows(i).Item("J2"))
                Next
                n = dt.Rows.Count
            Else
                ' With no data the array gets a single blank entry whose second column is "0" at
                ' index 0, and the sentinel goes at index 1.
                ReDim gsPastPackageName(1, 1)
                gsPastPackageName(0, 0) = ""
                gsPastPackageName(0, 1) = "0"
                n = 1
            End If

            '番兵
            gsPastPackageName(n, 0) = ""
            ' The sentinel row always closes the array. For example, 3 records fill rows 0 to 2
            ' and row 3 holds "" and 99999999.
            gsPastPackageName(n, 1) = "99999999"
        End Using

    End Function

    ''' <summary>
    ''' Reads the year from the first four characters of Environ row 61. For example, "2023…" gives
    ''' 2023; shorter text or a conversion error gives 0.
    ''' </summary>
    Private Function GetOyaYear() As Integer
        Dim strOyaYear As String
        GetOyaYear = 0
        On Error GoTo L0
        strOyaYear = gclsDbSet.ExecuteScalarStr("SELECT SetName FROM Environ WHERE [ID]=61;")
        If strOyaYear.Length >= 4 Then
            GetOyaYear = CShort(Left(strOyaYear, 4))
        End If
        Exit Function
L0:
        Err.Clear()
    End Function

    ''' <summary>
    ''' Environ row 60 is read as a number and cast straight to genumOyaType: 0 gives eMit and 1
    ''' gives eDob. No error handler is set here, so a failure reaches Main.
    ''' </summary>
    Private Function GetOyaType() As genumOyaType
        Dim eTemp As genumOyaType = genumOyaType.eDob                                    '堂々の時=Nothing
        Dim nTemp As Integer

        GetOyaType = genumOyaType.eMit
        nTemp = gclsDbSet.ExecuteScalarNum("SELECT SetName FROM Environ WHERE [ID]=60;")
        eTemp = CType(nTemp, genumOyaType)
        GetOyaType = eTemp

    End Function

    ''' <summary>
    ''' Returns the folder name stored in Environ row 110, or "" when no such folder exists. The
    ''' check uses the relative path "File\", not gsAppPath.
    ''' </summary>
    Private Function GetDbName() As String
        Dim strDbName As String = ""
        On Error Resume Next
        strDbName = gclsDbSet.ExecuteScalarStr("SELECT SetName FROM Environ WHERE [ID]=110;")
        If Directory.Exists("File\" & strDbName) = False Then strDbName = ""
        GetDbName = strDbName
        If Err.Number <> 0 Then
            If gbStaffMode = True Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "GetDbName")
            End If
            Err.Clear()
        End If


    End Function

    Friend Sub OpenMdb()
        Dim sDbCreatedDate As String = ""

        ' The handles are recreated here when CloseMdb has set them to Nothing, so the pair can be
        ' called again in that order.
        If gclsDbSet Is Nothing Then gclsDbSet = New classHandleDatabase
        gclsDbSet.ConnectionPath = gsAppPath & "File\LpSet.mdb"
        gclsDbSet.ConnectionOpen("", True)

        If gclsDbCri Is Nothing Then gclsDbCri = New classHandleDatabase
        gclsDbCri.ConnectionPath = gsAppPath & "File\" & gsMdbDir & "\LpCri.mdb"
        gclsDbCri.ConnectionOpen("", True)

        If gclsDbVal Is Nothing Then gclsDbVal = New classHandleDatabase
        gclsDbVal.ConnectionPath = gsAppPath & "File\" & gsMdbDir & "\LpVal.mdb"
        gclsDbVal.ConnectionOpen("", True)

        If gclsDbBox Is Nothing Then gclsDbBox = New classHandleDatabase
        gclsDbBox.ConnectionPath = gsAppPath & "File\" & gsMdbDir & "\LpBox.mdb"
        gclsDbBox.ConnectionOpen("", True)

        If gbMakeHelpMode Then
            frmMain.Text = gsTitle
        Else
            ' Outside help mode the window title also shows the full path of the data folder that
            ' was opened.
            frmMain.Text = gsTitle & " - " & gsAppPath & "File\" & gsMdbDir
        End If

    End Sub
    Friend Sub CloseMdb()
        Dim sDbCreatedDate As String = ""

        gclsDbSet.ConnectionClose("", True)
        gclsDbSet.ConnectionDispose()
        ' Each handle is set to Nothing so that the next OpenMdb builds a fresh instance.
        gclsDbSet = Nothing

        gclsDbCri.ConnectionClose("", True)
        gclsDbCri.ConnectionDispose()
        gclsDbCri = Nothing

        gclsDbVal.ConnectionClose("", True)
        gclsDbVal.ConnectionDispose()
        gclsDbVal = Nothing

        gclsDbBox.ConnectionClose("", True)
        gclsDbBox.ConnectionDispose()
        gclsDbBox = Nothing
    End Sub


    'バージョンチェック
    Friend Function CheckMdbVersion(ByRef sDir As String) As Integer
        Dim sVer(3) As String
        Dim sNowDBVer As String = ""
        Dim sErr As String = ""
        Dim nDbmFiles As Integer = 4
        Dim sTargetPath As String = ""

        On Error GoTo L2

        'DBファイルのチェック
        'LpCri.mdb のチェック
        If File.Exists(sDir & "LpCri.mdb") = False Then
            sErr &= "LpCri.mdb (単価)" & vbCrLf
        End If
        'LpVal.mdb のチェック
        If File.Exists(sDir & "LpVal.mdb") = False Then
            sErr &= "LpVal.mdb (代価)" & vbCrLf
        End If
        'LpSet.mdb のチェック
        If File.Exists(gsAppPath & "File\LpSet.mdb") = False Then
            sErr &= "File\LpSet.mdb (設定)" & vbCrLf
        End If
        'LpBox.mdb のチェック
        If File.Exists(sDir & "LpBox.mdb") = False Then
            sErr &= "LpBox.mdb (削除データ保管場所)" & vbCrLf
        End If
        ' Any missing file ends the check before any database is opened, with every missing name
        ' listed in one message.
        If Len(sErr) Then
            MsgBox(sErr & "のファイルが見つかりません。", MsgBoxStyle.Critical, gsTitle)
            Return 1
        End If


        'OpenChk に列挙されたDBのバージョン番号を取得する
        Dim db As New classHandleDatabase
        db.ConnectionPath = gsAppPath & "File\LpSet.mdb"
        Using dt As DataTable = db.DataTable("SELECT * FROM OpenChk")
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim sDbName As String = UCase(ThatsNull(dt.Rows(i).Item("MdbName")))
                    ' Only LPSET, LPVAL and LPCRI rows are mapped to slots; any other MdbName
                    ' leaves its slot blank, and blank slots are skipped below.
                    Select Case sDbName
                        Case "LPSET"
                            sVer(genumMdb.eSet) = ThatsNull(dt.Rows(i).Item("Version"))
                        Case "LPVAL"
                            sVer(genumMdb.eVal) = ThatsNull(dt.Rows(i).Item("Version"))
                        Case "LPCRI"
                            sVer(genumMdb.eSizaiSekisan) = ThatsNull(dt.Rows(i).Item("Version"))
                        Case Else
                            '未対応のファイル指定は無視する
                    End Select
                Next
            End If
        End Using

        db.ConnectionClose("", True)
        db.ConnectionDispose()
        db = Nothing

        '上記で取得したバージョン番号を個々のMDBに記録されているものと対照する
        nDbmFiles = 0
        ' Walks slots 0 to 3 in genumMdb order, reading each file's Ver value and collecting the
        ' names of those outside the allowed range.
        Do While nDbmFiles <= 3
            '上記で取得したバージョン番号がブランクの場合はチェックしない
            If Len(sVer(nDbmFiles)) > 0 Then

                Select Case nDbmFiles
                    Case genumMdb.eSet
                        sTargetPath = gsAppPath & "File\LpSet.mdb"
                    Case genumMdb.eSizaiSekisan
                        sTargetPath = sDir & "LpCri.mdb"
                    Case genumMdb.eBox
                        sTargetPath = sDir & "LpBox.mdb"
                    Case genumMdb.eVal
                        sTargetPath = sDir & "LpVal.mdb"
                End Select

                Dim db2 As New classHandleDatabase
                db2.ConnectionPath = sTargetPath
                sNowDBVer = db2.ExecuteScalarStr("SELECT Ver FROM Version")
                db2.ConnectionClose("", True)
                db2.ConnectionDispose()
                db2 = Nothing

                If GetVersionInArea(sVer(nDbmFiles), sNowDBVer) = False Then
                    Select Case nDbmFiles
                        Case genumMdb.eBox
                            sErr &= "LpBox.mdb (削除データ保管場所)" & vbCrLf
                        Case genumMdb.eSizaiSekisan
                            sErr &= "LpCri.mdb (単価)" & vbCrLf
                        Case genumMdb.eSet
                            sErr &= "LpSet.mdb (設定)" & vbCrLf
                        Case genumMdb.eVal
                            sErr &= "LpVal.mdb (代価)" & vbCrLf
                    End Select

                End If
            End If
            nDbmFiles += 1
        Loop

        If Len(sErr) Then
            MsgBox(sErr & "のバージョンが違うため開く事ができません。", MsgBoxStyle.Critical, gsTitle)
            Return 1
        End If

        Exit Function

L2:
        Select Case Err.Number
            ' These error numbers are treated as "file in use", which gets its own message and
            ' return code 2.
            Case 3044, 3045, 3356
                '開こうとしたがエラーになったとき
                MsgBox("関連アプリケーションを終了してください", MsgBoxStyle.Critical, gsTitle)

                CheckMdbVersion = 2
                Err.Clear()
                Exit Function


        End Select

        MsgBox(Err.Description, MsgBoxStyle.Critical, gsTitle)
        Err.Clear()
        CheckMdbVersion = 1
        Exit Function

    End Function

    ''' <summary>
    ''' sArea has the form "a,b,c;d,e,f" (lower;upper) and sVer has the form "a,b,c". Any other
    ''' shape, or a conversion error, returns the default False.
    ''' </summary>
    Private Function GetVersionInArea(ByRef sArea As String, ByRef sVer As String) As Boolean
        Dim sTemp() As String
        Dim sAreaAll(1) As String
        Dim sVerOne As String
        Dim nAreaItems() As String

        On Error GoTo L0

        sTemp = Split(sArea, ";")
        If UBound(sTemp) <> 1 Then
            Exit Function
        End If

        nAreaItems = Split(sTemp(0), ",")
        If UBound(nAreaItems) <> 2 Then
            Exit Function
        End If

        '下限バージョン
        sAreaAll(0) = nAreaItems(0) & Format(CInt(nAreaItems(1)), "00") & Format(CInt(nAreaItems(2)), "00")

        '上限バージョン
        nAreaItems = Split(sTemp(1), ",")
        If UBound(nAreaItems) <> 2 Then
            Exit Function
        End If

        sAreaAll(1) = nAreaItems(0) & Format(CInt(nAreaItems(1)), "00") & Format(CInt(nAreaItems(2)), "00")

        '判定
        nAreaItems = Split(sVer, ",")
        If UBound(nAreaItems) <> 2 Then
            Exit Function
        End If

        sVerOne = nAreaItems(0) & Format(CInt(nAreaItems(1)), "00") & Format(CInt(nAreaItems(2)), "00")

        ' The comparison is done on the joined strings. For example, with range "1,2,3;1,10,0" and
        ' version "1,5,0", "10203" <= "10500" <= "11000" gives True.
        GetVersionInArea = sAreaAll(0) <= sVerOne And sAreaAll(1) >= sVerOne

        Exit Function

L0:
        Err.Clear()

    End Function

#Region "単価名"
    Friend Sub InitPriceName()

        On Error Resume Next

        On Error GoTo L0

        Dim n As Integer = 0


        'デフォルト値設定
        For n = 0 To 9
            ' Defaults "単価1" to "単価10" stay in place for any slot whose 地区名 row is missing or
            ' blank.
            gsPriceName(n) = "単価" & (n + 1)
        Next

        Using dt As DataTable = gclsDbCri.DataTable("SELECT * FROM 地区名 ORDER BY [ID];")
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                n = 0
                ' Row i, in ID order, goes to slot i, and n advances even for blank names so the
                ' slots stay aligned with the rows.
                For i As Integer = 0 To dt.Rows.Count - 1
                    If ThatsNull(dt.Rows(i).Item("地区名")).Length > 0 Then
                        gsPriceName(n) = ThatsNull(dt.Rows(i).Item("地区名"))
                    End If
                    n = n + 1
                Next
            End If
        End Using

        Exit Sub
L0:
        ' The message is shown only in staff mode; otherwise the error is cleared silently and the
        ' defaults remain.
        If gbStaffMode = True Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Initialize")
        End If
        Err.Clear()
        If Err.Number <> 0 Then
            '連絡処理
            Err.Clear()
        End If
    End Sub

    Friend Sub SavePriceName()
        On Error Resume Next
        Dim n As Integer = 0
        For n = 0 To 9
            ' Slot n is written to the row with ID n+1, and single quotes are doubled so the name
            ' stays inside the SQL string literal.
            gclsDbCri.Execute("UPDATE 地区名 SET 地区名='" & Replace(gsPriceName(n), "'", "''") & "' WHERE [ID]=" & (n + 1))
        Next

        ' Resume Next lets the loop try all ten updates, so Err.Number reflects the last failure,
        ' if any.
        If Err.Number <> 0 Then
            If gbStaffMode = True Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "Save")
            End If
            ' The error is left set: the caller (mnuFileSave_Click) tells the user and keeps the
            ' unsaved state.
        End If

    End Sub
#End Region

End Module
