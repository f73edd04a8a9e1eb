' Carries data files (.mdb, .ini and .xml) from a source install into the target install, or
' restores them from .old copies suffixed with gsToday, in eight steps: cover, settings, estimate
' index, box, expense, unit price, composite price and related words. HikitugiFukugen picks the
' mode from geHikitugiType, shows frmWait and calls the steps in a fixed order. Each step fills
' the paths and years of one converter object, may back up the target files under the msDay
' suffix, calls OldToNew or OldToNewLastYear, and moves frmWait's percentage forward. All steps
' read msDay and many global flags and paths that must be set before HikitugiFukugen is called.
Imports System.IO

Module mdlHikitugi

    ''' <summary>
    ''' Backup suffix for this run in yyyyMMddHHmm form. HikitugiFukugen sets it once, before any
    ''' step runs, and every step appends it to the backups it writes, for example LpSet followed by
    ''' the twelve digits and .old. Its resolution is one minute, so two runs within the same minute
    ''' share the same backup names.
    ''' </summary>
    Private msDay As String

    '----------------------------------------------------------------------
    '機能：引継または復元
    '
    '返値：無し
    '----------------------------------------------------------------------
    Friend Sub HikitugiFukugen()
        ' Each step traps its own errors with On Error GoTo ErrHandle and passes them on. A failure
        ' inside a step ends only that step and skips its closing SetPercent; StepErr keeps the
        ' first one and the run goes on with the next step. That error's message then takes the
        ' place of the end dialog. Outside the steps errors are skipped, and Err is cleared at the
        ' end so no caller ever sees an error.
        Dim exStepErr As Exception = Nothing
        On Error Resume Next

        ' Taken once so that every backup from this run carries the same suffix. Because a second
        ' run in the same minute reuses these names, each step deletes an existing backup before
        ' copying over it.
        msDay = Format(Now, "yyyyMMddHHmm")

        'ウィンドウオブジェクトの生成(2021) STR
        frmWait = New FormWait()
        'ウィンドウオブジェクトの生成(2021) STR


        Select Case geHikitugiType
            ' Carry-over mode. The wait form is owned by frmTargetFile2. The steps run in an order
            ' whose progress spans follow one another: cover 0–1, settings 1–5, estimate index
            ' 6–10, box 11–13, expense 14–23, unit price 24–50, composite price 51–90 and related
            ' words 90–100.
            Case genmHikitugiType.insHikitugi
                '表示(2021) STR
                frmWait.Show(frmTargetFile2)
                '表示(2021) STR
                On Error GoTo StepErr

                '表紙データ（LpCover.mdb）（LpCoverUser.mdb）**********************
                HikitugiCov()
                ' Lets the message loop run between steps so the wait form repaints with the text
                ' and percentage the step just set. After a step failure, StepErr's Resume Next
                ' also lands on this call.
                System.Windows.Forms.Application.DoEvents()
                '表紙データ（LpCover.mdb）（LpCoverUser.mdb）**********************

                '設定データ（LpNumber.ini）（CSVConv.ini）
                'マイドキュメント ※多段階単価設定一覧        LpSetMinPrice.mdb
                '*****************************************************************
                HikitugiSet()
                System.Windows.Forms.Application.DoEvents()
                '設定データ（LpNumber.ini）（CSVConv.ini）
                'マイドキュメント ※多段階単価設定一覧        LpSetMinPrice.mdb
                '*****************************************************************

                '見積テンプレートフォルダ内 LpEstBase.mdb, LpEstWork.mdb, LpDetail.mdb
                '設定データ（LpDetail.mdb）
                '*****************************************************************
                HikitugiEst()
                System.Windows.Forms.Application.DoEvents()
                '設定データ（LpDetail.mdb）
                '*****************************************************************

                '台帳項目設定、書式設定（LpBox.mdb）
                '内訳書式設定内訳項目書式設定 内訳出力設定 派生ボックス設定
                '*****************************************************************
                HikitugiBox()
                System.Windows.Forms.Application.DoEvents()
                '台帳項目設定、書式設定（LpBox.mdb）
                '内訳書式設定内訳項目書式設定 内訳出力設定 派生ボックス設定
                '*****************************************************************

                '出力順設定等（LpExp.mdb）
                '*****************************************************************
                HikitugiExp()
                System.Windows.Forms.Application.DoEvents()
                '出力順設定等（LpExp.mdb）
                '*****************************************************************

                '単価データ（フォルダ内にすべてコピー）（LpCri.mdb）
                '*****************************************************************
                HikitugiCri()
                System.Windows.Forms.Application.DoEvents()
                '単価データ（フォルダ内にすべてコピー）（LpCri.mdb）
                '*****************************************************************

                '代価データ（フォルダ内にすべてコピー）（LpVal.mdb）
                '*****************************************************************
                HikitugiVal()
                System.Windows.Forms.Application.DoEvents()
                '代価データ（フォルダ内にすべてコピー）（LpVal.mdb）
                '*****************************************************************

                '関連語句データ（LpFind.mdb）
                '*****************************************************************
                HikitugiFind()
                System.Windows.Forms.Application.DoEvents()
                '関連語句データ（LpFind.mdb）
                '*****************************************************************

            Case genmHikitugiType.insFukugen


                '表示(2021) STR
                frmWait.Show()
                '表示(2021) STR
                On Error GoTo StepErr

                '表紙データ（LpCover.mdb）（LpCoverUser.mdb）**********************
                FukugenCov()
                ' Restore mode runs the same order with the same progress spans, but the wait form
                ' is shown without an owner. Each Fukugen step reads files suffixed with gsToday
                ' and writes them back under their live names.
                System.Windows.Forms.Application.DoEvents()
                '表紙データ（LpCover.mdb）（LpCoverUser.mdb）**********************

                '設定データ（LpNumber.ini）（CSVConv.ini）
                'マイドキュメント ※多段階単価設定一覧        LpSetMinPrice.mdb
                '*****************************************************************
                FukugenSet()
                System.Windows.Forms.Application.DoEvents()
                '設定データ（LpNumber.ini）（CSVConv.ini）
                'マイドキュメント ※多段階単価設定一覧        LpSetMinPrice.mdb
                '*****************************************************************

                '見積テンプレートフォルダ内 LpEstBase.mdb, LpEstWork.mdb, LpDetail.mdb
                '設定データ（LpDetail.mdb）
                '*****************************************************************
                FukugenEst()
                System.Windows.Forms.Application.DoEvents()
                '設定データ（LpDetail.mdb）
                '*****************************************************************

                '台帳項目設定、書式設定（LpBox.mdb）
                '内訳書式設定内訳項目書式設定 内訳出力設定 派生ボックス設定
                '*****************************************************************
                FukugenBox()
                System.Windows.Forms.Application.DoEvents()
                '台帳項目設定、書式設定（LpBox.mdb）
                '内訳書式設定内訳項目書式設定 内訳出力設定 派生ボックス設定
                '*****************************************************************

                '出力順設定等（LpExp.mdb）
                '*****************************************************************
                FukugenExp()
                System.Windows.Forms.Application.DoEvents()
                '出力順設定等（LpExp.mdb）
                '*****************************************************************

                '単価データ（フォルダ内にすべてコピー）（LpCri.mdb）
                '*****************************************************************
                FukugenCri()
                System.Windows.Forms.Application.DoEvents()
                '単価データ（フォルダ内にすべてコピー）（LpCri.mdb）
                '*****************************************************************

                '代価データ（フォルダ内にすべてコピー）（LpVal.mdb）
                '*****************************************************************
                FukugenVal()
                System.Windows.Forms.Application.DoEvents()
                '代価データ（フォルダ内にすべてコピー）（LpVal.mdb）
                '*****************************************************************

                '関連語句データ（LpFind.mdb）
                '*****************************************************************
                FukugenFind()
                System.Windows.Forms.Application.DoEvents()
                '関連語句データ（LpFind.mdb）
                '*****************************************************************
        End Select
        ' Errors are skipped again from here on. A failure closing the form or showing a dialog is
        ' therefore neither raised nor recorded by StepErr. If geHikitugiType matched neither
        ' case, no step ran and control arrives here directly, so the end dialog still appears
        ' unless gbCommandNoMessage is set.
        On Error Resume Next

        'ウィンドウオブジェクトの破棄(2021) STR
        frmWait.Close()
        ' A new FormWait is built on each call, so this one is disposed here rather than kept for
        ' a later run.
        frmWait.Dispose()
        'ウィンドウオブジェクトの破棄(2021) STR

        ' NoMessage shows neither the end dialog nor the error.
        If gbCommandNoMessage = False Then
            ' exStepErr holds only the first failing step's exception, so errors from later steps
            ' in the same run are never shown.
            If exStepErr Is Nothing Then
                ' Reached only when no step threw, so the user is offered a program to start only
                ' after a run without errors.
                Call EndMsg()
            Else
                MsgBox(exStepErr.Message, MsgBoxStyle.Critical, "エラーメッセージ")
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        ' Stops the normal path from falling through into the StepErr handler below.
        Exit Sub

