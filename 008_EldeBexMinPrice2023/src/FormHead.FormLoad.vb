' Prepares the main form: it builds the application path, opens the settings, criteria, expense
' and work databases, sets many global defaults, lays out the grids and records control positions
' before optionally opening a file named on the command line. The settings button lets the user
' pick another expense data folder, repoints the expense and criteria connections and
' reinitializes data while keeping the construction order, name, price and calculation choices.
' The grid routines give each C1FlexGrid its header captions, column names, visibility and
' alignment. Each routine uses On Error Resume Next, so a failing step is skipped and the error is
' cleared at the end.
Imports C1.Win.C1FlexGrid

Partial Friend Class FormHead
    Inherits System.Windows.Forms.Form

#Region "フォーム制御"
    ''' <summary>
    ''' フォームロード時の処理
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub FormHead_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any failing step, such as a missing template file, is skipped and loading continues; the
        ' error is cleared at the end of the handler.
        On Error Resume Next

        Dim index As Integer

        Me.Text = My.Application.Info.Title
        gsAppPath = My.Application.Info.DirectoryPath
        ' Adds a trailing backslash so that appending "File\" or "Help\MinPrice.chm" gives a valid
        ' path; for example "C:\App" becomes "C:\App\".
        If Microsoft.VisualBasic.Right(gsAppPath, 1) <> "\" Then
            gsAppPath = gsAppPath & "\"
        End If

        ' These three calls run before any connection path below is assigned.
        Call MakeInstanceClassDB()
        Call MakeInstanceClassWork()
        Call InitWorkDataSet()

        '他のアプリと作業ファイルが被らないように、Fileフォルダに保存する
        gsDbPathWork = gsAppPath & "File\"

        '経費年度の確認
        gclsDbSet.ConnectionPath = gsDbPathWork & "LpSetMinPrice.mdb"
        ' The settings database sits in the File folder, so gsDbPathWork must be assigned before
        ' this path is built.
        gclsDbSet.ConnectionOpen("FirstTime", False)

        ' An empty result counts as failure: a message is shown and the form closes, and Exit Sub
        ' stops every later database, grid and layout step.
        gsDbPathMasta = GetDbPath2()
        If gsDbPathMasta = "" Then
            Call MsgBox("経費データベースを開くことができませんでした。処理を中止します。", MsgBoxStyle.OkOnly, "確認メッセージ")
            Me.Close()
            Exit Sub
        Else
            Call SetTitleText()
            ' The criteria and expense databases come from the chosen master folder, not from the
            ' File folder that holds the settings and work files.
            gclsDbCri.ConnectionPath = gsDbPathMasta & "LpCri.mdb"
            gclsDbCri.ConnectionOpen("FirstTime", False)

            gclsDbExp.ConnectionPath = gsDbPathMasta & "LpExp.mdb"
            gclsDbExp.ConnectionOpen("FirstTime", False)

        End If

        '作業用のダイレクトデータベース
        '元々ワークファイルを壊す原因がわかっていないので全面的な以降をした為
        If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") = True Then
            ' Removes any existing work file so the run starts from a fresh copy of the empty
            ' template. If deletion fails, the file still exists, the copy below is skipped and
            ' the old file is opened.
            Call DeleteFile10Times(gsDbPathWork & "LpWorkMinPrice.mdb")
        End If
        If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") = False Then
            Call System.IO.File.Copy(gsDbPathWork & "LpEmptyMinPrice.mdb", gsDbPathWork & "LpWorkMinPrice.mdb")
        End If

        ' The work connection is opened only after the delete and copy steps above, so it points
        ' at the newly prepared file.
        gclsDbWork.ConnectionPath = gsDbPathWork & "LpWorkMinPrice.mdb"
        gclsDbWork.ConnectionOpen("FirstTime", False)

        'ヘルプファイルの指定
        HelpProv.HelpNamespace = gsAppPath & "Help\MinPrice.chm"

        ''キーマン起動の為の処理
        HelpProv.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        HelpProv.SetHelpKeyword(Me, CStr(111))

        ''高さと幅の倍率を共通変数に保持
        gDispMagH = GroupMain1.Height / 460
        ' The scale factors compare the group box with a base size of 646 by 460. For example, a
        ' width of 969 gives 969 / 646 = 1.5.
        gDispMagW = GroupMain1.Width / 646
        gDispWidth = GroupMain1.Width

        'タイトルバーの高さ
        gnTitleHeight = Me.Height - Me.ClientRectangle.Height

        '工事項目
        gSetPos(1) = 1

        '工事項目
        gGridRows(1) = 100 + 1

        '価格表示しない
        geExp = GEnumExpCalcMode.eNone
        '最低価格行数管理変数
        mlMinPriceBigIndex = -1

        '本工事の価格試算方法を初期化
        meConstCalcMethod = genumConstCalcMethod.e予定価格税抜
        '一般管理費等の調整誤差は初期化
        meAdjustError = genumAdjustError.eNone
        '2009/12/27追加
        gnUseCriNo(0, 0) = 1   '見出し：大文字
        gnUseCriNo(0, 1) = 2   '見出し：小文字

        gnUseCriNo(1, 0) = 1   '見出し：大文字
        gnUseCriNo(1, 1) = 2   '見出し：小文字

        gnUseCriNo(2, 0) = 1   '見出し：大文字
        gnUseCriNo(2, 1) = 2   '見出し：小文字

        '設定ファイル --------------------------------------------------
        'オートポジオン--使用する
        gMoveWay(0) = 3
        '計算方法, 勾配, 切土, 積土, ロック(丁張用)
        gMoveWay(1) = 0
        gMoveWay(3) = 1
        gMoveWay(4) = 0
        gMoveWay(6) = 1
        gMoveWay(7) = 1
        '消費税率
        gcSyouhizei = 8

        gnSyouhizeiRound = 0

        '残り数量区分
        gnCboItem(0) = 1

        '金額端数処理方法
        gnCboItem(1) = 3

        '消費税率
        Dim sSql As String
        ' The tax rate is stored as SetOption row ID 7, and a null Result reads as 0. If the row
        ' is missing, the default 8 is inserted so that the next start finds it.
        Using rs As DataTable = gclsDbSet.DataTable("SELECT * FROM SetOption WHERE [ID]=7")
            If rs IsNot Nothing AndAlso rs.Rows.Count > 0 Then
                gcSyouhizei = ThatsNullNum(rs.Rows(0).Item("Result"), 0D)
            Else
                gcSyouhizei = 8
                ' The value is joined into the SQL text through ThatsNull, not passed as a
                ' parameter.
                sSql = "INSERT INTO SetOption ([ID],[Result],[Contents],[Comment]) VALUES (7," & ThatsNull(gcSyouhizei) & ", '','')"
                gclsDbSet.Execute(sSql)
            End If
        End Using

        '①印刷の設定 --------------------------------------------
        '総括表を印刷する
        gMoveWay(12) = 0
        '最低制限価格の予定価格の比率
        gMoveWay(15) = 100
        '下請区分による計算区分--下請けの計算区分表示
        gMoveWay(16) = 3
        '工事区分の表示
        gMoveWay(17) = 1
        '価格タイトルの表示
        gMoveWay(18) = 1
        '経費区分の表示
        gMoveWay(19) = 1
        gMoveWay(20) = 0
        gMoveWay(21) = 0
        gMoveWay(22) = 213
        gMoveWay(23) = 1
        gMoveWay(24) = 0
        gMoveWay(25) = 0
        gMoveWay(26) = 0
        gMoveWay(27) = 1
        gMoveWay(28) = 1
        gMoveWay(29) = 0
        gMoveWay(30) = 0
        gMoveWay(31) = 0
        gMoveWay(32) = 0
        gMoveWay(33) = 0
        gMoveWay(34) = 1

        'グリッド　行の高さ
        If gMoveWay(12) <> 0 Then
            ' Both branches assign 15, so the row height is 15 whatever gMoveWay(12) holds.
            gGridHeight = 15
        Else
            gGridHeight = 15
        End If

        ' 色設定
        Start_Color_Value_Set()

        GetWordSet()

        ' 列数指定
        GridHead0.Cols.Count = 11
        ' These counts give GridHead1 61 columns and GridHead2 18 columns.
        GridHead1.Cols.Count = 18 + 43
        GridHead2.Cols.Count = 17 + 1

        ' The header grids are built in eKousyu mode with index 0. ResizeForm runs only after
        ' every grid has its columns set up.
        Call DispInitGridHead0(GEnumOptMain.eKousyu, 0)
        Call DispInitGridHead1(GEnumOptMain.eKousyu, 0)
        Call DispInitGridHead2(GEnumOptMain.eKousyu, 0)
        Call ReSizeGridHead(GEnumOptMain.eKousyu, 0)
        Call DispInitGridFixed(GEnumOptMain.eKousyu)
        Call DispInitGridMinPrice()
        Call ResizeForm(GEnumOptMain.eKousyu)

        ' The client size after ResizeForm is kept as the baseline size.
        mlFormWidth = Me.ClientRectangle.Width
        mlFormHeight = Me.ClientRectangle.Height

        'フォーム上のコントロールが設定された時の位置情報を保持
        ReDim mtControlRect(Controls.Count - 1)

        ' Position and size are stored in the same order as the Controls collection, so each entry
        ' matches a control only while that collection stays unchanged.
        For index = 0 To Controls.Count - 1
            mtControlRect(index).X = Controls(index).Left
            mtControlRect(index).Y = Controls(index).Top
            mtControlRect(index).Width = Controls(index).Width
            mtControlRect(index).Height = Controls(index).Height

        Next

        mnGridFixedWidthBefore = GridFixed.Width

        ' When the marker file _MakeDemoMode exists, the window is set to a normal 814 by 607 size
        ' and centred. Top and left are the working-area origin plus half the space left over in
        ' each direction.
        If System.IO.File.Exists(gsAppPath & "_MakeDemoMode") = True Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            Me.Height = 607
            Me.Width = 814
            Me.Top = System.Windows.Forms.Screen.GetWorkingArea(Me).Top + ThatsNullInt((System.Windows.Forms.Screen.GetWorkingArea(Me).Height - Me.Height) / 2)
            Me.Left = System.Windows.Forms.Screen.GetWorkingArea(Me).Left + ThatsNullInt((System.Windows.Forms.Screen.GetWorkingArea(Me).Width - Me.Width) / 2)
        End If

        '21.11.26 追加
        Call SetLabelInfomation()
        Call SetEnabledButton()

        ' The edited flag is cleared after all setup and before the optional command-line load.
        mbEdited = False

        Dim SCmd As String() = System.Environment.GetCommandLineArgs()
        ' Argument 0 is the program path, so argument 1 is the first user argument. It is loaded
        ' only if the file exists and its extension equals ".MLMP" after upper-casing, so ".mlmp"
        ' also matches.
        If SCmd.Length > 1 AndAlso (ThatsNull(SCmd(1)).Length > 0) Then
            If (System.IO.File.Exists(SCmd(1)) AndAlso System.IO.Path.GetExtension(SCmd(1)).ToUpper = ".MLMP") Then
                Call LoadFile(SCmd(1))
            End If
        End If
        ''エラーが発生しているなら
        If Err.Number <> 0 Then
            ''エラーをクリアする
            Err.Clear()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Switches the expense data folder chosen in DialogFileOpen and reinitializes the data.
    ''' </summary>
    Private Sub ButtonSetting_Click(sender As Object, e As EventArgs) Handles ButtonSetting.Click
        On Error Resume Next

        Dim frm As New DialogFileOpen
        frm.Cancel = False
        frm.Explain = "使用する経費データを選択してください。" & vbCrLf _
            & "※経費条件や基準価格などは初期化されます。"
        ' The dialog starts at the folder saved under the key 制限価格DbPath2, which is the same key
        ' written below.
        frm.MdbDir = GetDBSettingStrValue(1, "制限価格DbPath2", False, "")
        frm.ShowDialog()

        If frm.Cancel = False Then
            Dim sConstOrder As String
            Dim sConstName As String
            Dim cConstPrice As Decimal
            Dim eConstCalcMethod As genumConstCalcMethod
            Dim eAdjustError As genumAdjustError

            gsKeihiNendo = frm.MdbDir
            ' The chosen name becomes a subfolder of File, and both database paths are rebuilt
            ' from it.
            gsDbPathMasta = gsAppPath & "File\" & gsKeihiNendo & "\"

            ' Each connection is closed before its path changes; this handler only closes them and
            ' sets the new paths.
            gclsDbExp.ConnectionClose("", True)
            gclsDbExp.ConnectionPath = gsDbPathMasta & "LpExp.mdb"
            gclsDbCri.ConnectionClose("", True)
            gclsDbCri.ConnectionPath = gsDbPathMasta & "LpCri.mdb"
            Call SaveDBSetting(1, "制限価格DbPath2", gsKeihiNendo, -999999999D, False)
            Call SetTitleText()
            ' These five values are copied before InitData and restored after it, so they survive
            ' the reset while the other conditions are reinitialized, as the dialog text warns.
            sConstOrder = msConstOrder
            sConstName = msConstName
            cConstPrice = mcConstPrice
            eConstCalcMethod = meConstCalcMethod
            eAdjustError = meAdjustError
            Call InitData()
            msConstOrder = sConstOrder
            msConstName = sConstName
            mcConstPrice = cConstPrice
            meConstCalcMethod = eConstCalcMethod
            meAdjustError = eAdjustError
            Call SetLabelInfomation()
            Call SetEnabledButton()
        End If
        ' The dialog is closed and disposed whether or not the user cancelled.
        frm.Close()
        frm.Dispose()

        'エラーが発生しているなら
        If Err.Number <> 0 Then
            'エラーをクリアする
            Err.Clear()
        End If
    End Sub

#Region "フォーム制御"
    ''' <summary>
    ''' GridMinPriceの表示初期化
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DispInitGridMinPrice()
        On Error Resume Next


        ' GridExplain gets two columns with no rows: a fixed, centred label column 80 wide and a
        ' left-aligned text column that stretches to fill the grid.
        With GridExplain
            .Rows.Count = 0
            .Cols.Count = 2
            .Cols.Fixed = 1
            .Cols(0).Width = 80
            .ExtendLastCol = True
            .Cols(0).TextAlign = TextAlignEnum.CenterCenter
            .Cols(1).TextAlign = TextAlignEnum.LeftCenter

        End With

        'エラーが発生しているなら
        If Err.Number <> 0 Then
            'エラーをクリアする
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' グリッド２の列の見出しを表示する
    ''' </summary>
    ''' <param name="enTaget">Mode</param>
    ''' <remarks></remarks>
    Private Sub DispInitGridFixed(ByVal enTaget As GEnumOptMain)
        ' Sets up the single header row of GridFixed at twice the grid row height. With row
        ' merging on, adjacent equal captions such as the four 工種名 cells or the two 数 量 cells
        ' display as one cell.
        On Error Resume Next

        Dim nc As Short     'Column Index

        With GridFixed
            .Rows.Count = 1
            .Rows(0).Height = gGridHeight * 2
            ' 行を結合する
            .AllowMerging = AllowMergingEnum.RestrictRows
            ' Fixedﾍｯﾀﾞｰ行は行単位に結合する
            .Rows(0).AllowMerging = True
            '見出し行の設定
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
            ' タイトル設定
            .Item(0, 0) = ""
            .Item(0, 1) = "工種名"
            .Item(0, 2) = "工種名"
            .Item(0, 3) = "工種名"
            .Item(0, 4) = "工種名"
            .Item(0, 5) = "名　　　称"
            .Item(0, 6) = "規　　　格"
            .Item(0, 7) = "単位"
            '
            .Item(0, 8) = "数 量"   '2009/12/08  変更
            .Item(0, 9) = "数 量"   '2009/12/08  変更
            .Item(0, 10) = "単　価"  '2009/12/08  追加
            .Item(0, 11) = "金　額"    '2009/12/08  追加
            ' Columns 17 to 19 are captioned after column 11. Columns 12 to 16 keep their captions
            ' but are hidden below.
            .Item(0, 17) = "摘 要1"     '13/4/1 追加
            .Item(0, 18) = "摘　要"     '2009/12/08  追加
            .Item(0, 19) = "雑費"

            .Item(0, 12) = "ﾕﾆｯﾄﾌﾟﾗｲｽ"
            .Item(0, 13) = "金　額"
            .Item(0, 14) = "直接工事費"
            .Item(0, 15) = "共通仮設費" & vbCrLf & "(一部)"
            .Item(0, 16) = "現場管理費"
            ' The 雑費 column is visible only in the eVal and eValInp modes.
            .Cols(19).Visible = (enTaget = GEnumOptMain.eVal Or enTaget = GEnumOptMain.eValInp)

            .Cols(12).Visible = False
            .Cols(13).Visible = False
            .Cols(14).Visible = False
            .Cols(15).Visible = False
            .Cols(16).Visible = False

            Call StartColWidthSet(enTaget) '2010/01/13 追加

            Call StartColSizeSet(enTaget) '2010/01/13 追加
            ' Alignment is chosen by column name, so the names must already be set when this loop
            ' runs. Any column whose name is not listed is left-aligned.
            For nc = 0 To .Cols.Count - 1
                Select Case .Cols.Item(nc).Name
                    Case "No", "IntQuant", "ReQuant", "Price", "Total", "Quant1", "Price1", "Total1", "Quant2", "Price2", "Total2", "Quant3", "Price3", "Total3", "Quant4", "Price4", "Total4", "FPrice"
                        .Cols(nc).TextAlign = TextAlignEnum.RightCenter
                    Case "Unit"
                        .Cols(nc).TextAlign = TextAlignEnum.CenterCenter
                    Case Else
                        .Cols(nc).TextAlign = TextAlignEnum.LeftCenter
                End Select
            Next
            ' Calls the resize handler directly with row and column 0 so its layout logic runs
            ' once after the widths are set.
            Call GridFixed_AfterUserResize(GridFixed, New RowColEventArgs(0, 0))

        End With

        'エラーが発生しているなら
        If Err.Number <> 0 Then
            'エラーをクリアする
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 見出し行の設定
    ''' </summary>
    ''' <param name="enTaget">Mode</param>
    ''' <param name="nIndex">Index</param>
    ''' <remarks></remarks>
    Private Sub DispInitGridHead0(ByRef enTaget As GEnumOptMain, ByRef nIndex As Integer)

        On Error Resume Next

        With GridHead0
            'Mode Data
            .Rows.Count = gGridRows(enTaget)
            '見出し行の設定 
            .Item(0, 0) = ""
            ' Each header column gets both a caption and a Name; the alignment loop below matches
            ' on Name.
            .Cols(0).Name = "No"
            .Item(0, 1) = "Code"
            .Cols(1).Name = "Code"
            .Item(0, 2) = "ReCode"
            .Cols(2).Name = "ReCode"
            .Item(0, 3) = "NowCode"
            .Cols(3).Name = "NowCode"
            .Item(0, 4) = "工種名"
            .Cols(4).Name = "Level1"
            .Item(0, 5) = "工種名"
            .Cols(5).Name = "Level2"
            .Item(0, 6) = "工種名"
            .Cols(6).Name = "Level3"
            .Item(0, 7) = "工種名"
            .Cols(7).Name = "Level4"
            .Item(0, 8) = "名　　　称"
            .Cols(8).Name = "Name"
            .Item(0, 9) = "規　　　格"
            .Cols(9).Name = "Stand"
            .Item(0, 10) = "単位"
            .Cols(10).Name = "Unit"
            'グリッドの高さを設定()
            Call SetGridAllColWidth(.Cols, 0)
            ' Every row is twice the grid height, which is 30 with the value of 15 set at load.
            Call SetGridAllRowHeight(.Rows, gGridHeight * 2)
            Call NumberSet(GridHead0)
            Call SetGridHeadBackColor(1, 0, 0, enTaget)

            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
            For tmpcno As Integer = 0 To .Cols.Count - 1
                Select Case .Cols.Item(tmpcno).Name
                    Case "Name", "Stand"
                        ' Name and Stand text is anchored at the top left so wrapped text in the
                        ' double-height rows starts at the top.
                        .Cols(tmpcno).TextAlign = TextAlignEnum.LeftTop
                    Case "Unit"
                        .Cols(tmpcno).TextAlign = TextAlignEnum.CenterCenter
                    Case "No"
                        .Cols(tmpcno).TextAlign = TextAlignEnum.RightCenter
                    Case Else
                        .Cols(tmpcno).TextAlign = TextAlignEnum.LeftCenter
                End Select
            Next

            ' Custom merging leaves it to the grid's own merge logic to decide which cells join,
            ' instead of merging every equal neighbour.
            .AllowMerging = AllowMergingEnum.Custom
        End With

        'エラーが発生しているなら
        If Err.Number <> 0 Then
            'エラーをクリアする
            Err.Clear()
        End If
    End Sub
#End Region

End Class
