' Handles the main form's ribbon buttons: editing the construction information, opening help,
' resetting, loading a saved file and choosing a minimum price entry. Resetting and loading both
' rebuild the working Access database. They close and dispose the gclsDbWork connection, delete
' the working file, copy in either the empty template or the chosen file, then reopen it before
' clearing or reloading the data classes. After each change the handlers call CalcMinPrice,
' SetLabelInfomation and SetEnabledButton, and set mbEdited, which ButtonLoad_Click checks before
' it discards edits. Loading also chooses the expense data folder in gsKeihiNendo and repoints the
' expense and criteria connections to it.
Partial Class FormHead
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the form's construction fields into DialogInfo and shows it modally. The values are
    ''' written back only when the dialog was not cancelled. Because of On Error Resume Next, a
    ''' failing step is skipped and the rest still runs; any error is cleared at the end.
    ''' </summary>
    Private Sub ButtonConstInfo_Click(sender As Object, e As EventArgs) Handles ButtonConstInfo.Click
        On Error Resume Next
        Using tempDialog As New DialogInfo
            tempDialog.ConstOrder = msConstOrder
            tempDialog.ConstName = msConstName
            tempDialog.ConstPrice = mcConstPrice
            tempDialog.ConstCalcMethod = meConstCalcMethod
            tempDialog.AdjustError = meAdjustError
            tempDialog.CalcBothPrice = mbCalcBothPrice

            tempDialog.ShowDialog(Me)

            If tempDialog.Cancel = False Then
                msConstOrder = tempDialog.ConstOrder
                msConstName = tempDialog.ConstName
                mcConstPrice = tempDialog.ConstPrice
                meConstCalcMethod = tempDialog.ConstCalcMethod
                meAdjustError = tempDialog.AdjustError
                mbCalcBothPrice = tempDialog.CalcBothPrice

                '標準計画価格を再計算して、int(-3)を上書きする
                CalcExpTargetPrice()

                '工種内訳数量をセットする
                LetGridHeadQuantAll()
                '保存後にmoveway、幅調整をする必要あり
                gSave_工種内訳書(-3)
                ' Keeps the previous gMoveWay(12) so the grid row heights below are reset only
                ' when the both-prices setting actually changed. gMoveWay(12) becomes 1 when
                ' mbCalcBothPrice is on and 0 otherwise, and it is set before CalcMinPrice runs.
                Dim nMemoryMoveWay12 As Integer = gMoveWay(12)
                If mbCalcBothPrice = True Then
                    gMoveWay(12) = 1
                Else
                    gMoveWay(12) = 0
                End If

                CalcMinPrice()
                SetLabelInfomation()
                SetEnabledButton()

                If gMoveWay(12) <> nMemoryMoveWay12 Then    'すなわちチェックをON/OFFした時
                    ' When both prices are on, every row of GridHead1 and GridHead2 gets single
                    ' height. When both prices are off, odd rows get double height and even rows
                    ' are collapsed to 0, so rows 1, 3 and 5 show while rows 2 and 4 are hidden.
                    ' Header row 0 is skipped by the loops and set afterwards.
                    SetGridAllRowHeight(GridHead0.Rows, gGridHeight * 2)
                    Select Case gMoveWay(12)
                        Case 1
                            SetGridAllRowHeight(GridHead1.Rows, gGridHeight)
                            SetGridAllRowHeight(GridHead2.Rows, gGridHeight)
                        Case Else
                            For lRow As Integer = 1 To GridHead1.Rows.Count - 1
                                Select Case lRow Mod 2
                                    Case 1
                                        GridHead1.Rows(lRow).Height = gGridHeight * 2
                                    Case Else
                                        GridHead1.Rows(lRow).Height = 0
                                End Select
                            Next
                            For lRow As Integer = 1 To GridHead2.Rows.Count - 1
                                Select Case lRow Mod 2
                                    Case 1
                                        GridHead2.Rows(lRow).Height = gGridHeight * 2
                                    Case Else
                                        GridHead2.Rows(lRow).Height = 0
                                End Select
                            Next
                    End Select
                    'ヘッダーは1回目の仮表示で幅の設定はしない
                    GridHead1.Rows(0).Height = gGridHeight * 2
                    GridHead2.Rows(0).Height = gGridHeight * 2
                End If

                ' Marks unsaved changes, so a later load asks before discarding them.
                mbEdited = True
            End If

            ' Close runs inside the Using block, which disposes the dialog when the block ends.
            tempDialog.Close()
        End Using
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

#Region "リボンメニュー"
    Private Sub ButtonHelp_Click(sender As Object, e As EventArgs) Handles ButtonHelp.Click
        On Error Resume Next
        ' Opens the compiled help file in the Help folder under gsAppPath, at the topic id that
        ' HelpProv holds for this form. Errors, such as a missing file, are cleared and not shown.
        Help.ShowHelp(Me, gsAppPath & "Help\MinPrice.chm", HelpNavigator.TopicId, HelpProv.GetHelpString(Me))
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    Private Sub ButtonInit_Click(sender As Object, e As EventArgs) Handles ButtonInit.Click
        On Error Resume Next
        Dim nAns As Integer
        ' Only a Yes answer resets; any other answer leaves the data untouched.
        nAns = MsgBox("入力した情報を破棄して、初期化してもよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
        If nAns = vbYes Then
            Call InitData()
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Resets to an empty working database and default field values. The old connection is closed
    ''' and disposed first so the working file can be deleted, and a new classHandleDatabase is made
    ''' only when a path was set. The empty template is copied only when the working file is gone
    ''' after DeleteFile10Times, so if it still exists that file is reopened.
    ''' </summary>
    Private Sub InitData()
        If gclsDbWork.ConnectionPath.Length > 0 Then
            gclsDbWork.ConnectionClose("", True)
            gclsDbWork.ConnectionDispose()
            gclsDbWork = Nothing
            gclsDbWork = New classHandleDatabase
        End If

        If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") = True Then
            DeleteFile10Times(gsDbPathWork & "LpWorkMinPrice.mdb")
        End If
        If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") = False Then
            System.IO.File.Copy(gsDbPathWork & "LpEmptyMinPrice.mdb", gsDbPathWork & "LpWorkMinPrice.mdb")
        End If

        gclsDbWork.ConnectionPath = gsDbPathWork & "LpWorkMinPrice.mdb"
        gclsDbWork.ConnectionOpen("FirstTime", False)

        msFileName = ""

        ' -1 means no minimum price entry is chosen, which matches ButtonMinPrice_Click accepting
        ' only indexes above -1.
        mlMinPriceBigIndex = -1
        msConstName = ""
        msConstOrder = ""
        mcConstPrice = Decimal.Zero
        meConstCalcMethod = genumConstCalcMethod.eNone
        meAdjustError = genumAdjustError.eNone
        mcTumiageKPrice = Decimal.Zero
        mcTumiageGPrice = Decimal.Zero
        mcTumiageIPrice = Decimal.Zero

        geExp = GEnumExpCalcMode.eNone
        Call gclsDataExp.Clear()
        Call gclsDataHead.Clear()
        Call gclsDataPublic.Clear()
        Call gclsDataUsedCris.Clear()

        gdsWork.Tables("Setting").Clear()

        ClearGridHead()
        '工種内訳数量をクリアする
        gclsDataHead.DeleteHeadNo(-3, -999999)
        ' Removes the head rows numbered -3 and -1, the same numbers LoadFile writes through
        ' gSave_工種内訳書(-3) and SaveGridHeadDetail("-1").
        gclsDataHead.DeleteHeadNo(-1, -999999)

        CalcMinPrice()
        SetLabelInfomation()
        SetEnabledButton()

        ' A fresh state has nothing to lose, so mbEdited is cleared; SetTitleText then shows the
        ' emptied file name.
        mbEdited = False

        SetTitleText()
    End Sub
    Private Sub ButtonLoad_Click(sender As Object, e As EventArgs) Handles ButtonLoad.Click
        On Error Resume Next

        ' The discard prompt appears only when there are unsaved edits; No cancels the load.
        If mbEdited = True Then
            Dim nAns As Integer
            nAns = MsgBox("入力した情報を破棄してもよろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
            If nAns = vbNo Then
                Exit Sub
            End If
        End If

        Dim sFolder As String
        ' The start folder is the last one LoadFile saved under the same global setting name; it
        ' defaults to the Data folder under gsAppPath.
        sFolder = GetDBSettingStrValue(GEnumSettingType.eGlobal, "制限価格sFolder", False, gsAppPath & "Data")

        With DialogOpen
            .AddExtension = True
            .CheckFileExists = True
            .DefaultExt = "MLMP"
            .FileName = ""
            .Filter = "制限価格逆算ファイル (*.MLMP)|*.MLMP"
            .FilterIndex = 0
            .InitialDirectory = sFolder
            .Multiselect = False
            .ShowReadOnly = False
        End With

        If DialogOpen.ShowDialog() = DialogResult.OK Then
            Call LoadFile(DialogOpen.FileName)
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Loads a saved file by copying it over the working database. It then reads the stored fields
    ''' and tables, chooses the expense data folder, recalculates the estimate and head grid, and
    ''' refreshes the minimum price. Any exception leads to the Catch block, which resets everything
    ''' to an empty state.
    ''' </summary>
    Private Sub LoadFile(sFileFullPath As String)
        '工事台帳から読込

        Dim sFolder As String
        Dim MdbData_Hd As DataRow()

        Try
            sFolder = GetFolderNameInPath(sFileFullPath)
            msFileName = GetFileNameInPath(sFileFullPath)

            ' Stores the folder of the dialog's chosen file, for use as the next open dialog's
            ' start folder.
            Call SaveDBSetting(GEnumSettingType.eGlobal, "制限価格sFolder", GetFolderNameInPath(DialogOpen.FileName), -999999999D, False)

            If gclsDbWork.ConnectionPath.Length > 0 Then
                gclsDbWork.ConnectionClose("", True)
                gclsDbWork.ConnectionDispose()
                gclsDbWork = Nothing
                gclsDbWork = New classHandleDatabase
            End If

            If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") = True Then
                DeleteFile10Times(gsDbPathWork & "LpWorkMinPrice.mdb")
            End If
            If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") = False Then
                System.IO.File.Copy(sFolder & msFileName, gsDbPathWork & "LpWorkMinPrice.mdb")
            Else
                ' If the working file survives the delete attempts, this exception sends control
                ' to the Catch reset instead of loading over the old data.
                Throw New System.IO.IOException("作業ファイルを削除できません。")
            End If

            gclsDbWork.ConnectionPath = gsDbPathWork & "LpWorkMinPrice.mdb"
            gclsDbWork.ConnectionOpen("FirstTime", False)

            Call LoadSettingDbToWork()

            '2022型
            mlMinPriceBigIndex = Convert.ToInt32(GetDBSettingNumValue(GEnumSettingType.eDoboku, "制限価格mlMinPriceBigIndex", True, Decimal.Zero))
            msConstName = GetDBSettingStrValue(GEnumSettingType.eDoboku, "制限価格msConstName", True, "")
            msConstOrder = GetDBSettingStrValue(GEnumSettingType.eDoboku, "制限価格msConstOrder", True, "")
            mcConstPrice = GetDBSettingNumValue(GEnumSettingType.eDoboku, "制限価格mcConstPrice", True, Decimal.Zero)
            meConstCalcMethod = GetDBSettingNumValue(GEnumSettingType.eDoboku, "制限価格meConstCalcMethod", True, Decimal.Zero)
            meAdjustError = GetDBSettingNumValue(GEnumSettingType.eDoboku, "制限価格meAdjustError", True, Decimal.Zero)
            mcTumiageKPrice = GetDBSettingNumValue(GEnumSettingType.eDoboku, "制限価格mcTumiageKPrice", True, Decimal.Zero)
            mcTumiageGPrice = GetDBSettingNumValue(GEnumSettingType.eDoboku, "制限価格mcTumiageGPrice", True, Decimal.Zero)
            mcTumiageIPrice = GetDBSettingNumValue(GEnumSettingType.eDoboku, "制限価格mcTumiageIPrice", True, Decimal.Zero)
            geExp = GetDBSettingNumValue(GEnumSettingType.eDoboku, "制限価格geExp", True, Decimal.Zero)

            ' The consumption tax is read straight from the Setting table. A missing row gives 5,
            ' while a row whose NumValue is null gets the zero passed as the ThatsNullNum
            ' fallback.
            MdbData_Hd = gdsWork.Tables("Setting").Select("[Type]=" & GEnumSettingType.eDoboku & " AND [Name]='制限価格gcSyouhizei'")
            If Not MdbData_Hd Is Nothing AndAlso MdbData_Hd.Length > 0 Then
                gcSyouhizei = ThatsNullNum(MdbData_Hd(0)("NumValue"), Decimal.Zero)
            Else
                gcSyouhizei = 5
            End If

            gclsDataExp.LoadWorkDB(gclsDbWork, "LpExp")
            gclsDataHead.LoadWorkDB(gclsDbWork, "LpHead")
            gclsDataPublic.LoadWorkDB(gclsDbWork, "[Public]")
            gclsDataUsedCris.LoadWorkDB(gclsDbWork, "UsedEntry")

            Call ConvertVer80Exp()

            '使用経費データ年度をファイルから取得する
            Call LoadFileKeihiNendo(sFileFullPath)

            ClearGridHead()

            '標準計画価格を再計算して、int(-3)を上書きする
            If dlgExpCalc Is Nothing OrElse dlgExpCalc.IsDisposed = True Then
                dlgExpCalc = New FormExpCalc
            End If
            dlgExpCalc.LoadForm(geExp, "", True)
            ExpCalc(GEnumExpSumFlg.eMit)

            '工事価格の時のつみあげ
            SetGridHeadTumiage()

            CalcExpTargetPrice()

            ' Head rows numbered -1 are removed before the grid detail is saved under -1 again, so
            ' only the freshly computed rows remain.
            gclsDataHead.DeleteHeadNo(-1, -999999)
            SaveGridHeadDetail("-1", GEnumOptMain.eKousyu)
            LetGridHeadQuantAll()
            '保存後にmoveway、幅調整をする必要あり
            gSave_工種内訳書(-3)

            CalcMinPrice()
            SetLabelInfomation()
            SetEnabledButton()
            mbEdited = False

        Catch
            ' Shows the error number and description, then clears the error before resetting.
            MsgBox("エラーが発生しました。" & vbCrLf &
                   Err.Number & vbCrLf &
                   Err.Description)
            Err.Clear()

            ' On any failure, the work file is reset to an empty copy, and the fields read from
            ' the file are cleared as well.
            If gclsDbWork.ConnectionPath.Length > 0 Then
                gclsDbWork.ConnectionClose("", True)
                gclsDbWork.ConnectionDispose()
                gclsDbWork = Nothing
                gclsDbWork = New classHandleDatabase
            End If

            If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") = True Then
                DeleteFile10Times(gsDbPathWork & "LpWorkMinPrice.mdb")
            End If
            If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") = False Then
                System.IO.File.Copy(gsDbPathWork & "LpEmptyMinPrice.mdb", gsDbPathWork & "LpWorkMinPrice.mdb")
            End If

            gclsDbWork.ConnectionPath = gsDbPathWork & "LpWorkMinPrice.mdb"
            gclsDbWork.ConnectionOpen("FirstTime", False)
            ' InitData repeats the work file reset and also clears every field and data class read
            ' so far.
            Call InitData()
        End Try

        ' Runs after both the success and failure paths, so the title reflects either the loaded
        ' file name or the cleared state.
        SetTitleText()
    End Sub
    ''' <summary>
    ''' Decides which expense data folder to recalculate with. When the file's MakeYear setting is
    ''' 2023 and its MakeKeihi folder exists under File, that folder is used without asking. If
    ''' MakeKeihi equals the current gsKeihiNendo and the folder exists, nothing changes and the
    ''' connections are left alone. A missing folder, an empty MakeKeihi or another year shows
    ''' DialogFileOpen, with the folder name or the file date as the hint.
    ''' </summary>
    Private Sub LoadFileKeihiNendo(sFileFullPath As String)
        Dim bChangeKeihiNendo As Boolean
        Dim bOpenKeihiNendo As Boolean
        Dim sMessage As String

        sMessage = ""

        If GetDBSettingNumValue(GEnumSettingType.eDoboku, "制限価格MakeYear", True, Decimal.Zero) = 2023 Then
            Dim sRead As String
            sRead = GetDBSettingStrValue(GEnumSettingType.eDoboku, "制限価格MakeKeihi", True, "")
            If sRead.Length > 0 Then
                If gsKeihiNendo <> sRead Then
                    If System.IO.Directory.Exists(gsAppPath & "File\" & sRead & "\") = True Then
                        gsKeihiNendo = sRead
                        bOpenKeihiNendo = True
                    Else
                        'ユーザーにきく
                        sMessage = "　作成当時の経費データ：" & sRead
                        bChangeKeihiNendo = True
                    End If
                Else
                    If System.IO.Directory.Exists(gsAppPath & "File\" & sRead & "\") = False Then
                        'ユーザーにきく
                        sMessage = "　作成当時の経費データ：" & sRead
                        bChangeKeihiNendo = True
                    End If
                End If
            Else
                ' This is the file's last write time, which a copy keeps.
                sMessage = "　作成日：" & System.IO.File.GetLastWriteTime(sFileFullPath)
                bChangeKeihiNendo = True
            End If
        Else
            'ユーザーにきく
            sMessage = "　作成日：" & System.IO.File.GetLastWriteTime(sFileFullPath).ToLongDateString
            bChangeKeihiNendo = True
        End If

        If bChangeKeihiNendo = True Then
            Using tempDialog As New DialogFileOpen
                tempDialog.Cancel = False
                tempDialog.Explain = "このファイルを作成したときと同じ経費データが存在しないため、" & vbCrLf &
                    "同じ状況を再現できません。" & vbCrLf &
                    sMessage & vbCrLf & vbCrLf &
                    "再計算を行う経費データを選択してください。" & vbCrLf & vbCrLf
                tempDialog.MdbDir = GetDBSettingStrValue(GEnumSettingType.eGlobal, "制限価格DbPath2", False, "")
                ' Without a cancel button, the chosen MdbDir replaces gsKeihiNendo only when the
                ' dialog reports Cancel as False.
                tempDialog.VisibleCancelButton = False

                tempDialog.ShowDialog()
                bOpenKeihiNendo = False
                If tempDialog.Cancel = False Then
                    gsKeihiNendo = tempDialog.MdbDir
                    bOpenKeihiNendo = True
                End If
            End Using
        End If

        If bOpenKeihiNendo = True Then
            ' Each connection is closed before its path changes, and the folder name is saved
            ' under DbPath2, which becomes the next dialog's default MdbDir.
            gsDbPathMasta = gsAppPath & "File\" & gsKeihiNendo & "\"

            Call gclsDbExp.ConnectionClose("", True)
            gclsDbExp.ConnectionPath = gsDbPathMasta & "LpExp.mdb"
            Call gclsDbCri.ConnectionClose("", True)
            gclsDbCri.ConnectionPath = gsDbPathMasta & "LpCri.mdb"

            Call SaveDBSetting(GEnumSettingType.eGlobal, "制限価格DbPath2", gsKeihiNendo, -999999999D, False)
            SetTitleText()
        End If
    End Sub
    ''' <summary>
    ''' Passes the current index to the list dialog. A returned value of -1 or the same index leaves
    ''' the state and mbEdited unchanged, while SetLabelInfomation still refreshes the labels either
    ''' way.
    ''' </summary>
    Private Sub ButtonMinPrice_Click(sender As Object, e As EventArgs) Handles ButtonMinPrice.Click
        On Error Resume Next
        Using tempDialog As New DialogExpMinPriceList
            tempDialog.BigIndex = mlMinPriceBigIndex
            Call tempDialog.ShowDialog()
            If tempDialog.BigIndex > -1 Then
                If mlMinPriceBigIndex <> tempDialog.BigIndex Then
                    mlMinPriceBigIndex = tempDialog.BigIndex
                    CalcMinPrice()
                    mbEdited = True
                End If
            End If
        End Using
        SetLabelInfomation()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
#End Region

End Class