' A step's ErrHandle rethrows its error, and the On Error GoTo StepErr set in the Select branch
' brings it here.
StepErr:
        ' Err.GetException returns the exception object the step threw, so its Message is the one
        ' the final MsgBox shows.
        If exStepErr Is Nothing Then exStepErr = Err.GetException()
        ' Continues with the statement after the failed step call, which is that step's DoEvents,
        ' so the next step still runs.
        Resume Next
    End Sub
    ''' <summary>
    ''' Shows the end dialog modally, then starts one of the target install's programs according to
    ''' the dialog's Exec value: 0 starts ProgLand.exe, 1 starts 単価管理.exe, and any other value
    ''' starts nothing. Errors here, such as a missing program file, are skipped and cleared, so the
    ''' caller is never interrupted.
    ''' </summary>
    Private Sub EndMsg()
        On Error Resume Next

        ' Exec is read after ShowDialog returns, so it holds the value the dialog had when it
        ' closed. Using disposes the dialog once that value has been used.
        Using obj = New FormEndMsg
            obj.ShowDialog()

            Select Case obj.Exec
                Case 0
                    ' The path is wrapped in quotes so a target folder with spaces still forms one
                    ' command. Style 1 opens the program's window normally and with focus, and
                    ' False means this code does not wait for the program to exit.
                    Shell("""" & gsTargetAppPath & "ProgLand.exe""", 1, False)
                Case 1
                    ' Path.GetFullPath turns gsTargetAppPath plus the file name into an absolute
                    ' path before quoting. The ProgLand branch uses the path as it stands.
                    Shell("""" & Path.GetFullPath(gsTargetAppPath & "単価管理.exe") & """", 1, False)
            End Select
        End Using

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    '----------------------------------------------------------------------
    '機能：設定データ（LpDetail.mdb）
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub FukugenEst()
        ' Restores LpEstIndex.mdb and LpEstWork.mdb in the target File folder from the LpEstIndex
        ' and LpEstWork copies suffixed with gsToday in the source File folder. Unless gsCommand
        ' is numeric, the live target files are first backed up under the msDay suffix. The
        ' restore itself always runs, whereas HikitugiEst converts only when gbSaveSetting is
        ' True.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("設定データ", "更新中...")
        frmWait.SetPercent(6)

        Dim clsEst As New ClassEst
        'フォルダパスの設定（台帳）
        clsEst.SourcePath = gsSourceAppPath & "File\" & "LpEstIndex" & gsToday & ".old" 'LpEstIndexYYYYMMDD.old
        clsEst.TargetPath = gsTargetAppPath & "File\" & "LpEstIndex.mdb" 'LpEstIndex.mdb
        clsEst.WorkSourcePath = gsSourceAppPath & "File\" & "LpEstWork" & gsToday & ".old" '"LpEstWorkYYYYMMDD.old"
        clsEst.WorkTargetPath = gsTargetAppPath & "File\" & "LpEstWork.mdb" 'LpEstWork.mdb"
        clsEst.SourceYear = gnSourceYear
        clsEst.TargetYear = gnCurrentYear

        'MOD START 2016/06/30
        If IsNumeric(gsCommand) = False Then
            '▽ファイルのバックアップ作成
            If File.Exists(gsTargetAppPath & "File\" & "LpEstIndex" & msDay & ".old") = True Then
                ' File.Copy without an overwrite flag throws when the destination exists. A backup
                ' left by an earlier run in the same minute is therefore deleted first; otherwise
                ' the copy would fail and the whole step would be abandoned.
                File.Delete(gsTargetAppPath & "File\" & "LpEstIndex" & msDay & ".old")
            End If
            ' A missing live file is not an error: no backup is made and the conversion still
            ' runs.
            If File.Exists(gsTargetAppPath & "File\" & "LpEstIndex.mdb") = True Then
                File.Copy(gsTargetAppPath & "File\" & "LpEstIndex.mdb", gsTargetAppPath & "File\" & "LpEstIndex" & msDay & ".old")
            End If
            If File.Exists(gsTargetAppPath & "File\" & "LpEstWork" & msDay & ".old") = True Then
                File.Delete(gsTargetAppPath & "File\" & "LpEstWork" & msDay & ".old")
            End If
            If File.Exists(gsTargetAppPath & "File\" & "LpEstWork.mdb") = True Then
                File.Copy(gsTargetAppPath & "File\" & "LpEstWork.mdb", gsTargetAppPath & "File\" & "LpEstWork" & msDay & ".old")
            End If
        End If
        'MOD E N D 2016/06/30

        clsEst.PerRange1 = 7 + 1
        ' PerRange1 and PerRange2 are 8 and 10, inside the 6–10 span this step reports on frmWait.
        clsEst.PerRange2 = 9 + 1
        clsEst.OldToNew()

        clsEst = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(10)

        ' Keeps a successful run from reaching ErrHandle, where Throw would raise the current Err
        ' state.
        Exit Sub

ErrHandle:
        ' A failure anywhere in the step lands here. The error is passed on to HikitugiFukugen and
        ' the step's final SetPercent and release of its object are skipped.
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：引継ぎ
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub HikitugiEst()
        ' Carries LpEstIndex.mdb and LpEstWork.mdb from the source install's File folder into the
        ' target's. The backup and the conversion happen only when gbSaveSetting is True;
        ' otherwise the step only moves frmWait from 6 to 10.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("設定データ", "更新中...")
        frmWait.SetPercent(6)

        Dim clsEst As New ClassEst
        'フォルダパスの設定（台帳）
        clsEst.SourcePath = gsSourceAppPath & "File\" & "LpEstIndex.mdb" 'LpEstIndex.mdb"
        clsEst.TargetPath = gsTargetAppPath & "File\LpEstIndex.mdb" 'LpEstIndex.mdb"
        clsEst.WorkSourcePath = gsSourceAppPath & "File\" & "LpEstWork.mdb" 'LpEstWork.mdb"
        clsEst.WorkTargetPath = gsTargetAppPath & "File\" & "LpEstWork.mdb" 'LpEstWork.mdb"
        clsEst.SourceYear = gnSourceYear
        clsEst.TargetYear = gnCurrentYear

        'MOD START 2016/06/30
        '▽ファイルのバックアップ作成
        If gbSaveSetting = True Then

            ' The backup is skipped only when gsCommand is exactly "hikitugi". All Hikitugi steps
            ' use this rule, while the restore steps skip their backups when IsNumeric(gsCommand)
            ' is True.
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetAppPath & "File\" & "LpEstIndex" & msDay & ".old") = True Then
                    File.Delete(gsTargetAppPath & "File\" & "LpEstIndex" & msDay & ".old")
                End If
                If File.Exists(gsTargetAppPath & "File\" & "LpEstIndex.mdb") = True Then
                    File.Copy(gsTargetAppPath & "File\" & "LpEstIndex.mdb", gsTargetAppPath & "File\" & "LpEstIndex" & msDay & ".old")
                End If
                If File.Exists(gsTargetAppPath & "File\" & "LpEstWork" & msDay & ".old") = True Then
                    File.Delete(gsTargetAppPath & "File\" & "LpEstWork" & msDay & ".old")
                End If
                If File.Exists(gsTargetAppPath & "File\" & "LpEstWork.mdb") = True Then
                    File.Copy(gsTargetAppPath & "File\" & "LpEstWork.mdb", gsTargetAppPath & "File\" & "LpEstWork" & msDay & ".old")
                End If
            End If

            clsEst.PerRange1 = 7 + 1
            clsEst.PerRange2 = 9 + 1
            clsEst.OldToNew()
        End If
        'MOD E N D 2016/06/30

        clsEst = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(10)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：設定データ（LpNumber.ini）（CSVConv.ini）マイドキュメント ※多段階単価設定一覧        LpSetMinPrice.mdb
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub FukugenSet()
        ' Restores LpSet.mdb, LandSetting.xml, CSVConv.xml and LpSetMinPrice.mdb from the copies
        ' suffixed with gsToday in the source install. The two .mdb files live under File\, and
        ' the two .xml files are in the install folder itself.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("設定データ", "更新中...")
        frmWait.SetPercent(1)

        Dim clsSet As New ClassSet
        'フォルダパスの設定（台帳）
        clsSet.SourceYear = gnSourceYear
        clsSet.SourcePath = gsSourceAppPath & "File\" & "LpSet" & gsToday & ".old"
        clsSet.TargetYear = gnCurrentYear
        clsSet.TargetPath = gsTargetAppPath & "File\" & "LpSet.mdb"
        'To LandSetting.xml設定のパス(2021) STR
        clsSet.OldSettingFilePath = gsSourceAppPath & "LandSetting" & gsToday & ".old"
        clsSet.NewSettingFilePath = gsTargetAppPath & "LandSetting.xml"

        'CSV変換(Excel)設定<->CSVConv.xmlのパス(2021) STR
        clsSet.OldCsvConvPath = gsSourceAppPath & "CSVConv" & gsToday & ".old"
        clsSet.NewCsvConvPath = gsTargetAppPath & "CSVConv.xml"

        clsSet.OldSetMinPricePath = gsSourceAppPath & "File\" & "LpSetMinPrice" & gsToday & ".old"
        clsSet.NewSetMinPricePath = gsTargetAppPath & "File\" & "LpSetMinPrice.mdb"

        'MOD START 2016/06/30
        If IsNumeric(gsCommand) = False Then
            '▽ファイルのバックアップ作成
            If File.Exists(gsTargetAppPath & "File\" & "LpSet" & msDay & ".old") = True Then
                File.Delete(gsTargetAppPath & "File\" & "LpSet" & msDay & ".old")
            End If
            If File.Exists(gsTargetAppPath & "File\" & "LpSet.mdb") = True Then
                File.Copy(gsTargetAppPath & "File\" & "LpSet.mdb", gsTargetAppPath & "File\" & "LpSet" & msDay & ".old")
            End If

            ' Unless gsCommand is numeric, each of the four live files gets its own msDay backup
            ' before OldToNew runs. LpNumber.ini and CSVConv.ini, which HikitugiSet also backs up,
            ' are not touched here.
            If File.Exists(gsTargetAppPath & "LandSetting" & msDay & ".old") = True Then
                File.Delete(gsTargetAppPath & "LandSetting" & msDay & ".old")
            End If
            If File.Exists(gsTargetAppPath & "LandSetting.xml") = True Then
                File.Copy(gsTargetAppPath & "LandSetting.xml", gsTargetAppPath & "LandSetting" & msDay & ".old")
            End If
            If File.Exists(gsTargetAppPath & "CSVConv" & msDay & ".old") = True Then
                File.Delete(gsTargetAppPath & "CSVConv" & msDay & ".old")
            End If
            If File.Exists(gsTargetAppPath & "CSVConv.xml") = True Then
                File.Copy(gsTargetAppPath & "CSVConv.xml", gsTargetAppPath & "CSVConv" & msDay & ".old")
            End If

            If File.Exists(gsTargetAppPath & "File\" & "LpSetMinPrice" & msDay & ".old") = True Then
                File.Delete(gsTargetAppPath & "File\" & "LpSetMinPrice" & msDay & ".old")
            End If
            If File.Exists(gsTargetAppPath & "File\" & "LpSetMinPrice.mdb") = True Then
                File.Copy(gsTargetAppPath & "File\" & "LpSetMinPrice.mdb", gsTargetAppPath & "File\" & "LpSetMinPrice" & msDay & ".old")
            End If
        End If
        'MOD E N D 2016/06/30


        clsSet.PerRange1 = 1
        ' The converter is passed 1 and 5, matching the 1–5 span this step reports on frmWait.
        clsSet.PerRange2 = 4 + 1
        ' A restore always carries both the settings part and the Kousyu part. HikitugiSet takes
        ' these two flags from gbSaveSetting and gbSaveKousyu instead.
        clsSet.IsHikitugiSettei = True
        clsSet.IsHikitugiKousyu = True

        clsSet.OldToNew()

        clsSet = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(5)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：引継ぎ
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub HikitugiSet()
        ' Carries LpSet.mdb, the setting file, the CSV conversion file and LpSetMinPrice.mdb from
        ' the source install into the target. Which old file names are used depends on
        ' gnSourceYear. The converter runs only when gbSaveSetting or gbSaveKousyu is True, and
        ' each flag is passed on to choose the parts that are carried.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("設定データ", "更新中...")
        frmWait.SetPercent(1)

        Dim clsSet As New ClassSet
        'フォルダパスの設定（台帳）
        clsSet.SourceYear = gnSourceYear
        clsSet.SourcePath = gsSourceAppPath & "File\" & "LpSet.mdb"
        clsSet.TargetYear = gnCurrentYear
        clsSet.TargetPath = gsTargetAppPath & "File\" & "LpSet.mdb"

        '2004年に対応する物件ヘッダファイル名設定(2021) STR
        If gnSourceYear <= 2004 Then
            If File.Exists(gsSourceAppPath & "LpHeder.ini") Then
                clsSet.OldLpHeaderPath = gsSourceAppPath & "LpHeder.ini"
            End If
            If File.Exists(gsSourceAppPath & "LpHeader.ini") Then
                clsSet.OldLpHeaderPath = gsSourceAppPath & "LpHeader.ini"
            End If
        End If
        '2004年に対応する物件ヘッダファイル名設定(2021) END

        'To LandSetting.xml設定のパス(2021) STR
        If gnSourceYear >= 2003 Then
            ' Source years 2003–2011 use LpNumber.ini and 2012–2099 use LandSetting.xml, and both
            ' go into the target's LandSetting.xml. For a year of 2100 or later only
            ' NewSettingFilePath is set; before 2003 neither path is set.
            Select Case gnSourceYear
                Case 2003 To 2011
                    clsSet.OldSettingFilePath = gsSourceAppPath & "LpNumber.ini"
                    '▽追加2009/12/31
                Case 2012 To 2099
                    clsSet.OldSettingFilePath = gsSourceAppPath & "LandSetting.xml"
            End Select
            clsSet.NewSettingFilePath = gsTargetAppPath & "LandSetting.xml"
        End If

        'CSV変換(Excel)設定<->CSVConv.xmlのパス(2021) STR
        If gnSourceYear >= 2005 Then
            ' Because of the outer test, the first Case only ever sees 2005–2011. For example,
            ' 2008 gives CSVConv.ini, 2015 gives CSVConv.xml, and 2004 sets neither CSV path.
            Select Case gnSourceYear
                Case 2003 To 2011
                    clsSet.OldCsvConvPath = gsSourceAppPath & "CSVConv.ini" '"CSVConv.ini"
                    '▽追加2009/12/31
                Case 2012 To 2099
                    clsSet.OldCsvConvPath = gsSourceAppPath & "CSVConv.xml"
            End Select
            clsSet.NewCsvConvPath = gsTargetAppPath & "CSVConv.xml"
        End If


        ' The minimum-price file has the same name in both installs and is assigned whatever the
        ' source year.
        clsSet.OldSetMinPricePath = gsSourceAppPath & "File\" & "LpSetMinPrice.mdb"
        clsSet.NewSetMinPricePath = gsTargetAppPath & "File\" & "LpSetMinPrice.mdb" 'LpSetMinPrice.mdb"

        'MOD START 2016/06/30
        If gsCommand <> "hikitugi" Then
            ' This LpSet.mdb backup is made whenever gsCommand is not "hikitugi", even when both
            ' save flags are False and OldToNew is then never called.
            If File.Exists(gsTargetAppPath & "File\" & "LpSet" & msDay & ".old") = True Then
                File.Delete(gsTargetAppPath & "File\" & "LpSet" & msDay & ".old")
            End If
            If File.Exists(gsTargetAppPath & "File\" & "LpSet.mdb") = True Then
                File.Copy(gsTargetAppPath & "File\" & "LpSet.mdb", gsTargetAppPath & "File\" & "LpSet" & msDay & ".old")
            End If
        End If


        If gbSaveSetting = True OrElse gbSaveKousyu = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                ' The ini and xml backups are taken only for the settings part. CSVConv.ini is
                ' saved as CSVConvIni plus msDay plus .old, so it cannot collide with CSVConv plus
                ' msDay plus .old, the backup of CSVConv.xml.
                If gbSaveSetting = True Then
                    If File.Exists(gsTargetAppPath & "LpNumber" & msDay & ".old") = True Then
                        File.Delete(gsTargetAppPath & "LpNumber" & msDay & ".old")
                    End If
                    If File.Exists(gsTargetAppPath & "LpNumber.ini") = True Then
                        File.Copy(gsTargetAppPath & "LpNumber.ini", gsTargetAppPath & "LpNumber" & msDay & ".old")
                    End If
                    If File.Exists(gsTargetAppPath & "CSVConvIni" & msDay & ".old") = True Then
                        File.Delete(gsTargetAppPath & "CSVConvIni" & msDay & ".old")
                    End If
                    If File.Exists(gsTargetAppPath & "CSVConv.ini") = True Then
                        File.Copy(gsTargetAppPath & "CSVConv.ini", gsTargetAppPath & "CSVConvIni" & msDay & ".old")
                    End If

                    'To LandSetting.xml設定のパス(2021) STR
                    If File.Exists(gsTargetAppPath & "LandSetting" & msDay & ".old") = True Then
                        File.Delete(gsTargetAppPath & "LandSetting" & msDay & ".old")
                    End If
                    If File.Exists(gsTargetAppPath & "LandSetting.xml") = True Then
                        File.Copy(gsTargetAppPath & "LandSetting.xml", gsTargetAppPath & "LandSetting" & msDay & ".old")
                    End If
                    'To LandSetting.xml設定のパス(2021) STR

                    'CSV変換(Excel)設定<->CSVConv.xmlのパス(2021) STR
                    If File.Exists(gsTargetAppPath & "CSVConv" & msDay & ".old") = True Then
                        File.Delete(gsTargetAppPath & "CSVConv" & msDay & ".old")
                    End If
                    If File.Exists(gsTargetAppPath & "CSVConv.xml") = True Then
                        File.Copy(gsTargetAppPath & "CSVConv.xml", gsTargetAppPath & "CSVConv" & msDay & ".old")
                    End If
                End If

                ' LpSetMinPrice.mdb is backed up for either part, because this block is entered
                ' when either flag is True.
                If File.Exists(gsTargetAppPath & "File\" & "LpSetMinPrice" & msDay & ".old") = True Then
                    File.Delete(gsTargetAppPath & "File\" & "LpSetMinPrice" & msDay & ".old")
                End If
                If File.Exists(gsTargetAppPath & "File\" & "LpSetMinPrice.mdb") = True Then
                    File.Copy(gsTargetAppPath & "File\" & "LpSetMinPrice.mdb", gsTargetAppPath & "File\" & "LpSetMinPrice" & msDay & ".old")
                End If
            End If

            clsSet.PerRange1 = 1
            clsSet.PerRange2 = 4 + 1
            ' Each part is carried only if its own flag is set. With gbSaveKousyu alone,
            ' IsHikitugiSettei is False and the ini and xml backups above were also skipped.
            clsSet.IsHikitugiSettei = gbSaveSetting
            clsSet.IsHikitugiKousyu = gbSaveKousyu

            clsSet.OldToNew()
        End If
        'MOD E N D 2016/06/30

        clsSet = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(5)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：単価データ（フォルダ内にすべてコピー）（LpCri.mdb）
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub FukugenCri()
        ' Restores unit price data folder by folder. Each immediate subfolder of the target File
        ' folder that holds LpCri plus gsToday plus .old gets that file converted back into its
        ' own LpCri.mdb. Subfolders without the dated file are skipped, and files lying directly
        ' in File\ are not looked at.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("単価データ", "更新中...")
        frmWait.SetPercent(24)

        Dim clsCri As New ClassCri
        'フォルダパスの設定（台帳）
        clsCri.SourceYear = gnSourceYear
        clsCri.TargetYear = gnCurrentYear

        'ファイル数の確認
        Dim strFile() As String
        Dim i As Integer = 0
        ' GetDirectories returns only the immediate subfolders, as full paths without a trailing
        ' separator. If File\ does not exist it throws, and the exception reaches ErrHandle and
        ' ends the step.
        strFile = Directory.GetDirectories(gsTargetAppPath & "File\")
        For i = 0 To strFile.Length - 1
            ' Names are then built by plain concatenation, so the trailing separator added by
            ' AddYenMark is needed before any file name is appended.
            If strFile(i).Length > 0 Then
                'フォルダの場合は￥を付与する
                strFile(i) = AddYenMark(strFile(i))

                ' Example: if File\A and File\B both hold the dated file, the same ClassCri object
                ' converts A and then B, with SourcePath and TargetPath overwritten each time. A
                ' folder that holds only LpCri.mdb is left as it is.
                If File.Exists(strFile(i) & "LpCri" & gsToday & ".old") = True Then 'LpCriYYYYMMDD.old

                    'MOD START 2016/06/30
                    If IsNumeric(gsCommand) = False Then
                        '▽ファイルのバックアップ作成
                        If File.Exists(strFile(i) & "LpCri" & msDay & ".old") = True Then
                            File.Delete(strFile(i) & "LpCri" & msDay & ".old")
                        End If
                        If File.Exists(strFile(i) & "LpCri.mdb") = True Then
                            File.Copy(strFile(i) & "LpCri.mdb", strFile(i) & "LpCri" & msDay & ".old")
                        End If
                    End If
                    'MOD E N D 2016/06/30

                    clsCri.SourcePath = strFile(i) & "LpCri" & gsToday & ".old" 'LpCriYYYYMMDD.old
                    clsCri.TargetPath = strFile(i) & "LpCri.mdb" 'LpCri.mdb
                    ' The same values 24 and 48 are passed for every folder; the span is not
                    ' divided among folders.
                    clsCri.PerRange1 = 24
                    clsCri.PerRange2 = 48
                    clsCri.OldToNew()
                End If
            End If
        Next i

        clsCri = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(50)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：引継ぎ
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub HikitugiCri()
        ' Carries LpCri.mdb from gsSourceDataPath into up to two targets: the last-year data
        ' folder when gbSaveAllLastYear is True, and the current data folder when gbSaveCri is
        ' True. Either part, both or neither may run. In every case the step then copies
        ' clsCri.AutoHitutugiPriceNo into gsAutoHitutugiPriceNo and sets frmWait to 50.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("単価データ", "更新中...")
        frmWait.SetPercent(24)

        Dim clsCri As New ClassCri
        'フォルダパスの設定（台帳）
        clsCri.SourceYear = gnSourceYear
        clsCri.SourcePath = gsSourceDataPath & "LpCri.mdb" 'LpCri.mdb

        '♂START add 2019/07/18　No46
        clsCri.TargetYearLastYear = gnCurrentYear
        clsCri.TargetPathLastYear = gsTargetDataPathLastYear & "LpCri.mdb"
        clsCri.TargetYear = gnCurrentYear
        clsCri.TargetPath = gsTargetDataPath & "LpCri.mdb" 'LpCri.mdb
        ' The last-year CD source is built from gsCdDir with fixed years: appZouen gives gsCdDir &
        ' "Land2023\File\2022年度\LpCri.mdb", and appDoboku gives the same path under Land2023D. Any
        ' other app type leaves SourceCDPathLastYear unassigned.
        If geAppType = genmAppType.appZouen Then
            clsCri.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "\File\" & 2022.ToString() & "年度" & "\" & "LpCri.mdb"
        ElseIf geAppType = genmAppType.appDoboku Then
            clsCri.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "D\File\" & 2022.ToString() & "年度" & "\" & "LpCri.mdb"
        End If
        '♂ END add 2019/07/18　No46

        clsCri.SourceSetPath = gsSourceAppPath & "File\" & "LpSet.mdb"

        '▽全年度データの適用(gbSaveAllLastYear=Trueなら総合年度も適用)
        If gbSaveAllLastYear = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPathLastYear & "LpCri" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPathLastYear & "LpCri" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPathLastYear & "LpCri.mdb") = True Then
                    File.Copy(gsTargetDataPathLastYear & "LpCri.mdb", gsTargetDataPathLastYear & "LpCri" & msDay & ".old")
                End If
            End If

            clsCri.PerRange1 = 24
            clsCri.PerRange2 = 30

            ' An error here goes straight to ErrHandle, so the current-year part below does not
            ' run. HikitugiFind, by contrast, catches its last-year error and still runs its
            ' current-year part.
            clsCri.OldToNewLastYear()
        End If

        '▽指定年度には単価データは「全てコピー」するので西暦年度のデータはgbSaveCriを参照する
        If gbSaveCri = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPath & "LpCri" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPath & "LpCri" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPath & "LpCri.mdb") = True Then
                    File.Copy(gsTargetDataPath & "LpCri.mdb", gsTargetDataPath & "LpCri" & msDay & ".old")
                End If
            End If

            ' The two parts share the 24–48 span. If the last-year part ran (24–30), the
            ' current-year part starts at 31; otherwise it takes the whole span from 24.
            If gbSaveAllLastYear = False Then
                clsCri.PerRange1 = 24
            Else
                clsCri.PerRange1 = 31
            End If
            clsCri.PerRange2 = 48

            clsCri.OldToNew()
        End If

        '♂START add 2019/08/02　No.16
        gsAutoHitutugiPriceNo = clsCri.AutoHitutugiPriceNo
        '♂END  3019/08/02　No.16

        clsCri = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(50)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub

    '----------------------------------------------------------------------
    '機能：代価データ（フォルダ内にすべてコピー）（LpVal.mdb）
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub FukugenVal()
        ' Restores composite price data folder by folder under the target File folder, using the
        ' same scan, dated-file test and numeric-command backup rule as FukugenCri.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("代価データ", "更新中...")
        frmWait.SetPercent(51)

        Dim clsVal As New ClassVal
        clsVal.SourceYear = gnSourceYear
        clsVal.TargetYear = gnCurrentYear

        ' All three parts are always restored. HikitugiVal takes these flags from gbSaveVal,
        ' gbSavePlantBugakari and gbSavePlantManure instead.
        clsVal.IsHikitugiUserVal = True
        clsVal.IsHikitugiSyokusai = True
        clsVal.IsHikitugiKairyouzai = True

        'ファイル数の確認
        Dim strFile() As String
        Dim i As Integer = 0
        strFile = Directory.GetDirectories(gsTargetAppPath & "File\")
        For i = 0 To strFile.Length - 1
            If strFile(i).Length > 0 Then
                'フォルダの場合は￥を付与する
                strFile(i) = AddYenMark(strFile(i))

                ' Only subfolders that hold LpVal plus gsToday plus .old are restored. Each one's
                ' live LpVal.mdb is backed up under msDay first, unless gsCommand is numeric.
                If File.Exists(strFile(i) & "LpVal" & gsToday & ".old") = True Then 'LpValYYYYMMDD.old

                    'MOD START 2016/06/30
                    If IsNumeric(gsCommand) = False Then
                        '▽ファイルのバックアップ作成
                        If File.Exists(strFile(i) & "LpVal" & msDay & ".old") = True Then
                            File.Delete(strFile(i) & "LpVal" & msDay & ".old")
                        End If
                        If File.Exists(strFile(i) & "LpVal.mdb") = True Then
                            File.Copy(strFile(i) & "LpVal.mdb", strFile(i) & "LpVal" & msDay & ".old")
                        End If
                    End If
                    'MOD E N D 2016/06/30

                    clsVal.SourcePath = strFile(i) & "LpVal" & gsToday & ".old" 'LpValYYYYMMDD.old
                    clsVal.TargetPath = strFile(i) & "LpVal.mdb" 'LpVal.mdb
                    ' Every folder is passed 52–80, while the step itself reports 51 at the start
                    ' and 90 at the end.
                    clsVal.PerRange1 = 52
                    clsVal.PerRange2 = 80
                    clsVal.OldToNew()
                End If
            End If
        Next i

        clsVal = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(90)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：引継ぎ
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub HikitugiVal()
        ' Carries LpVal.mdb from gsSourceDataPath into the last-year data folder when
        ' gbSaveAllLastYear is True, and into the current data folder when any of gbSaveVal,
        ' gbSavePlantManure or gbSavePlantBugakari is True. The converter also receives the source
        ' LpSet.mdb and the source and target LpCri.mdb. HikitugiFukugen calls HikitugiCri before
        ' this step, so NewLpCri points at the file that step has already processed.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("代価データ", "更新中...")
        frmWait.SetPercent(51)

        Dim clsVal As New ClassVal
        clsVal.SourceYear = gnSourceYear
        clsVal.SourcePath = gsSourceDataPath & "LpVal.mdb"

        '▽前年度総合修正対応
        If gbSaveAllLastYear = True Then
            '元：gbSaveVal OrElse gbSavePlantManure OrElse gbSavePlantBugakari を追加
            clsVal.TargetYearLastYear = gnCurrentYear
            ' Unlike the unit price and box steps, the last-year paths are assigned only when
            ' gbSaveAllLastYear is True.
            clsVal.TargetPathLastYear = gsTargetDataPathLastYear & "LpVal.mdb"
            If geAppType = genmAppType.appZouen Then
                clsVal.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "\File\" & 2022.ToString() & "年度" & "\" & "LpVal.mdb"
            ElseIf geAppType = genmAppType.appDoboku Then
                clsVal.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "D\File\" & 2022.ToString() & "年度" & "\" & "LpVal.mdb"
            End If
        End If

        clsVal.TargetYear = gnCurrentYear
        clsVal.TargetPath = gsTargetDataPath & "LpVal.mdb"

        clsVal.OldLpSet = gsSourceAppPath & "File\" & "LpSet.mdb"
        clsVal.OldLpCri = gsSourceDataPath & "LpCri.mdb"
        clsVal.NewLpCri = gsTargetDataPath & "LpCri.mdb"

        '※データ引継ぎの方は変換を行う(Txtは除く)
        clsVal.IsHikitugiUserVal = gbSaveVal
        clsVal.IsHikitugiSyokusai = gbSavePlantBugakari
        clsVal.IsHikitugiKairyouzai = gbSavePlantManure


        '▽全年度データの適用(gbSaveAllLastYear=Trueなら総合年度も適用)
        If gbSaveAllLastYear = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPathLastYear & "LpVal" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPathLastYear & "LpVal" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPathLastYear & "LpVal.mdb") = True Then
                    File.Copy(gsTargetDataPathLastYear & "LpVal.mdb", gsTargetDataPathLastYear & "LpVal" & msDay & ".old")
                End If
            End If

            clsVal.PerRange1 = 52
            clsVal.PerRange2 = 60
            ' If this call fails, ErrHandle is reached and the current-year part below does not
            ' run.
            clsVal.OldToNewLastYear()
        End If

        '▽指定年度には代価データは「全てコピー」するので西暦年度のデータはgbSaveVal OrElse gbSavePlantManure OrElse gbSavePlantBugakari を参照する
        If gbSaveVal = True OrElse gbSavePlantManure = True OrElse gbSavePlantBugakari = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPath & "LpVal" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPath & "LpVal" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPath & "LpVal.mdb") = True Then
                    File.Copy(gsTargetDataPath & "LpVal.mdb", gsTargetDataPath & "LpVal" & msDay & ".old")
                End If
            End If

            ' The spans are 52–60 for last year and then 61–80 for the current year. With no
            ' last-year part, the current year takes 52–80. The step ends at 90 on frmWait.
            If gbSaveAllLastYear = False Then
                clsVal.PerRange1 = 52
            Else
                clsVal.PerRange1 = 61
            End If

            clsVal.PerRange2 = 80
            clsVal.OldToNew()
        End If

        clsVal = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(90)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：出力順設定（LpExp.mdb）（フォルダ内にすべてコピー）
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub FukugenExp()
        ' Restores LpExp data folder by folder under the target File folder, with the same scan,
        ' dated-file test and backup rule as FukugenCri. Each restored folder is passed 14–22, and
        ' the step ends at 23.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("経費データ", "更新中...")
        frmWait.SetPercent(14)

        Dim clsExp As New ClassExp
        clsExp.SourceYear = gnSourceYear
        clsExp.TargetYear = gnCurrentYear

        'ファイル数の確認
        Dim strFile() As String
        Dim i As Integer = 0
        ' Only immediate subfolders are scanned. A missing File\ folder throws and ends the step
        ' through ErrHandle.
        strFile = Directory.GetDirectories(gsTargetAppPath & "File\")
        For i = 0 To strFile.Length - 1
            If strFile(i).Length > 0 Then
                'フォルダの場合は¥を付与する
                strFile(i) = AddYenMark(strFile(i))

                If File.Exists(strFile(i) & "LpExp" & gsToday & ".old") = True Then 'LpExpYYYYMMDD.old

                    'MOD START 2016/06/30
                    If IsNumeric(gsCommand) = False Then
                        '▽ファイルのバックアップ作成
                        If File.Exists(strFile(i) & "LpExp" & msDay & ".old") = True Then
                            File.Delete(strFile(i) & "LpExp" & msDay & ".old")
                        End If
                        If File.Exists(strFile(i) & "LpExp.mdb") = True Then
                            File.Copy(strFile(i) & "LpExp.mdb", strFile(i) & "LpExp" & msDay & ".old")
                        End If
                    End If
                    'MOD E N D 2016/06/30

                    clsExp.SourcePath = strFile(i) & "LpExp" & gsToday & ".old" 'LpExpYYYYMMDD.old
                    clsExp.TargetPath = strFile(i) & "LpExp.mdb" 'LpExp.mdb
                    clsExp.PerRange1 = 14
                    clsExp.PerRange2 = 22
                    clsExp.OldToNew()
                End If
            End If
        Next i

        clsExp = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(23)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：引継ぎ
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub HikitugiExp()
        ' Carries LpExp.mdb from gsSourceDataPath to the last-year data folder when
        ' gbSaveAllLastYear is True, and to the current data folder when gbSaveExp is True. The
        ' paths for each part are assigned only when that part will run.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("経費データ", "更新中...")
        frmWait.SetPercent(14)

        Dim clsExp As New ClassExp
        clsExp.SourceYear = gnSourceYear
        clsExp.SourcePath = gsSourceDataPath & "LpExp.mdb" 'LpExp.mdb

        '▽全年度修正対応
        If gbSaveAllLastYear = True Then
            clsExp.TargetYearLastYear = gnCurrentYear
            clsExp.TargetPathLastYear = gsTargetDataPathLastYear & "LpExp.mdb"

            If geAppType = genmAppType.appZouen Then
                clsExp.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "\File\" & 2022.ToString() & "年度" & "\" & "LpExp.mdb"
            ElseIf geAppType = genmAppType.appDoboku Then
                clsExp.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "D\File\" & 2022.ToString() & "年度" & "\" & "LpExp.mdb"
            End If

        End If

        '▽指定年度には出力順設定は「全てコピー」するので西暦年度のデータはgbSaveExpを参照する
        If gbSaveExp = True Then
            clsExp.TargetYear = gnCurrentYear
            clsExp.TargetPath = gsTargetDataPath & "LpExp.mdb" 'LpExp.mdb
        End If

        If gbSaveAllLastYear = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPathLastYear & "LpExp" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPathLastYear & "LpExp" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPathLastYear & "LpExp.mdb") = True Then
                    File.Copy(gsTargetDataPathLastYear & "LpExp.mdb", gsTargetDataPathLastYear & "LpExp" & msDay & ".old")
                End If
            End If

            clsExp.PerRange1 = 14
            clsExp.PerRange2 = 17
            ' A last-year failure goes to ErrHandle and skips the current-year part, as in the
            ' unit price step.
            clsExp.OldToNewLastYear()
        End If

        If gbSaveExp = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPath & "LpExp" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPath & "LpExp" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPath & "LpExp.mdb") = True Then
                    File.Copy(gsTargetDataPath & "LpExp.mdb", gsTargetDataPath & "LpExp" & msDay & ".old")
                End If
            End If

            ' The spans are 14–17 for last year and 18–23 for the current year, or 14–23 when only
            ' the current year runs.
            If gbSaveAllLastYear = False Then
                clsExp.PerRange1 = 14
            Else
                clsExp.PerRange1 = 18
            End If

            clsExp.PerRange2 = 23

            clsExp.OldToNew()
        End If

        clsExp = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(23)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：設定データ（LpBox.mdb）書式設定内訳項目書式設定 内訳出力設定 派生ボックス設定
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub HikitugiBox()
        ' Carries LpBox.mdb from gsSourceDataPath. The last-year part runs when gbSaveAllLastYear
        ' is True, and the current-year part runs when gbSaveSetting is True. The last-year paths,
        ' including the CD source, are assigned whether or not that part runs, unlike in the
        ' composite price, expense and related-word steps.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("設定データ", "更新中...")
        frmWait.SetPercent(11)

        Dim clsBox As New ClassBox
        'フォルダパスの設定（台帳）
        clsBox.SourceYear = gnSourceYear
        clsBox.SourcePath = gsSourceDataPath & "LpBox.mdb" 'LpBox.mdb

        '▽前年度総合修正対応
        clsBox.TargetYearLastYear = gnCurrentYear
        clsBox.TargetPathLastYear = gsTargetDataPathLastYear & "LpBox.mdb"
        If geAppType = genmAppType.appZouen Then
            clsBox.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "\File\" & 2022.ToString() & "年度" & "\" & "LpBox.mdb"
        ElseIf geAppType = genmAppType.appDoboku Then
            clsBox.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "D\File\" & 2022.ToString() & "年度" & "\" & "LpBox.mdb"
        End If

        clsBox.TargetYear = gnCurrentYear
        clsBox.TargetPath = gsTargetDataPath & "LpBox.mdb" 'LpBox.mdb

        If gbSaveAllLastYear = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPathLastYear & "LpBox" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPathLastYear & "LpBox" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPathLastYear & "LpBox.mdb") = True Then
                    File.Copy(gsTargetDataPathLastYear & "LpBox.mdb", gsTargetDataPathLastYear & "LpBox" & msDay & ".old")
                End If
            End If

            ' The spans are 11–12 for last year and 12–13 for the current year. The current year
            ' keeps 12–13 even when the last-year part did not run.
            clsBox.PerRange1 = 11
            clsBox.PerRange2 = 12
            ' A failure here goes to ErrHandle, so the current-year part does not run.
            clsBox.OldToNewLastYear()
        End If

        If gbSaveSetting = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPath & "LpBox" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPath & "LpBox" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPath & "LpBox.mdb") = True Then
                    File.Copy(gsTargetDataPath & "LpBox.mdb", gsTargetDataPath & "LpBox" & msDay & ".old")
                End If
            End If

            clsBox.PerRange1 = 12
            clsBox.PerRange2 = 13
            clsBox.OldToNew()
        End If

        clsBox = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(13)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：引継ぎ
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub FukugenBox()
        ' Restores LpBox data folder by folder under the target File folder, following the
        ' FukugenCri pattern. Each folder is passed 12–13, while the step reports 11 at the start
        ' and 13 at the end.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("設定データ", "更新中...")
        frmWait.SetPercent(11)

        Dim clsBox As New ClassBox
        'フォルダパスの設定（台帳）
        clsBox.SourceYear = gnSourceYear
        clsBox.TargetYear = gnCurrentYear

        'ファイル数の確認
        Dim strFile() As String
        Dim i As Integer = 0
        ' This is the same scan as in the other restore steps: immediate subfolders only, each
        ' given a trailing separator by AddYenMark.
        strFile = Directory.GetDirectories(gsTargetAppPath & "File\")
        For i = 0 To strFile.Length - 1
            If strFile(i).Length > 0 Then
                'フォルダの場合は￥を付与する
                strFile(i) = AddYenMark(strFile(i))

                If File.Exists(strFile(i) & "LpBox" & gsToday & ".old") = True Then 'LpBoxYYYYMMDD.old

                    'MOD START 2016/06/30
                    If IsNumeric(gsCommand) = False Then
                        '▽ファイルのバックアップ作成
                        If File.Exists(strFile(i) & "LpBox" & msDay & ".old") = True Then
                            File.Delete(strFile(i) & "LpBox" & msDay & ".old")
                        End If
                        If File.Exists(strFile(i) & "LpBox.mdb") = True Then
                            File.Copy(strFile(i) & "LpBox.mdb", strFile(i) & "LpBox" & msDay & ".old")
                        End If
                    End If
                    'MOD E N D 2016/06/30

                    clsBox.SourcePath = strFile(i) & "LpBox" & gsToday & ".old" 'LpBoxYYYYMMDD.old
                    clsBox.TargetPath = strFile(i) & "LpBox.mdb" 'LpBox.mdb
                    clsBox.PerRange1 = 12
                    clsBox.PerRange2 = 13
                    clsBox.OldToNew()
                End If
            End If
        Next i

        clsBox = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(13)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub

    '----------------------------------------------------------------------
    '機能：表紙データ（LpCover.mdb）（LpCoverUser.mdb）
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub FukugenCov()
        ' Restores LpCover.mdb in the target Cover folder from the source install's LpCover plus
        ' gsToday plus .old. When gsCommand is not numeric, the live LpCover.mdb is backed up
        ' first. LpCoverUser.mdb is also backed up, but only when a dated LpCoverUser .old file
        ' exists in the source Cover folder.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("表紙データ", "更新中...")
        frmWait.SetPercent(0)

        Dim clsCov As New ClassCov
        'フォルダパスの設定（台帳）
        clsCov.SourceYear = gnSourceYear
        clsCov.SourcePath = gsSourceAppPath & "Cover\" & "LpCover" & gsToday & ".old" 'LpCoverYYYYMMDD.old
        clsCov.TargetYear = gnCurrentYear
        clsCov.TargetPath = gsTargetAppPath & "Cover\" & "LpCover.mdb" 'LpCover.mdb

        'MOD START 2016/06/30
        If IsNumeric(gsCommand) = False Then
            '▽ファイルのバックアップ作成
            If File.Exists(gsTargetAppPath & "Cover\" & "LpCover" & msDay & ".old") = True Then
                File.Delete(gsTargetAppPath & "Cover\" & "LpCover" & msDay & ".old")
            End If
            If File.Exists(gsTargetAppPath & "Cover\" & "LpCover.mdb") = True Then
                File.Copy(gsTargetAppPath & "Cover\" & "LpCover.mdb", gsTargetAppPath & "Cover\" & "LpCover" & msDay & ".old")
            End If

            '※白紙選択時（数字）はユーザデータの引継ぎ対象がない
            If File.Exists(gsSourceAppPath & "Cover\" & "LpCoverUser" & gsToday & ".old") = True Then 'LpCoverUserYYYYMMDD.old
                '▽ファイルのバックアップ作成
                If File.Exists(gsTargetAppPath & "Cover\" & "LpCoverUser" & msDay & ".old") = True Then
                    File.Delete(gsTargetAppPath & "Cover\" & "LpCoverUser" & msDay & ".old")
                End If
                If File.Exists(gsTargetAppPath & "Cover\" & "LpCoverUser.mdb") = True Then
                    File.Copy(gsTargetAppPath & "Cover\" & "LpCoverUser.mdb", gsTargetAppPath & "Cover\" & "LpCoverUser" & msDay & ".old")
                End If

            End If
        End If
        'MOD E N D 2016/06/30

        clsCov.PerRange1 = 1
        ' Both PerRange values are 1, while this step moves frmWait from 0 to 1.
        clsCov.PerRange2 = 1
        clsCov.OldToNew()

        clsCov = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(1)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：引継ぎ
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub HikitugiCov()
        ' Carries LpCover.mdb from the source Cover folder to the target's, only when gbSaveCover
        ' is True. When it is False, nothing is backed up or converted and the step only moves
        ' frmWait from 0 to 1.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("表紙データ", "更新中...")
        frmWait.SetPercent(0)

        Dim clsCov As New ClassCov
        'フォルダパスの設定（台帳）
        clsCov.SourceYear = gnSourceYear
        clsCov.SourcePath = gsSourceAppPath & "Cover\" & "LpCover.mdb"
        clsCov.TargetYear = gnCurrentYear
        clsCov.TargetPath = gsTargetAppPath & "Cover\" & "LpCover.mdb"

        'MOD START 2016/06/30
        If gbSaveCover = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetAppPath & "Cover\" & "LpCover" & msDay & ".old") = True Then
                    File.Delete(gsTargetAppPath & "Cover\" & "LpCover" & msDay & ".old")
                End If
                If File.Exists(gsTargetAppPath & "Cover\" & "LpCover.mdb") = True Then
                    File.Copy(gsTargetAppPath & "Cover\" & "LpCover.mdb", gsTargetAppPath & "Cover\" & "LpCover" & msDay & ".old")
                End If

                '※白紙選択時（数字）はユーザデータの引継ぎ対象がない
                If File.Exists(gsSourceAppPath & "Cover\" & "LpCoverUser.mdb") = True Then
                    '▽ファイルのバックアップ作成
                    If File.Exists(gsTargetAppPath & "Cover\" & "LpCoverUser" & msDay & ".old") = True Then
                        ' The LpCoverUser backup depends on the source having LpCoverUser.mdb; the
                        ' Exists test on the next check then skips the copy when the target has no
                        ' such file.
                        File.Delete(gsTargetAppPath & "Cover\" & "LpCoverUser" & msDay & ".old")
                    End If
                    If File.Exists(gsTargetAppPath & "Cover\" & "LpCoverUser.mdb") = True Then
                        File.Copy(gsTargetAppPath & "Cover\" & "LpCoverUser.mdb", gsTargetAppPath & "Cover\" & "LpCoverUser" & msDay & ".old")
                    End If
                End If
            End If

            clsCov.PerRange1 = 1
            clsCov.PerRange2 = 1
            clsCov.OldToNew()
        End If
        'MOD E N D 2016/06/30

        clsCov = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(1)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：関連語句データ（LpFind.mdb）
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub FukugenFind()
        ' Restores LpFind data folder by folder under the target File folder, following the
        ' FukugenCri pattern. Each folder is passed 90–98, and the step ends the run's progress at
        ' 100.
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("関連語句データ", "更新中...")
        frmWait.SetPercent(90)

        Dim clsFind As New ClassFind
        'フォルダパスの設定（台帳）
        clsFind.SourceYear = gnSourceYear
        clsFind.TargetYear = gnCurrentYear

        'ファイル数の確認
        Dim strFile() As String
        Dim i As Integer = 0
        strFile = Directory.GetDirectories(gsTargetAppPath & "File\")
        For i = 0 To strFile.Length - 1
            If strFile(i).Length > 0 Then
                'フォルダの場合は￥を付与する
                strFile(i) = AddYenMark(strFile(i))

                If File.Exists(strFile(i) & "LpFind" & gsToday & ".old") = True Then 'LpFindYYYYMMDD.old

                    'MOD START 2016/06/30
                    If IsNumeric(gsCommand) = False Then
                        '▽ファイルのバックアップ作成
                        If File.Exists(strFile(i) & "LpFind" & msDay & ".old") = True Then
                            File.Delete(strFile(i) & "LpFind" & msDay & ".old")
                        End If
                        If File.Exists(strFile(i) & "LpFind.mdb") = True Then
                            File.Copy(strFile(i) & "LpFind.mdb", strFile(i) & "LpFind" & msDay & ".old")
                        End If
                    End If
                    'MOD E N D 2016/06/30

                    clsFind.SourcePath = strFile(i) & "LpFind" & gsToday & ".old" 'LpFindYYYYMMDD.old
                    clsFind.TargetPath = strFile(i) & "LpFind.mdb"  'LpFind.mdb
                    clsFind.PerRange1 = 90
                    clsFind.PerRange2 = 98
                    clsFind.OldToNew()
                End If
            End If
        Next i

        clsFind = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(100)

        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub
    '----------------------------------------------------------------------
    '機能：引継ぎ
    '
    '返値：無し
    '----------------------------------------------------------------------
    Private Sub HikitugiFind()
        ' Holds a last-year conversion error so that the current-year part can still run. The
        ' error is thrown only after frmWait reaches 100.
        Dim exLastYear As Exception = Nothing
        On Error GoTo ErrHandle

        'ウィンドウオブジェクトのテキスト設定
        frmWait.SetText("関連語句データ", "更新中...")
        frmWait.SetPercent(90)

        Dim clsFind As New ClassFind
        'フォルダパスの設定（台帳）
        clsFind.SourceYear = gnSourceYear
        clsFind.SourcePath = gsSourceDataPath & "LpFind.mdb" 'LpFind.mdb

        ' The last-year paths, including the CD source, are assigned only when that part will run.
        ' The current-year paths are likewise assigned only when gbSaveFindDic is True.
        If gbSaveAllLastYear = True Then
            clsFind.TargetYearLastYear = gnCurrentYear
            clsFind.TargetPathLastYear = gsTargetDataPathLastYear & "LpFind.mdb"
            If geAppType = genmAppType.appZouen Then
                clsFind.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "\File\" & 2022.ToString() & "年度" & "\" & "LpFind.mdb"
            ElseIf geAppType = genmAppType.appDoboku Then
                clsFind.SourceCDPathLastYear = gsCdDir & "Land" & 2023.ToString() & "D\File\" & 2022.ToString() & "年度" & "\" & "LpFind.mdb"
            End If
        End If

        If gbSaveFindDic = True Then
            clsFind.TargetYear = gnCurrentYear
            clsFind.TargetPath = gsTargetDataPath & "LpFind.mdb" 'LpFind.mdb
        End If

        If gbSaveAllLastYear = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPathLastYear & "LpFind" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPathLastYear & "LpFind" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPathLastYear & "LpFind.mdb") = True Then
                    File.Copy(gsTargetDataPathLastYear & "LpFind.mdb", gsTargetDataPathLastYear & "LpFind" & msDay & ".old")
                End If
            End If

            ' The spans are 90–95 for last year and 95–100 for the current year. With no last-year
            ' part, the current year takes 90–100.
            clsFind.PerRange1 = 90
            clsFind.PerRange2 = 95

            ' A failed last-year part ends only that part; the current-year part below still runs,
            ' and the last-year error is passed on after it.
            On Error Resume Next
            clsFind.OldToNewLastYear()
            If Err.Number <> 0 Then exLastYear = Err.GetException()
            ' The handler is restored so that the backup and the current-year conversion below
            ' fail into ErrHandle as usual.
            On Error GoTo ErrHandle
        End If

        If gbSaveFindDic = True Then
            '▽ファイルのバックアップ作成
            If gsCommand <> "hikitugi" Then
                If File.Exists(gsTargetDataPath & "LpFind" & msDay & ".old") = True Then
                    File.Delete(gsTargetDataPath & "LpFind" & msDay & ".old")
                End If
                If File.Exists(gsTargetDataPath & "LpFind.mdb") = True Then
                    File.Copy(gsTargetDataPath & "LpFind.mdb", gsTargetDataPath & "LpFind" & msDay & ".old")
                End If
            End If

            If gbSaveAllLastYear = False Then
                clsFind.PerRange1 = 90
            Else
                clsFind.PerRange1 = 95
            End If

            clsFind.PerRange2 = 100

            clsFind.OldToNew()
        End If

        clsFind = Nothing

        'ウィンドウオブジェクトのパーセント設定
        frmWait.SetPercent(100)

        ' If the current-year part also failed, ErrHandle has already thrown that error and this
        ' line is never reached, so only the current-year error reaches HikitugiFukugen. Otherwise
        ' the held last-year error is thrown here and StepErr records it.
        If exLastYear IsNot Nothing Then Throw exLastYear
        Exit Sub

ErrHandle:
        Throw Err.GetException()

    End Sub

End Module
