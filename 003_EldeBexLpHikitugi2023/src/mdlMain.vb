''' <summary>
''' Starts the data takeover and restore tool and holds the state its forms share. Main reads the
''' command line and works out the install folder, this year's data folder and last year's. It stops
''' if the Windows folder is missing, the settings database is locked or the product type can't be
''' read, and otherwise creates the three hidden target forms. With no command it shows the menu,
''' "hikitugi" opens the folder form for a takeover, and a numeric command runs a restore at once
''' and then closes every form. The forms use DisposeFormInstance, SetLocationAllForm and
''' ShowCancelMessage to move, close and confirm cancelling as a group.
''' </summary>
Module mdlMain

    ''' <summary>
    ''' appNone is also what GetAppType returns when the database is missing or its setting is
    ''' neither 0 nor 1, which makes Main exit.
    ''' </summary>
    Friend Enum genmAppType
        appNone = 0
        appZouen
        appDoboku
    End Enum

    ''' <summary>
    ''' Main sets insHikitugi for the "hikitugi" command and insFukugen for a numeric command.
    ''' </summary>
    Friend Enum genmHikitugiType
        insHikitugi
        insFukugen
    End Enum

    ''' <summary>
    ''' Year of the data this build writes; the data folder names and the previous-year folder are
    ''' derived from it, and the cancel prompt's title shows it.
    ''' </summary>
    Friend Const gnCurrentYear As Integer = 2023

    Friend gclsHandleDao As New LpHandleDao.ClassHandleDao
    Friend gsCaption As String
    ''' <summary>
    ''' After Main's parsing this is empty, "hikitugi" or a numeric string; any other first argument
    ''' is cleared so the menu is shown.
    ''' </summary>
    Friend gsCommand As String
    Friend gbStaffMode As Boolean
    Friend gsCommandCdPath As String
    Friend gbCommandNoMessage As Boolean
    ''' <summary>
    ''' Set from the numeric command only in restore mode and stays empty otherwise.
    ''' </summary>
    Friend gsToday As String = ""
    Friend geHikitugiType As genmHikitugiType
    Friend gsTargetAppPath As String
    Friend gsTargetDataPath As String
    Friend gsTargetDataPathLastYear As String
    Friend gsTargetSettingFilePath As String
    Friend gsWinDir As String
    Friend gsCommonAppDataDir As String
    Friend gsCdDir As String
    Friend geAppType As genmAppType
    Friend gsAppName As String
    ''' <summary>
    ''' In restore mode Main sets the source year and paths to the current year and target paths, so
    ''' the restore reads from the same install.
    ''' </summary>
    Friend gnSourceYear As Integer
    Friend gsSourceAppPath As String
    Friend gsSourceDataPath As String
    Friend gsAutoHitutugiPriceNo As String
    Friend gbSaveCover As Boolean
    Friend gbSaveExp As Boolean
    Friend gbSaveSetting As Boolean
    Friend gbSaveCri As Boolean
    Friend gbSaveVal As Boolean
    Friend gbSaveKousyu As Boolean
    Friend gbSaveFindDic As Boolean
    Friend gbSavePlantManure As Boolean
    Friend gbSavePlantBugakari As Boolean
    Friend gbSaveAllLastYear As Boolean
    Friend frmTargetDir As FormTargetDir
    Friend frmTargetFile1 As FormTargetFile1
    Friend frmTargetFile2 As FormTargetFile2
    Friend frmWait As FormWait
    ''' <summary>
    ''' Set once the cancel prompt has been shown or the restore has finished, so later form
    ''' closings, including those caused by DisposeFormInstance, don't ask again.
    ''' </summary>
    Friend gbShowedCancelMessage As Boolean

    Friend Sub Main()

        ' Errors from any step below are skipped and cleared at the end rather than stopping
        ' start-up.
        On Error Resume Next

        '起動初期処理-----------------------------------------------------------------
        Cursor.Current = Cursors.WaitCursor

        Dim sCommand() As String
        GetCommandToArray(sCommand)

        '起動オプション
        '* hikitugi → 引き継ぎ
        gsCommand = sCommand(0)
        ' The first argument picks the mode: "hikitugi" may carry a second argument kept in
        ' gsCommandCdPath, a number may carry "NoMessage" to set gbCommandNoMessage, and anything
        ' else is cleared.
        If Len(gsCommand) > 0 Then
            If gsCommand = "hikitugi" Then
                If sCommand.GetUpperBound(0) > 0 Then gsCommandCdPath = ThatsNull(sCommand(1))
            ElseIf Not IsNumeric(gsCommand) Then
                gsCommand = ""
            Else
                If sCommand.GetUpperBound(0) > 0 Then gbCommandNoMessage = ThatsNull(sCommand(1)) = "NoMessage"
            End If
        End If

        sCommand = Nothing

        ' The concatenations below rely on this path ending in a separator.
        gsTargetAppPath = AddYenMark(My.Application.Info.DirectoryPath)
        gsTargetDataPathLastYear = gsTargetAppPath & ("File\" & (gnCurrentYear - 1).ToString) & "年度\"
        ' For a year constant Y, File\(Y+1)年度(一部更新)\ is used as the data folder when it already
        ' exists, otherwise File\Y年度\; the last-year path is File\(Y-1)年度\ in either case.
        If Not System.IO.Directory.Exists(gsTargetAppPath & ("File\" & (gnCurrentYear + 1).ToString & "年度(一部更新)\")) Then
            gsTargetDataPath = gsTargetAppPath & ("File\" & gnCurrentYear.ToString & "年度\")

        Else
            gsTargetDataPath = gsTargetAppPath & ("File\" & (gnCurrentYear + 1).ToString & "年度(一部更新)\")
        End If
        gsWinDir = GetPathWindows()
        ' End terminates the process at once without running any form closing code.
        If gsWinDir.Length = 0 Then
            End
        End If

        gsCommonAppDataDir = GetPathCommonApplicationData()

        ' The settings database must not be locked by another program, because GetAppType opens it
        ' next.
        If Not (CheckFileLockTest(gsTargetAppPath & "File\LpSet.mdb") = 0) Then
            MsgBox("関連ソフトを終了してください。データを取得できません。", MsgBoxStyle.Critical, "データの引継・復元")
            End
        End If

        geAppType = GetAppType()
        Select Case geAppType
            Case genmAppType.appZouen : gsAppName = "見積ランド"
            Case genmAppType.appDoboku : gsAppName = "ランド"
            Case Else
                MsgBox("インストールフォルダが正しくないため、引き継げません。", MsgBoxStyle.Critical, "データの引継・復元")
                End
        End Select

        ' Staff mode is on when a file named LpStaff exists in the install folder; its content
        ' isn't read.
        gbStaffMode = System.IO.File.Exists(gsTargetAppPath & "LpStaff")

        ' The forms must exist before either branch below uses frmTargetDir or the restore runs.
        MakeFormInstance()

        Cursor.Current = Cursors.Default

        If Len(gsCommand) = 0 Then
            FormMenu.Show()

        Else
            If gsCommand = "hikitugi" Then
                geHikitugiType = genmHikitugiType.insHikitugi
                gsCaption = "データの引き継ぎ"
                frmTargetDir.Disp()
                frmTargetDir.Show()
            End If
            ' A restore runs synchronously with no form shown; the flag is set before disposing so
            ' closing the forms raises no cancel prompt.
            If IsNumeric(gsCommand) Then
                gsToday = gsCommand
                geHikitugiType = genmHikitugiType.insFukugen
                gsCaption = "データの復元"
                gnSourceYear = gnCurrentYear
                gsSourceAppPath = gsTargetAppPath
                gsSourceDataPath = gsTargetDataPath

                HikitugiFukugen()

                gbShowedCancelMessage = True
                DisposeFormInstance()
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Reads setting ID 60 from the Environ table, where "0" maps to appZouen and "1" to appDoboku.
    ''' Any other value, an empty result or a missing file leaves the default appNone.
    ''' </summary>
    Private Function GetAppType() As genmAppType

        On Error Resume Next

        If System.IO.File.Exists(gsTargetAppPath & "File\LpSet.mdb") Then

            Dim clsHdb As New ClassHandleDatabase

            clsHdb.ConnectionPath = gsTargetAppPath & "File\LpSet.mdb"
            clsHdb.ConnectionOpen()

            Dim sAppName As String = clsHdb.ExecuteScalarString("SELECT SetName FROM Environ WHERE [ID]=60;")
            If Len(sAppName) > 0 Then
                Select Case ThatsNullNum(sAppName)
                    Case 0 : GetAppType = genmAppType.appZouen
                    Case 1 : GetAppType = genmAppType.appDoboku
                End Select
            End If

            clsHdb.ConnectionClose()
            clsHdb.ConnectionDispose()

        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Creates new instances on every call and hides them; FormMenu is the default instance and
    ''' isn't created here.
    ''' </summary>
    Friend Sub MakeFormInstance()

        On Error Resume Next

        frmTargetDir = New FormTargetDir
        frmTargetFile1 = New FormTargetFile1
        frmTargetFile2 = New FormTargetFile2

        frmTargetDir.Hide()
        frmTargetFile1.Hide()
        frmTargetFile2.Hide()

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' With frmMoto given, closes and disposes every other form but leaves frmMoto for its caller
    ''' to close, as ShowCancelMessage does; without it, all four forms are closed. Forms that are
    ''' Nothing are skipped.
    ''' </summary>
    Friend Sub DisposeFormInstance(Optional ByVal frmMoto As Form = Nothing)

        On Error Resume Next

        If Not (frmMoto Is Nothing) Then
            If Not (frmTargetDir Is Nothing) Then
                If Not (frmMoto.Equals(frmTargetDir)) Then
                    frmTargetDir.Close()
                    frmTargetDir.Dispose()
                End If
            End If
            If Not (frmTargetFile1 Is Nothing) Then
                If Not (frmMoto.Equals(frmTargetFile1)) Then
                    frmTargetFile1.Close()
                    frmTargetFile1.Dispose()
                End If
            End If
            If Not (frmTargetFile2 Is Nothing) Then
                If Not (frmMoto.Equals(frmTargetFile2)) Then
                    frmTargetFile2.Close()
                    frmTargetFile2.Dispose()
                End If
            End If
            If Not (FormMenu Is Nothing) Then
                If Not (frmMoto.Equals(FormMenu)) Then
                    FormMenu.Close()
                    FormMenu.Dispose()
                End If
            End If

        Else
            If Not (frmTargetDir Is Nothing) Then
                frmTargetDir.Close()
                frmTargetDir.Dispose()
            End If

            If Not (frmTargetFile1 Is Nothing) Then
                frmTargetFile1.Close()
                frmTargetFile1.Dispose()
            End If
            If Not (frmTargetFile2 Is Nothing) Then
                frmTargetFile2.Close()
                frmTargetFile2.Dispose()
            End If
            If Not (FormMenu Is Nothing) Then
                FormMenu.Close()
                FormMenu.Dispose()
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Moves the four forms to frm's top-left corner so the next form appears where the current one
    ''' was; BoundsSpecified.Location makes the zero width and height ignored.
    ''' </summary>
    Friend Sub SetLocationAllForm(ByVal frm As Form)
        On Error Resume Next

        FormMenu.SetBounds(frm.Left, frm.Top, 0, 0, BoundsSpecified.Location)
        frmTargetDir.SetBounds(frm.Left, frm.Top, 0, 0, BoundsSpecified.Location)
        frmTargetFile1.SetBounds(frm.Left, frm.Top, 0, 0, BoundsSpecified.Location)
        frmTargetFile2.SetBounds(frm.Left, frm.Top, 0, 0, BoundsSpecified.Location)

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the user closed the form by hand and answered No, so the caller can
    ''' cancel the close. A Yes answer closes the other forms and then frmMoto, while any other
    ''' close reason, or a prompt already shown, returns False without asking.
    ''' </summary>
    Friend Function ShowCancelMessage(ByVal frmMoto As Form, ByVal e As FormClosingEventArgs) As Boolean
        On Error Resume Next

        If Not gbShowedCancelMessage Then
            If e.CloseReason = CloseReason.UserClosing Then
                ' The flag is set before the prompt so the closings started by a Yes answer don't
                ' show it again.
                gbShowedCancelMessage = True
                Select Case MsgBox(gsCaption & "を中止しますか？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, gsCaption & gnCurrentYear.ToString)
                    Case MsgBoxResult.Yes
                        DisposeFormInstance(frmMoto)
                        frmMoto.Close()

                    Case MsgBoxResult.No
                        ShowCancelMessage = True
                End Select
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function
End Module
