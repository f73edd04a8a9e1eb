' Holds the program's shared state and its startup routine: form instances, paper-size constants,
' database handles, cover price and tax wording, and the settings taken from the parent
' application. Main runs once at launch. It fixes the program directory, picks staff or user mode,
' builds three database handles on one temp-file handler and opens the databases. It then reads
' the parent type and year from the Environ table and fills the price and tax wording. ShowMenu is
' the way back to style selection: it offers to save pending changes, shows dlgStyle, and on a
' chosen style resets page and zoom state and reloads the cover through frmTop. The enums give the
' numeric codes that the forms and stored data share.
Imports LpHandleDao

Module mdlMain

    '==============================================================================
    '   フォーム
    '==============================================================================
    Public frmBar As FormBar
    ''' <summary>
    ''' Form instances reached from every module. Main touches frmMain, dlgOption and dlgStyle, so
    ''' MakeFormInstance has to have created them before those lines run.
    ''' </summary>
    Public frmTool As FormTool
    Public frmProp As FormProp
    Public frmPrint As FormPrint
    Public frmTop As FormTop
    Public frmMain As FormMain
    Public dlgOption As DialogOption
    Public dlgStyle As DialogStyle

    '==============================================================================
    '   変数宣言
    '==============================================================================
    Public Const glSizeA4Wide As Integer = 16837        'A4の内寸を縦にしたサイズ
    ''' <summary>
    ''' The pairs give the long and short paper sides in twips (1440 per inch): 297 mm × 1440 / 25.4
    ''' ≈ 16837 and 210 mm gives 11905, and B5's 257 mm and 182 mm give 14570 and 10318.
    ''' </summary>
    Public Const glSizeA4Narrow As Integer = 11905      'A4の内寸を横にしたサイズ
    Public Const glSizeB5Wide As Integer = 14570        'B5の内寸を縦にしたサイズ
    Public Const glSizeB5Narrow As Integer = 10318      'B5の内寸を横にしたサイズ

    Public Const glVersion As Integer = 1       'ファイル　バージョン
    Public Const glLineHosei As Integer = 1     'Line中心位置補正

    Public Const gsTempBmpFile As String = "LpCover.bmp"

    ' 「表紙」------------------------------------
    Public Const gnYear As Integer = 2023
    Public Const glMINSIZE As Integer = 4               'Line箱の最小サイズ
    ''' <summary>
    ''' GetOyaAppType picks the value from Environ ID 60: 1 gives eDob, and every other value gives
    ''' eMit, including a missing one.
    ''' </summary>
    Public Enum genmOyaType
        eMit = 0
        eDob = 1
    End Enum

    ''' <summary>
    ''' ShowMenu raises this only while it changes cboZoom.SelectedIndex and lowers it straight
    ''' after.
    ''' </summary>
    Public gbNowLoading As Boolean          ' モジュールレベルで利用するためGlobalで宣言
    Public gbDuringStartup As Boolean       ' モジュールレベルで利用するためGlobalで宣言

    Public geAppMode As genumAppMode        ' モジュールレベルで利用するためGlobalで宣言
    Public geDragFlag As genumDragFlag
    Public gtPrintStyle As mtypPrintStyle

    Public geWorkMode As genumWorkMode      ' モジュールレベルで利用するためGlobalで宣言
    ''' <summary>
    ''' ShowMenu clears this before the style dialog opens and sets it back to True only after a
    ''' style has been loaded, so after Cancel (-1) or close (-2) it stays False.
    ''' </summary>
    Public gbShowSaveMsg As Boolean         ' SavePage時、メッセージ表示の有無

    ''' <summary>
    ''' ShowMenu resets both indexes to -1 before LoadCover and then asks for page 1.
    ''' </summary>
    Public glCurrentPage As Integer         ' 現在表示しているページのインデックス
    Public glReturnPage As Integer          ' 「戻る」ボタンでに戻るページのインデックス
    Public gbExistHead As Boolean           ' 表紙に入れる表題があるか？(TRUE=ある)
    Public gbLoadedInputText As Boolean     ' 入力文字エリアの入力文字をロードしたか？
    Public glCoverNo As Integer            ' 単独表紙の表紙No(0..)
    ''' <summary>
    ''' Six slots, indexes 0..5, filled by GetCoverPriceWordDefault. The settings keys are numbered
    ''' 1..6, so key 金額表示1 fills slot 0.
    ''' </summary>
    Public gsCoverPriceLWord(5) As String   ' 「金額」の左側文字('見積金額 ￥ ') 無い時Null ※全角文字で13文字 ※文字の判定Getting時は Left(gs見積金額左側文字,12) = '見積金額　　￥ ' としている
    Public gsCoverPriceRWord(5) As String   ' 「金額」の右側文字('－' など) 無い時Null

    ''' <summary>
    ''' Filled the same way as the price words, from 消費税表示1..6 or, when that setting is off, from
    ''' SetOption row 691 copied into all six slots.
    ''' </summary>
    Public gsCoverTaxLWord(5) As String     ' 「消費税」の左側文字('(内 消費税等 ￥') 無い時Null
    Public gsCoverTaxRWord(5) As String     ' 「消費税」の右側文字('－)' など) 無い時Null
    Public gsCoverTaxNoneWord As String     ' 消費税が無い場合：以下の文字

    ''' <summary>
    ''' Main creates all three on the same gclsHandleTempFile. Within this module only gclsDbSet is
    ''' queried, for the Environ and SetOption tables.
    ''' </summary>
    Public gclsDbCover As ClassHandleDatabase
    Public gclsDbSet As ClassHandleDatabase
    Public gclsDbCoverUser As ClassHandleDatabase
    Public gclsCover As ClassCover
    Public gclsHandleTempFile As ClassHandleTempFile
    Public gsAppPath As String
    Public geUserMode As genumUserMode
    ''' <summary>
    ''' Change counters. ShowMenu asks whether to save only when glNeedSave0 + glNeedSave1 is above
    ''' zero, so glNeedSave2 alone never triggers the prompt. Main resets all three to 0.
    ''' </summary>
    Public glNeedSave0 As Integer
    Public glNeedSave1 As Integer
    Public glNeedSave2 As Integer

    ''' <summary>
    ''' Kept as a factor while the zoom combo uses percent: ShowMenu stores 1 here and selects the
    ''' combo entry whose ItemData is 100.
    ''' </summary>
    Public gcZoomEditPer As Decimal
    ' 倍率（編集時）標準(2018以降 はフォントの大きさを大きくしたので 100% の サイズ を指す )
    Public gsDataPath As String
    ' Cover.mdb を含む Firectory のパス名
    Public gsCoverFilePath As String
    ' Cover.mdb のパス名
    Public gsCoverUserFilePath As String
    ' CoverUser.mdb のパス名

    Public gsLpWorkFilePath As String
    Public gbExistCoverUserFile As Boolean

    ''' <summary>
    ''' Set by Main, with " - スタッフモード" appended in staff mode. Used as the main form caption and the
    ''' save-prompt title.
    ''' </summary>
    Public gsTitle As String

    ' 「親引用元」----------------------------------
    Public geOyaType As genmOyaType    ' 見積ランド(0)・土地家屋ランド(1) ※Licenceではない!
    ''' <summary>
    ''' Taken from GetYear. Only in eDob mode does it become part of gsOyaTitleY.
    ''' </summary>
    Public gnOyaYear As Integer         ' 親の年度
    Public gsOyaTitle As String
    Public gsOyaTitleY As String
    ''' <summary>
    ''' Set by Main from geOyaType: "ML" for eMit and "CL" for eDob.
    ''' </summary>
    Public gsOyaKakuchosi As String

    Public geHelpID As genumHelpId

    ''' <summary>
    ''' The order matters. The forms must exist before frmMain is touched. The databases must be
    ''' open before GetYear, GetOyaAppType and GetCoverPriceWordDefault read gclsDbSet. The option
    ''' defaults come after the second MakeFormInstance.
    ''' </summary>
    Public Sub Main()
        ' Any runtime error in the steps below jumps to ErrorTrap, which reports it and closes the
        ' application's forms.
        On Error GoTo ErrorTrap

        'Form をメモリ展開し インスタンス化 し Load
        MakeFormInstance()

        gsAppPath = My.Application.Info.DirectoryPath
        ' Adds a final "\" when the directory lacks a separator, so joins such as gsAppPath &
        ' "Cover\" build correct paths. A path already ending in "\" or "/" is left as it is.
        Select Case Right(gsAppPath, 1)
            Case "\", "/"
            Case Else
                gsAppPath = gsAppPath & "\"
        End Select

        ' stuff dev , user mode
        If System.IO.File.Exists(gsAppPath & "LpStaff") OrElse _
            System.IO.File.Exists(gsAppPath & "_LpStaff") Then
            geUserMode = genumUserMode.eModeDev
            gsTitle = "表紙管理" & gnYear & " - スタッフモード"
        Else
            geUserMode = genumUserMode.eModeUser
            gsTitle = "表紙管理" & gnYear
        End If

        gsDataPath = gsAppPath & "Cover\"

        ' The temp-file handler sits under Backup\Temp in the program directory and is handed to
        ' all three database handles created next.
        gclsHandleTempFile = New ClassHandleTempFile(gsAppPath & "Backup\Temp\", "LandCover")

        gclsDbCover = New ClassHandleDatabase(gclsHandleTempFile)
        gclsDbSet = New ClassHandleDatabase(gclsHandleTempFile)
        gclsDbCoverUser = New ClassHandleDatabase(gclsHandleTempFile)

        Dim sArray(4, 0) As Object
        'Cover.mdbとCoverUser.mdbが一緒の場合があり
        '配列が一致しない時があるのでgetNames不使用

        'データベースオープン
        If HandleDatabase(True) = False Then
            Exit Sub
        End If

        'ワークモードの設定
        geAppMode = genumAppMode.eDesign
        geWorkMode = genumWorkMode.eDesign

        '「親引用元」----------------------------------
        gnOyaYear = GetYear()

        ' Only the eDob branch puts the year into gsOyaTitleY. An eMit parent keeps the plain
        ' title.
        geOyaType = GetOyaAppType()
        Select Case geOyaType
            Case genmOyaType.eMit    ' 見積ランド
                gsOyaTitle = "見積ランド"
                gsOyaTitleY = "見積ランド"
                gsOyaKakuchosi = "ML"
            Case genmOyaType.eDob    ' 土地家屋ランド
                gsOyaTitle = "ランド"
                gsOyaTitleY = "ランド" & gnOyaYear
                gsOyaKakuchosi = "CL"
        End Select

        ' Zeroing the counters means the first ShowMenu call goes straight to the style dialog
        ' without a save prompt.
        glNeedSave0 = 0
        glNeedSave1 = 0
        glNeedSave2 = 0

        frmMain.fraMovePage.Visible = False

        'Form をメモリ展開し インスタンス化 し Load
        MakeFormInstance()

        'オプションの初期値
        'グローバル変数 設定
        dlgOption.InitData()

        ' Must run after the databases are open, because its fallback path reads SetOption through
        ' gclsDbSet.
        Call GetCoverPriceWordDefault()

        Exit Sub

' Shows the error text, then closes every form through CloseAllForm before closing frmMain itself.
ErrorTrap:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        Err.Clear()
        CloseAllForm(frmMain)
        frmMain.Close()

    End Sub

    '******************************************************************************
    '＜関数名＞ GetOyaAppType
    '＜機能＞   見積ランド/土地家屋ランドを返す 【 .initの OyaType = OR 】
    '＜備考＞   0:mit=見積ランド(土地が見積作成中の時、ライセンスが2の時も含む) ,
    '           1:Dob=土地家屋ランド --------------------------------------
    '           KIJI.MDB の [Environ]テーブルを参照する ※Licenceデータは参照しない
    '******************************************************************************
    Private Function GetOyaAppType() As genmOyaType
        ' Reads Environ ID 60 through gclsDbSet. An empty or null setting skips the Select and
        ' leaves eMit. Among numbers, only 1 changes the result, to eDob. On an error, ErrorTrap
        ' returns whatever iOyaType holds, which is eMit unless the Select already ran.
        On Error GoTo ErrorTrap

        Dim iOyaType As genmOyaType = genmOyaType.eMit

        Dim sOya As String = gclsDbSet.ExecuteScalarString("SELECT SetName FROM Environ WHERE [ID]=60;")

        ' The length test on ThatsNull's result keeps an empty setting from reaching ThatsNullInt.
        If (ThatsNull(sOya).Length > 0) Then      '見積ランドの初期設定の無い(Null) Env()"見積ファイル形式")
            Select Case ThatsNullInt(sOya)
                Case 0
                    iOyaType = genmOyaType.eMit
                Case 1   ' 1:土地家屋ランド
                    iOyaType = genmOyaType.eDob
            End Select
        End If

        Return iOyaType

ErrorTrap:
        GetOyaAppType = iOyaType
        Err.Clear()

    End Function

    '******************************************************************************
    '＜関数名＞ GetYear
    '＜機能＞   年度を取得する
    '＜備考＞   見積ファイルオープン後、KIJI.MDBの[Environ()見積年度]から取得
    '           YYYY 全ビルド(デバッグ含む)使用可能 ※土地家屋ランドに関係する所で使用する
    '******************************************************************************
    Private Function GetYear() As String
        ' Reads Environ ID 61 and keeps only its first four characters. A shorter setting leaves
        ' nYear at 0. A year outside 2000..3000, including that 0, is replaced by the current
        ' year.
        On Error GoTo ErrorTrap

        Dim sYear As String = gclsDbSet.ExecuteScalarString("SELECT SetName FROM Environ WHERE [ID]=61;")

        Dim nYear As Integer
        ' Only a setting of at least four characters is read, and only its first four characters
        ' count: "2023/04" gives 2023, and a bare "2023" gives 2023 as well.
        If (ThatsNull(sYear).Length >= 4) Then
            nYear = ThatsNullInt(sYear.Substring(0, 4))
        End If

        ' Or evaluates both comparisons, which is harmless here because both are plain integer
        ' tests.
        If nYear < 2000 Or 3000 < nYear Then   '年度を設定していない場合　現在の年数を設定
            nYear = Year(Today)
        End If

        Return nYear
' Returns nYear as reached when the error struck, so an error before the range check yields 0, not
' the current year.
ErrorTrap:
        Return nYear
    End Function

    ''' <summary>
    ''' Returns dlgStyle.ShowForm's code: -2 closes the application forms, -1 cancels, and any other
    ''' value loads a cover in the chosen style. Cancelling the save prompt exits before anything is
    ''' assigned to the return value, so the caller gets 0.
    ''' </summary>
    Public Function ShowMenu() As Integer
        ' Resume Next lets a failing step be skipped. Err is cleared just before the return.
        On Error Resume Next

        'メニュー表示
        Dim nval As Integer

        ' CopyMode is reset on every call, before the dialog is shown.
        dlgStyle.CopyMode = False
        ' With no pending changes, nval is set to No, so the flow goes straight on to the dialog.
        If glNeedSave0 + glNeedSave1 > 0 Then
            nval = MsgBox("表紙の内容は変更されています。" & vbCrLf & vbCrLf & "変更を保存しますか？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, gsTitle)
        Else
            nval = MsgBoxResult.No
        End If
        Select Case nval
            Case MsgBoxResult.Cancel
                Exit Function
            Case MsgBoxResult.Yes
                'Save
                frmMain.mnuFileSave_Click(Nothing, New System.EventArgs())
        End Select

        gbShowSaveMsg = False
        nval = dlgStyle.ShowForm()
        Select Case nval
            Case -2     'ファイル閉じる
                CloseAllForm(frmMain)
                frmMain.Close()
            Case -1     'キャンセル
            ' Loading sequence: copy the two patterns from the dialog into gclsCover, reset the
            ' page indexes and the zoom, load the cover, show page 1, then refresh the caption,
            ' the mode and the menus.
            Case Else
                'デフォルトを選択
                Cursor.Current = Cursors.WaitCursor
                gclsCover.Ptn2 = dlgStyle.Ptn2
                gclsCover.Ptn3 = dlgStyle.Ptn3
                glReturnPage = -1
                glCurrentPage = -1
                gcZoomEditPer = 1   '表示倍率　100%
                gbNowLoading = True
                ' Searches the zoom entries for ItemData 100. If none matches, the combo keeps its
                ' current selection while gcZoomEditPer is still 1.
                For i As Integer = 0 To frmMain.cboZoom.Items.Count - 1
                    If CType(frmMain.cboZoom.Items(i), ClassComboBoxItem).ItemData = 100 Then
                        frmMain.cboZoom.SelectedIndex = i
                        Exit For
                    End If
                Next
                gbNowLoading = False
                frmTop.LoadCover()
                frmTop.ShowCurrentPage(1)
                frmMain.Text = gsTitle
                frmMain.ChangeAppMode()
                frmMain.ChangeMenuTlb()

                Cursor.Current = Cursors.Default
                gbShowSaveMsg = True
        End Select

        If Err.Number <> 0 Then Err.Clear()
        Return nval
    End Function

    ''' <summary>
    ''' Trims trailing spaces, then appends "\" unless the text already ends in "\" or "/". For
    ''' example, "Data  " becomes "Data\" and "Data/" stays as it is. An empty result is returned
    ''' unchanged, without a separator.
    ''' </summary>
    Public Function AddYenMark(ByVal sPath As String) As String
        On Error Resume Next

        Dim ret As String

        sPath = RTrim(ThatsNull(sPath))
        ret = sPath

        If sPath.Length > 0 Then
            If Right(sPath, 1) = "\" Or Right(sPath, 1) = "/" Then
                ret = sPath
            Else
                ret = sPath & "\"
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
        Return ret
    End Function

    ' 「表紙」の初期値表示のセット
    Private Sub GetCoverPriceWordDefault()
        Dim ii As Integer
        For ii = 0 To 5
            gsCoverPriceLWord(ii) = " \ " : gsCoverPriceRWord(ii) = " -"
        Next

        'Cover.INI
        Dim sXMLPath As String = mdlProc.GetLocalSettingFilePath(True)
        Dim sTemp As String
        Dim bINIExist As Boolean = False
        ' An empty settings path means no settings file, so the defaults stay.
        If Len(sXMLPath) <> 0 Then
            If UCase(mdlProc.GetXmlSettingStr(sXMLPath, "表紙", "金額表示")) = "TRUE" Then bINIExist = True
        End If
        If bINIExist = True Then
            For ii = 0 To 5
                sTemp = mdlProc.GetXmlSettingStr(sXMLPath, "表紙", "金額表示" & (ii + 1))
                If Len(sTemp) <> 0 Then
                    ' An entry is split at its first ";": "A;B" gives left "A" and right "B", and
                    ' "A;B;C" gives "A" and "B;C". An entry without ";" becomes the left word with
                    ' an empty right word. An empty entry keeps that slot's default.
                    If InStr(sTemp, ";") > 0 Then
                        gsCoverPriceLWord(ii) = Left(sTemp, InStr(sTemp, ";") - 1)
                        gsCoverPriceRWord(ii) = Mid(sTemp, InStr(sTemp, ";") + 1)
                    Else
                        gsCoverPriceLWord(ii) = sTemp
                        gsCoverPriceRWord(ii) = ""
                    End If
                End If
            Next
        End If

        For ii = 0 To 5
            gsCoverTaxLWord(ii) = "(内 消費税等 \ " : gsCoverTaxRWord(ii) = " - )"
        Next
        gsCoverTaxNoneWord = "( 消費税等含まず )"

        'Cover.INI
        bINIExist = False
        ' Same check as for the price flag, written on one line. Without a path, bINIExist stays
        ' False and the SetOption fallback below is used.
        If Len(sXMLPath) <> 0 Then If UCase(mdlProc.GetXmlSettingStr(sXMLPath, "表紙", "消費税表示")) = "TRUE" Then bINIExist = True
        If bINIExist = True Then
            For ii = 0 To 5
                sTemp = mdlProc.GetXmlSettingStr(sXMLPath, "表紙", "消費税表示" & (ii + 1))
                If Len(sTemp) <> 0 Then
                    If InStr(sTemp, ";") > 0 Then
                        gsCoverTaxLWord(ii) = Left(sTemp, InStr(sTemp, ";") - 1)
                        gsCoverTaxRWord(ii) = Mid(sTemp, InStr(sTemp, ";") + 1)
                    Else
                        gsCoverTaxLWord(ii) = sTemp
                        gsCoverTaxRWord(ii) = ""
                    End If
                End If
            Next
            ' Unlike the six slots, this value is taken as read, with no length check.
            gsCoverTaxNoneWord = mdlProc.GetXmlSettingStr(sXMLPath, "表紙", "消費税表示含まず")
        Else
            'Cover.ini で表示していなければ改めて settings.ini を確認する
            Dim sSQL As String = "SELECT [ID],[Contents] FROM SetOption WHERE [ID]=691 OR [ID]=692;"
            Dim dt As DataTable = gclsDbSet.DataTable(sSQL)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    For ii = 0 To dt.Rows.Count - 1
                        Select Case mdlProc.ThatsNullInt(dt.Rows(ii)("ID"))
                            Case 691
                                sTemp = mdlProc.ThatsNull(dt.Rows(ii)("Contents"))
                                ' ChooseItem's items 1 and 2 of Contents wrap the amount. For
                                ' items "P" and "Q", the left word becomes "(P \ " and the right
                                ' word " -Q)". Both are then copied into all six slots.
                                gsCoverTaxLWord(0) = "(" & mdlProc.ChooseItem(sTemp, 1) & " \ "
                                gsCoverTaxRWord(0) = " -" & mdlProc.ChooseItem(sTemp, 2) & ")"
                                gsCoverTaxLWord(1) = gsCoverTaxLWord(0)
                                gsCoverTaxLWord(2) = gsCoverTaxLWord(0)
                                gsCoverTaxLWord(3) = gsCoverTaxLWord(0)
                                gsCoverTaxLWord(4) = gsCoverTaxLWord(0)
                                gsCoverTaxLWord(5) = gsCoverTaxLWord(0)
                                gsCoverTaxRWord(1) = gsCoverTaxRWord(0)
                                gsCoverTaxRWord(2) = gsCoverTaxRWord(0)
                                gsCoverTaxRWord(3) = gsCoverTaxRWord(0)
                                gsCoverTaxRWord(4) = gsCoverTaxRWord(0)
                                gsCoverTaxRWord(5) = gsCoverTaxRWord(0)
                            Case 692
                                ' Row 692 is wrapped in "( " and " )". For example, "X" becomes "(
                                ' X )".
                                gsCoverTaxNoneWord = "( " & mdlProc.ThatsNull(dt.Rows(ii)("Contents")) & " )"
                        End Select
                    Next
                End If
            End If
        End If
    End Sub

    '******************************************************************************
    '  Enum
    '******************************************************************************

    Public Enum genumAppMode
        ''' <summary>
        ''' Main starts the application in eDesign. Print is the only other mode.
        ''' </summary>
        eDesign = 0
        ePrint = 1
    End Enum

    ''' <summary>
    ''' Indexes of cover-item properties. eSavePropEnd (28) divides 0..27 from the values 29..50
    ''' that follow, and eCovPropEnd closes the list.
    ''' </summary>
    Public Enum genumCovProp
        eCovPropNone = -1
        ePtn1 = 0
        ePtn2 = 1
        ePtn_Nm = 2
        ePtn3 = 3
        eFlg = 4
        eKind = 5
        eData = 6
        eFont = 7
        eFontSize = 8
        eFontBold = 9
        eX1Twip = 10
        eY1Twip = 11
        eX2Twip = 12
        eY2Twip = 13
        eLines = 14
        eAlign = 15
        eLineStyle = 16
        eSData1 = 17
        eSData2 = 18
        eSData3 = 19
        eSData4 = 20
        eSData5 = 21
        eUnderLine = 22
        eFontItalic = 23
        eForeColor = 24
        eProtect = 25
        eLogo = 26
        eItemZOrder = 27
        eSavePropEnd = 28
        eX1 = 29
        eY1 = 30
        eX2 = 31
        eY2 = 32
        eX1mm = 33
        eY1mm = 34
        eX2mm = 35
        eY2mm = 36
        eX1ShowPos = 37
        eY1ShowPos = 38
        eX2ShowPos = 39
        eY2ShowPos = 40
        eY2ShowPosReal = 41
        eY2ShowPosRealTwip = 42
        eShowTextMode = 43
        eItemTitle = 44
        eAutoHeightMode = 45
        eGridCols = 46
        eGridRows = 47
        eGridFixedRows = 48
        eGridMerge = 49
        eGridDataMode = 50
        eCovPropEnd = 51
        ' The text-valued properties among 0..27 (undo and copy keep them as text).
        ePrintText = eFont
        eFrameColor = eData
        eBackColor = eFont
    End Enum

    ' 「表紙」関連----------------------------------
    Public Enum genumCoverID
        ''' <summary>
        ''' The ids 0..29 run without gaps up to eEnd (30). The price and tax ids 81..88 lie beyond
        ''' eEnd, so a loop from 0 to eEnd never reaches them.
        ''' </summary>
        e書類名 = 0
        e書類名印刷 = 1
        e見積書No = 2
        e日付 = 3
        e宛先 = 4
        e金額 = 5
        e消費税 = 6
        eNET額 = 7
        eNETPer = 8
        e工事名 = 9
        e工事場所 = 10
        e工期 = 11
        e着工日 = 12
        e完成日 = 13
        e有効期間 = 14
        e条件 = 15
        e得意先担当 = 16
        e社内担当 = 17
        e摘要 = 18
        '  Start 2009.07.12 DATEEDIT追加
        e日付元号 = 19
        e日付年 = 20
        e日付月 = 21
        e日付日 = 22
        '  End 2009.07.12 DATEEDIT追加
        eコメント = 23      ' Start 2010.07.02 見積書コメント
        e敬称 = 24          ' Start 2011.10.06 敬称

        eFukuriPrice = 81
        eTotalPriceNotTax = 83
        eTaxPer = 85
        eTotalPriceAddTax = 86
        eTotalPriceTax = 88

        eButton日付0 = 25      'ボタン(Userコントロール)　見積書日付
        eButton日付1 = 26      'ボタン(Userコントロール)　契約書日付
        eButton日付2 = 27      'ボタン(Userコントロール)　その他日付
        eButton宛先 = 28       'ボタン(Userコントロール)　宛先
        eButton履歴 = 29       'ボタン(Userコントロール)　名前履歴

        eEnd = 30

        ' CoverDBのColumn名
        ' Cover　： TableName
        ' ID　： ID
        ' Name　： Title
        ' SizeX　：サイズ横
        ' SizeY　：サイズ縦

    End Enum

    ' 「表紙アイテムＤＢ」Table関連
    Public Enum genumCoverItemKind
        ''' <summary>
        ''' eEnd (100) is the sentinel above the kinds this program uses. eNone is -1, below all of
        ''' them.
        ''' </summary>
        eNone = -1      ' 設定なし
        eLine = 0      ' Line
        eTextDB = 1      ' TextDB(表紙) LpCoDATAテーブル
        eGridT = 97     ' Grid
        ePicture = 98     ' Picture
        eText = 99     ' Text
        eEnd = 100     ' 番人
        ' Kinds of the other estimate products; numbered past 899, so no item of this program is one.
        eBuf = 901
        eZenhanText = 902
        eKouhanText = 903
        eGridH = 904
        eGridP = 905
        eSyuruiDef1 = 906
        eSyuruiDef2 = 907
        eDpfNo = 908
        eSyukanNo = 909
        eOption = 910
        eLogo = 911
        eVB_99 = 912
        eSyubetu99 = 913
    End Enum
    Public Enum genumCoverItemLineFlg
        ''' <summary>
        ''' No value 1 exists: 0 means text, 2 a line and 3 a box.
        ''' </summary>
        eNone = 0       ' Lineなし(Text)
        eLine = 2      ' 線
        eBox = 3      ' 四角
    End Enum

    Public Enum genumCoverPrintID
        ''' <summary>
        ''' Numbering starts at 1 and skips 9, so the values cannot be used as zero-based array
        ''' indexes. The 81..89 ids come in U/L pairs past eEnd.
        ''' </summary>
        e書類名 = 1
        e宛先 = 2
        e金額 = 3
        e消費税 = 4
        eNet額 = 5
        e工事名 = 6
        e工事場所 = 7
        e工期 = 8
        e有効期間 = 10
        e条件 = 11
        eコメント = 12
        e社内担当 = 13
        e日付 = 14
        e見積No = 15
        e摘要 = 16
        e着工日 = 17
        e完成日 = 18
        eNetPer = 19
        e相手担当 = 20
        e波線 = 21
        e敬称 = 22
        e下段書類名 = 23
        e元号 = 24
        e金額と消費税 = 25
        e書類名選択用 = 26
        e下段金額 = 27
        e下段消費税 = 28
        e下段Net額 = 29
        e下段NetPer = 30
        eEnd = 31
        eFukuriPriceU = 81
        eFukuriPriceL = 82
        eTotalPriceNotTaxU = 83
        eTotalPriceNotTaxL = 84
        eTaxPer = 85
        eTotalPriceAddTaxU = 86
        eTotalPriceAddTaxL = 87
        eTotalPriceTaxU = 88
        eTotalPriceTaxL = 89
    End Enum

    Public Enum genumCoverSyoruiType
        eNothing = -1
        eMitumori = 0
        eSeikyu = 1
        eTyumon = 2
        eJikou = 3
        eItaku = 4
        eUke = 5
        ' S_DATA5 11 (by its place before 12..16 = eSeikyu..eUke)
        eAll = eMitumori
    End Enum

    Public Enum genumDragFlag
        ''' <summary>
        ''' The type of geDragFlag. eNot (-1) sits below the zero state.
        ''' </summary>
        eNot = -1
        eZero = 0
        eDrag = 1
    End Enum

    Public Enum genumGridLine
        ePLeft = 0
        ePTop = 1
        ePRight = 2
        ePBottom = 3
        ePVertical = 4
        ePHorizontal = 5
        ePCellData = 6
        ePEnd = 7
    End Enum

    Public Enum genumGridMode
        eMove = 0
        eProp = 1
        ePrintEdit = 2
        eInit = 3
    End Enum

    Public Enum genumGridProp
        eFontName = 0
        eFontSize = 1
        eFontBold = 2
        eFontItalic = 3
        eAlign = 4
        eForeColor = 5
        eBackColor = 6
        eCellData = 7
        eLineWidth = 8
        eLineColor = 9
        eEnd = 10
    End Enum

    Public Enum genumHeadSyoruiType
        eNothing = -1
        eHyojyun = 0
        eJikou = 1
        eYobi1 = 2
        eYobi2 = 3
    End Enum

    Public Enum genumHelpId
        ''' <summary>
        ''' Help topic codes kept in geHelpID, grouped by tens with the edit-item topics at 101 and
        ''' up.
        ''' </summary>
        eNone = 1
        eEdit = 11
        ePreview = 21
        eStyle = 31
        eOption = 41
        ePropData = 51
        ePropText = 52
        ePropLine = 53
        ePropPic = 54
        eTool = 61
        eEditCoverItem = 101
        eEditCoverItemKind = 111
        ePrinterSetting = 112
    End Enum

    Public Enum genumLpWorkHead
        ''' <summary>
        ''' Column indexes 0..63. eHeadEnd (64) equals the number of columns before it.
        ''' </summary>
        eHeadHeadNo = 0
        eHeadID = 1
        eHeadCode = 2
        eHeadReCode = 3
        eHeadNowCode = 4
        eHeadLevel0 = 5
        eHeadLevel1 = 6
        eHeadLevel2 = 7
        eHeadLevel3 = 8
        eHeadName = 9
        eHeadStand = 10
        eHeadUnit = 11
        eHeadQuantity1 = 12
        eHeadPrice1 = 13
        eHeadTotal1 = 14
        eHeadQuantity2 = 15
        eHeadPrice2 = 16
        eHeadTotal2 = 17
        eHeadQuantity3 = 18
        eHeadPrice3 = 19
        eHeadTotal3 = 20
        eHeadQuantity4 = 21
        eHeadPrice4 = 22
        eHeadTotal4 = 23
        eHeadFPrice1 = 24
        eHeadFTotal1 = 25
        eHeadFPrice2 = 26
        eHeadFTotal2 = 27
        eHeadFPrice3 = 28
        eHeadFTotal3 = 29
        eHeadFPrice4 = 30
        eHeadFTotal4 = 31
        eHeadSPrice1 = 32
        eHeadSTotal1 = 33
        eHeadSPrice2 = 34
        eHeadSTotal2 = 35
        eHeadSPrice3 = 36
        eHeadSTotal3 = 37
        eHeadSPrice4 = 38
        eHeadSTotal4 = 39
        eHeadZPrice1 = 40
        eHeadZTotal1 = 41
        eHeadZPrice2 = 42
        eHeadZTotal2 = 43
        eHeadZPrice3 = 44
        eHeadZTotal3 = 45
        eHeadZPrice4 = 46
        eHeadZTotal4 = 47
        eHeadOutLine1 = 48
        eHeadOutLine2 = 49
        eHeadOutLine3 = 50
        eHeadOutLine4 = 51
        eHeadOutLine5 = 52
        eHeadOutLine6 = 53
        eHeadOutLine7 = 54
        eHeadOutLine8 = 55
        eHeadhStand1 = 56
        eHeadhStand2 = 57
        eHeadUserCode = 58
        eHeadReference = 59
        eHeadMakeday = 60
        eHeadNewReCode = 61
        eHeadNewNowCode = 62
        eHeadChangeFlg = 63
        eHeadEnd = 64
    End Enum

    Public Enum genumPrintOption
        ''' <summary>
        ''' Codes with gaps between them (for example 603 is followed by 613), so they cannot be
        ''' looped over as a range.
        ''' </summary>
        eA4orB5 = 601
        eOrientation = 602
        eCopies = 603
        eForeColorLower = 613
        eHeaderFontName = 631
        eFontName = 632
        eFooterFontName = 633
        eHeaderFontSize = 634
        eFontSize = 635
        eFooterFontSize = 636
        eHeaderFontBold = 637
        eHeaderFontUnderline = 638
        eRowHeightPerH = 639
        ePrintColor = 640
        eForeColor = 641
        eGridColor = 642
        eMarginTop = 643
        eMarginBottom = 644
        eMarginLeft = 645
        eMarginRight = 646
        eShowPageNo = 647
        eHidePrice = 649
        eHideCoverDate = 652
        eHeadPageBreak = 654
        eHeadPageBreakLevel = 655
        eCoverStyle = 658
        eTanpyoStyle = 659
        eTanpyoHeadStyle = 660
        eNameOrientation = 661
        eConvertWide = 662
        eStandIndent = 663
        eDecimalSpecify = 664
        eRowHeightPerV = 665
        eLineInner = 667
        eLineOuter = 668
        eBackColorLowerPaintMono = 687
        eBackColorLowerMono = 688
        eBackColorLowerColor = 689
    End Enum

    ' 表400 の 「書類」-----------------------------
    Public Structure mtypPrintStyle
        ''' <summary>
        ''' The layout of gtPrintStyle. The physical sizes are in 0.01 mm units and, like the real
        ''' sizes in mm, ignore orientation.
        ''' </summary>
        Dim sStyleName As String
        Dim ePrintSize As genumPrintSize
        Dim ePrintOrientation As genumPrintOrientation
        Dim ePrintPageType As genumPrintPage
        Dim nPrintPages As Integer      '印刷ページ数
        Dim l1stPageRows As Integer     '表紙の行数
        Dim l1stDataMode As Integer     '表紙のデータ内容
        Dim l2ndPageRows As Integer     '表紙2の行数
        Dim l2ndDataMode As Integer     '表紙2のデータ内容
        Dim nPageWidth As Integer       '用紙サイズ　幅
        Dim nPageHeight As Integer      '用紙サイズ　高さ
        Dim nPhysicalPageWidth As Integer   'プリンタの印刷可能な用紙幅 (ペーパー・サイズ・チェック用) 100マイクロメートル 単位 【縦 横 に関わりなく】
        Dim nPhysicalPageHeight As Integer   'プリンタの印刷可能な用紙高さ (ペーパー・サイズ・チェック用) 100マイクロメートル 単位 【縦 横 に関わりなく】
        Dim nPageWidthRealMm As Decimal     '実際の物理的用紙サイズ　幅 【縦 横 に関わりなく】
        Dim nPageHeightRealMm As Decimal     '実際の物理的用紙サイズ　高さ 【縦 横 に関わりなく】
    End Structure
    Public Enum genumPrintSize
        ''' <summary>
        ''' No explicit values are given, so eA4 is 0 and eB5 is 1.
        ''' </summary>
        eA4
        eB5
    End Enum
    Public Enum genumPrintOrientation
        ''' <summary>
        ''' Starts at 1. A zero-initialised field therefore holds neither orientation.
        ''' </summary>
        eTate = 1
        eYoko = 2
    End Enum
    Public Enum genumPrintPage
        e1Page = 0
        e2PageSameStyle = 1
        e2PageOtherStyle = 2
    End Enum

    Public Enum genumToolButton
        ''' <summary>
        ''' eSelect is an alias of ePointer (0). eEnd (9) counts the buttons from 0 to 8.
        ''' </summary>
        ePointer = 0
        eText = 1
        eTextDB = 2
        eLine = 3
        eRect = 4
        ePicture = 5
        eGrid = 6
        eGridDB = 7
        ePage = 8
        eEnd = 9
        eSelect = ePointer
    End Enum

    Public Enum genumUndoFlag
        eUndoNone = 0
        eUndoMove = 1
        eUndoProp = 2
        eUndoAddCtr = 3
        eUndoDelCtr = 4
        eUndoOrder = 5
    End Enum

    Public Enum genumUserMode
        ''' <summary>
        ''' Main sets eModeDev when a staff marker file exists and eModeUser otherwise.
        ''' </summary>
        eModeUser = 1
        eModeDev = 2
    End Enum

    ' Handle bits of FormTop.ShowEdge: 2 = top-left, 32 = bottom-right, the rest between them.
    Public Enum genumEdgeDirection
        eTopLeft = 2
        eCentral = 477
        eBottomRight = 32
    End Enum

    ' LineStyle 0..4 = 実線/破線/点線/一点鎖線/二点鎖線
    Public Enum eBorderStyle
        FbsSolid = 0
        FbsDash = 1
        FbsDot = 2
        FbsDashDot = 3
        FbsDashDotDot = 4
        FbsNull = 5
        FbsInsideSolid = 6
    End Enum

    ' Align 0..3 = 左/右/中央/均等
    Public Enum eCoverAlign
        eaLeft = 0
        eaRight = 1
        eaCenter = 2
        eaAvg = 3
    End Enum

    ' A line's Align: 0 top-left to bottom-right, otherwise bottom-left to top-right.
    Public Enum eLineMuki
        eLeftRight = 0
        eUpDown = 1
    End Enum

    ' Flg of a line item: 2 a straight line (3 a box).
    Public Enum eCoverPicLine
        eplLines = 2
    End Enum

    Public Enum genumDispMode
        ''' <summary>
        ''' Defined from genumWorkMode, so eNormal equals eDesign (0).
        ''' </summary>
        eNormal = genumWorkMode.eDesign
    End Enum

    Public Enum genumCoverItemAlign
        eLeft = 0
    End Enum

    Public Enum genumWorkMode
        ''' <summary>
        ''' Main starts in eDesign. Values run 0..3 without gaps.
        ''' </summary>
        eDesign = 0
        eInput = 1
        ePreview = 2
        eKidou = 3
    End Enum

End Module
