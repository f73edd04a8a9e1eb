' Lets the user pick a source Access price database and copy chosen price columns from it into the
' open database gclsDbCri. Each of the ten source combos stands for target column PriceN, where N
' is the combo number plus 1. Its selected index k, from 1 to 10, names source column k, and index
' 0 leaves that column alone. GetTikuName reads the source's district names and
' SetComboListCriKind loads them into the combos, both on load and after a new file is picked. On
' OK, ImportSekisan and then, when gbExistCriKensetu is set, ImportKensetu clear the chosen
' columns and refill them through a temporary linked table, LinkHikitugi, that MakeLinkTable
' attaches to gclsDbCri.
Imports System.Windows.Forms
Imports System.IO
Imports EldeBex.LpHandleDao

Partial Friend Class dlgImport

    ''' <summary>
    ''' Shared by all ten combos, so any selection change re-evaluates whether OK may be pressed.
    ''' </summary>
    Private Sub cboSource_SelectedIndexChanged(sender As Object, eventArgs As EventArgs) Handles cboSource9.SelectedIndexChanged, cboSource8.SelectedIndexChanged, cboSource7.SelectedIndexChanged, cboSource6.SelectedIndexChanged, cboSource5.SelectedIndexChanged, cboSource4.SelectedIndexChanged, cboSource3.SelectedIndexChanged, cboSource2.SelectedIndexChanged, cboSource1.SelectedIndexChanged, cboSource0.SelectedIndexChanged
        On Error Resume Next

        Dim i As Int32 = 0
        ' Scans combos 0 to 9 for the first one with a real selection (index above 0). When none
        ' has one, i ends at 10, so GetCboSource is never asked for index 10.
        Do While GetCboSource(i).SelectedIndex <= 0
            i += 1
            If i > 9 Then Exit Do
        Loop
        ' OK is enabled only while some combo has a selection. The import code relies on this,
        ' because otherwise its SET lists would be empty.
        cmdOK.Enabled = (i <= 9)

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, eventArgs As EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        Me.DialogResult = DialogResult.Cancel

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub dlgImport_Load(sender As Object, eventArgs As EventArgs) Handles MyBase.Load
        On Error Resume Next

        hlp.HelpNamespace = gsAppPath & "Help\EditCri.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eImport).ToString)

        lblInfo.Text = ""
        lblInfo.Refresh()

        ' Each label gets its combo's height, so the centring offset (comboHeight - labelHeight) \
        ' 2 is 0. For example, 21 and 21 give 0, and the label simply shares the combo's Top.
        For i As Int32 = 0 To 9
            GetLblTarget(i).Height = GetCboSource(i).Height
            GetLblTarget(i).Top = GetCboSource(i).Top + (GetCboSource(i).Height - GetLblTarget(i).Height) \ 2
        Next i

        ' msPathSource is kept between showings, so a path picked earlier is reused. Only an empty
        ' path falls back to the folder derived from the current database path.
        If Len(msPathSource) = 0 Then
            msPathSource = GetFileUeDir(gclsDbCri.ConnectionPath, 1)
        End If

        lblPathSource.Text = msPathSource
        ToolTip1.SetToolTip(lblPathSource, msPathSource)
        ' District names must be read before SetComboListCriKind, which builds the combo items
        ' from msTikuSekisan.
        GetTikuName(msPathSource)

        SetComboListCriKind()

        lblPathTarget.Text = gclsDbCri.ConnectionPath
        ToolTip1.SetToolTip(lblPathTarget, gclsDbCri.ConnectionPath)

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdReference_Click(sender As Object, eventArgs As EventArgs) Handles cmdReference.Click
        On Error Resume Next

        With ofd
            ' The dialog starts in the folder of the currently shown source path.
            .InitialDirectory = GetFileUeDir(lblPathSource.Text, 0)
            .ShowReadOnly = False
            .FileName = "LpCri.mdb"
            Select Case geOyaType
                Case genumOyaType.eMit
                    .Filter = "単価ファイル (LpCri.mdb;LpCri*.Old;見積ランド.mdb)|LpCri.mdb;LpCri*.Old;見積ランド.mdb"
                Case genumOyaType.eDob
                    .Filter = "単価ファイル (LpCri.mdb;LpCri*.Old)|LpCri.mdb;LpCri*.Old"
            End Select
            .FilterIndex = 0
            If .ShowDialog() = DialogResult.OK Then
                msPathSource = .FileName
                lblPathSource.Text = msPathSource
                ToolTip1.SetToolTip(lblPathSource, msPathSource)
                GetTikuName(msPathSource)
                SetComboListCriKind()
            End If
        End With

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdOK_Click(sender As Object, eventArgs As EventArgs) Handles cmdOK.Click
        On Error Resume Next

        ' The extension check uses UCase, so "x.mdb" and "X.MDB" both pass. A file chosen through
        ' the LpCri*.Old filter is rejected here, because only a ".MDB" ending passes.
        If File.Exists(msPathSource) = False OrElse UCase(Strings.Right(msPathSource, 4)) <> ".MDB" Then
            Call MsgBox(msPathSource & "が見つかりません", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), gsTitle)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        Dim bRet As Boolean = ImportSekisan()

        ' The construction-price step runs only after the main step succeeded and only when the
        ' program has that data set.
        If bRet AndAlso gbExistCriKensetu Then
            bRet = ImportKensetu()
        End If

        Me.Cursor = Cursors.Default

        ' The label reads 100% even when a step failed. In that case the dialog stays open and
        ' gbNeedSave is left unchanged.
        lblInfo.Text = "取り込んでいます...　100%"
        lblInfo.Refresh()

        If bRet Then
            gbNeedSave = True

            frmTop.RefreshList("", False)
            Me.DialogResult = DialogResult.OK
        End If

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns False when the user declines the prompt or any statement fails. If the source file
    ''' is missing, it exits without setting a result, so it returns False then too.
    ''' </summary>
    Private Function ImportSekisan() As Boolean
        On Error GoTo ErrorHandle

        Dim sSourceShortName As String

        If File.Exists(msPathSource) = False Then
            Exit Function
        End If

        Dim iRet As Int32 = CInt(MsgBox("取り込みを開始します。", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.YesNo, MsgBoxStyle), gsTitle))
        If iRet = MsgBoxResult.No Then ImportSekisan = False : Exit Function      '取消が選択された場合

        lblInfo.Text = "取り込んでいます..."
        lblInfo.Refresh()

        ' Progress is reported as n / iSteps. With the construction step there are 5 steps, so
        ' pass 3 shows 60% and ImportKensetu continues from there; otherwise 3 steps reach 100%.
        Dim iSteps As Int32 = 3
        If gbExistCriKensetu Then iSteps = 5

        Dim sDbR As New ClassHandleDatabase
        sDbR.ConnectionPath = msPathSource

        ' Entry is optional in the source, and the Entry pass is skipped without it. Val_Ind
        ' selects which column naming the source uses.
        Dim dbSourceExistEntry As Boolean = sDbR.IsExistTable("Entry")
        Dim dbSourceExistVal_Ind As Boolean = sDbR.IsExistTable("Val_Ind")

        ' Builds "Price1=0,Price4=0" for the selected targets. The chosen columns are cleared in
        ' Cri and Woody first, so codes missing from the source end at 0 instead of keeping old
        ' prices.
        Dim sSourceSetString As String = ""
        Dim i As Int32 = 0
        Do While i <= 9
            If GetCboSource(i).SelectedIndex > 0 Then
                If Len(sSourceSetString) = 0 Then
                    sSourceSetString = "Price" & CStr(i + 1) & "=0"
                Else
                    sSourceSetString = sSourceSetString & ",Price" & CStr(i + 1) & "=0"
                End If
            End If
            i += 1
        Loop
        gclsDbCri.Execute("UPDATE Cri   SET " & sSourceSetString)
        gclsDbCri.Execute("UPDATE Woody SET " & sSourceSetString)

        Dim sFldTankaCode As String
        Dim sFldTankaPrice As String
        ' A source with a Val_Ind table stores its code and prices as ｺｰﾄﾞ and 単価1..単価10;
        ' otherwise it uses Code and Price1..Price10.
        If dbSourceExistVal_Ind Then
            sFldTankaCode = "ｺｰﾄﾞ"
            sFldTankaPrice = "単価"
        Else
            sFldTankaCode = "Code"
            sFldTankaPrice = "Price"
        End If

        ' Pass 1 links the source Cri into local Cri, and pass 2 links the source Entry into local
        ' Cri. Pass 3 links Woody into Woody. Because pass 2 runs after pass 1, Entry prices
        ' override Cri prices for matching codes.
        For n As Int32 = 1 To 3
            Dim sSourceTable As String
            Dim sTargetTable As String

            Select Case n
                Case 1
                    sTargetTable = "Cri"
                    sSourceTable = "Cri"
                Case 2
                    sTargetTable = "Entry"
                    sSourceTable = "Cri"
                Case Else
                    sTargetTable = "Woody"
                    sSourceTable = "Woody"
            End Select

            ' Only the Entry pass can be skipped, and only when the source has no Entry table.
            ' Progress is still advanced for it.
            If Not (sTargetTable = "Entry" And dbSourceExistEntry = False) Then
                sSourceSetString = ""
                i = 0
                Dim sPriceTable As String = "元"
                Do While i <= 9
                    If GetCboSource(i).SelectedIndex > 0 Then
                        If Len(sSourceSetString) = 0 Then
                            ' For example, if combo 0 has index 3 and the source uses Val_Ind,
                            ' this gives "Cri.Price1=元.単価3". The local column number comes from
                            ' the combo position, and the source column number comes from the
                            ' selected index.
                            sSourceSetString = sSourceTable & ".Price" & CStr(i + 1) & "=" & sPriceTable & "." & sFldTankaPrice & CStr(GetCboSource(i).SelectedIndex)
                        Else
                            sSourceSetString = sSourceSetString & "," & sSourceTable & ".Price" & CStr(i + 1) & "=" & sPriceTable & "." & sFldTankaPrice & CStr(GetCboSource(i).SelectedIndex)
                        End If
                    End If
                    i += 1
                Loop

                ' The source table named by sTargetTable is linked into gclsDbCri as LinkHikitugi.
                ' The UPDATE below then joins it, aliased 元, on the local [Code].
                MakeLinkTable(sDbR, sTargetTable, "LinkHikitugi")
                ' Local rows with no matching code keep the 0 set above.
                gclsDbCri.Execute("UPDATE " & sSourceTable & " INNER JOIN LinkHikitugi AS " & sPriceTable & " ON " & sSourceTable & ".[Code]" & "=" & sPriceTable & "." & sFldTankaCode & " SET " & sSourceSetString)
                If gclsDbCri.IsExistTable("LinkHikitugi") Then
                    gclsDbCri.Execute("DROP Table LinkHikitugi;")
                End If
            End If

            ' CInt rounds the percentage, so 1/3 shows 33% and 2/3 shows 67%.
            lblInfo.Text = "取り込んでいます...　" & CInt(n / iSteps * 100).ToString & "%"
            lblInfo.Refresh()
        Next n

        ' The new source district name becomes the price name for each imported column, both in
        ' gsPriceName and in the header row of frmTop's grid.
        For i = 0 To 9
            If GetCboSource(i).SelectedIndex > 0 Then
                gsPriceName(i) = GetCboSource(i).Text
                frmTop.gridList(0, "Price" & CStr(i + 1)) = GetCboSource(i).Text
            End If
        Next i

        sDbR.ConnectionClose("", True)
        sDbR.ConnectionDispose()
        sDbR = Nothing

        ' A No answer has already exited by this point, so this yields True.
        ImportSekisan = (iRet = MsgBoxResult.Yes)

        Exit Function
ErrorHandle:
        ' For error 3031, when sSourceShortName equals GetShortP(), it is switched to GetLongP()
        ' and Resume retries the statement that failed. Any other error falls through to cleanup.
        If Err.Number = 3031 Then
            If sSourceShortName = GetShortP() Then
                sSourceShortName = GetLongP()
                Resume
            End If
        End If
        ' The cleanup removes the link table and closes the source connection, then reports the
        ' error and returns False. Price columns cleared before the failure stay cleared.
        If gclsDbCri.IsExistTable("LinkHikitugi") Then
            gclsDbCri.Execute("DROP Table LinkHikitugi;")
        End If
        If Not (sDbR Is Nothing) Then
            sDbR.ConnectionClose("", True)
            sDbR.ConnectionDispose()
        End If
        Call MsgBox(Err.Description, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "ImportData")
        lblInfo.Text = ""
        lblInfo.Refresh()
        Err.Clear()
        ImportSekisan = False
        Exit Function

    End Function

    ''' <summary>
    ''' Mirrors ImportSekisan for the Cri_KB and Woody_KB tables. The source columns are always
    ''' named Code and PriceN here, whatever the source's layout.
    ''' </summary>
    Private Function ImportKensetu() As Boolean
        On Error GoTo ErrorHandle

        Dim sSourceShortName As String

        If File.Exists(msPathSource) = False Then
            Exit Function
        End If

        ' Starts at 60%, where ImportSekisan's five-step count left off.
        lblInfo.Text = "取り込んでいます...　" & CInt(3 / 5 * 100).ToString & "%"
        lblInfo.Refresh()

        Dim sDbR As New ClassHandleDatabase
        sDbR.ConnectionPath = msPathSource

        ' A source without Cri_KB has nothing for this step, which counts as success, so the
        ' dialog can still close.
        Dim bExist As Boolean = sDbR.IsExistTable("Cri_KB")
        If bExist = False Then
            sDbR.ConnectionClose("", True)
            sDbR.ConnectionDispose()
            ImportKensetu = True : Exit Function
        End If

        Dim sSourceTable As String
        Dim sTargetTable As String
        Dim sSetString As String = ""
        Dim i As Int32 = 0

        ' Each part is prefixed with a comma, and Substring(1) then drops the first one. For
        ' example, ",Price2=0,Price5=0" becomes "Price2=0,Price5=0".
        Do While i <= 9
            If GetCboSource(i).SelectedIndex > 0 Then
                sSetString = sSetString & ",Price" & CStr(i + 1) & "=0"
            End If
            i += 1
        Loop

        sSetString = sSetString.Substring(1, Len(sSetString) - 1)
        gclsDbCri.Execute("UPDATE Cri_KB   SET " & sSetString)
        gclsDbCri.Execute("UPDATE Woody_KB SET " & sSetString)

        ' Both passes link the source table of the same name, and the link's alias is SourceT.
        For n As Int32 = 1 To 2
            If n = 1 Then
                sSourceTable = "Cri_KB"
                sTargetTable = "Cri_KB"
            Else
                sSourceTable = "Woody_KB"
                sTargetTable = "Woody_KB"
            End If

            sSetString = ""
            i = 0
            Do While i <= 9
                If GetCboSource(i).SelectedIndex > 0 Then
                    ' For example, combo 2 with index 7 gives ",Woody_KB.Price3=SourceT.Price7".
                    sSetString = sSetString & "," & sTargetTable & ".Price" & CStr(i + 1) & "=SourceT." & "Price" & CStr(GetCboSource(i).SelectedIndex)
                End If
                i += 1
            Loop

            If Len(sSetString) > 0 Then
                sSetString = sSetString.Substring(1, Len(sSetString) - 1)

                MakeLinkTable(sDbR, sSourceTable, "LinkHikitugi")
                gclsDbCri.Execute("UPDATE " & sTargetTable & " INNER JOIN LinkHikitugi AS SourceT ON " & sTargetTable & ".[Code]=SourceT.Code SET " & sSetString)
                If gclsDbCri.IsExistTable("LinkHikitugi") Then
                    gclsDbCri.Execute("DROP Table LinkHikitugi;")
                End If
            End If

            ' Pass 1 shows 80% and pass 2 shows 100%.
            lblInfo.Text = "取り込んでいます...　" & CInt((n + 3) / 5 * 100).ToString & "%"
            lblInfo.Refresh()

        Next n

        sDbR.ConnectionClose("", True)
        sDbR.ConnectionDispose()
        sDbR = Nothing

        ImportKensetu = True

        Exit Function
ErrorHandle:
        If Err.Number = 3031 Then
            If sSourceShortName = GetShortP() Then
                sSourceShortName = GetLongP()
                Resume
            End If
        End If
        If gclsDbCri.IsExistTable("LinkHikitugi") Then
            gclsDbCri.Execute("DROP Table LinkHikitugi;")
        End If
        If Not (sDbR Is Nothing) Then
            sDbR.ConnectionClose("", True)
            sDbR.ConnectionDispose()
        End If
        Call MsgBox(Err.Description, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "ImportData")
        lblInfo.Text = ""
        lblInfo.Refresh()
        Err.Clear()
        ImportKensetu = False
        Exit Function

    End Function

    ''' <summary>
    ''' Fills msTikuSekisan (and msTikuKensetu when construction data exists) with ten names, one
    ''' for each source price column. The source is the 地区名 table, or else LpSet.mdb. Any error just
    ''' closes the source connection and keeps whatever names were set so far.
    ''' </summary>
    Private Sub GetTikuName(sCriPath As String)
        On Error GoTo ErrorHandle

        ' Defaults "単価1".."単価10" are set first. They remain when the path is not an existing .mdb,
        ' and also for a Val_Ind source, whose columns carry these same names.
        For i As Int32 = 0 To 9
            msTikuSekisan(i) = "単価" & CStr(i + 1)
            msTikuKensetu(i) = "単価" & CStr(i + 1)
        Next i
        mbExistKensetu = False

        If Not (File.Exists(sCriPath) AndAlso UCase(Strings.Right(sCriPath, 4)) = ".MDB") Then Exit Sub

        Dim sDbSourcePath As String
        Dim bExistTable As Boolean
        Dim sDbR As New ClassHandleDatabase
        sDbR.ConnectionPath = sCriPath

        bExistTable = sDbR.IsExistTable("Val_Ind")
        Dim sDbR2 As ClassHandleDatabase
        If bExistTable = False Then
            Dim i As Int32 = 0
            ' A name table with fewer than 3 columns is ignored. Blank names fall back to the
            ' default for that position.
            Using dtTika As DataTable = sDbR.DataTable("SELECT * FROM 地区名 ORDER BY [ID]")
                If dtTika Is Nothing OrElse dtTika.Rows.Count = 0 OrElse dtTika.Columns.Count < 3 Then
                Else
                    Dim iCnt As Int32 = dtTika.Rows.Count - 1
                    For j As Int32 = 0 To iCnt
                        msTikuSekisan(i) = ThatsNull(dtTika.Rows(j)("地区名"))
                        If Len(msTikuSekisan(i)) = 0 Then msTikuSekisan(i) = "単価" & CStr(i + 1)
                        i += 1
                    Next j
                End If
            End Using
            ' Ten or more names read from 地区名 mark the names as complete. Fewer sends the lookup
            ' on to LpSet.mdb.
            If i < 10 Then
            Else
                bExistTable = True
            End If
        End If

        If bExistTable = False Then
            ' LpSet.mdb is searched for first via GetFileUeDir with 0, then with 1.
            sDbSourcePath = GetFileUeDir(sCriPath, 0) & "LpSet.mdb"
            If File.Exists(sDbSourcePath) = False Then
                sDbSourcePath = GetFileUeDir(sCriPath, 1) & "LpSet.mdb"
            End If
            If File.Exists(sDbSourcePath) Then
                sDbR2 = New ClassHandleDatabase
                sDbR2.ConnectionPath = sDbSourcePath
                ' Environ rows with IDs 11 to 20, in ID order, overwrite the names from position 0
                ' onward. Here blank values are not replaced with defaults.
                Using dt As DataTable = sDbR2.DataTable("SELECT SetName FROM Environ WHERE ID>=11 AND ID<=20 ORDER BY ID;")
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                    Else
                        Dim i As Int32 = 0
                        Dim iRec As Int32 = dt.Rows.Count - 1
                        For j As Int32 = 0 To iRec
                            msTikuSekisan(i) = ThatsNull(dt.Rows(j)("SetName"))
                            i += 1
                        Next j
                    End If
                End Using
                sDbR2.ConnectionClose("", True)
                sDbR2.ConnectionDispose()
                sDbR2 = Nothing
            End If
        End If

        mbExistKensetu = False
        ' Construction names are read only when the program has that data set and the source's
        ' Cri_KB holds at least one code. Only then is mbExistKensetu True.
        If gbExistCriKensetu Then
            If sDbR.IsExistTable("Cri_KB") Then
                Dim dbCnt As Decimal = sDbR.ExecuteScalarNum("SELECT COUNT(Code) FROM Cri_KB;")
                If dbCnt > 0 Then
                    Using dtTika As DataTable = sDbR.DataTable("SELECT * FROM 地区名 ORDER BY [ID]")
                        If dtTika Is Nothing OrElse dtTika.Rows.Count = 0 OrElse dtTika.Columns.Count < 3 Then
                        Else
                            Dim i As Int32 = 0
                            Dim iCnt As Int32 = dtTika.Rows.Count - 1
                            For j As Int32 = 0 To iCnt
                                msTikuKensetu(i) = ThatsNull(dtTika.Rows(j)("地区名_建設物価"))
                                If Len(msTikuKensetu(i)) = 0 Then msTikuKensetu(i) = "単価" & CStr(i + 1)
                                i += 1
                            Next j
                        End If
                    End Using
                    mbExistKensetu = True
                End If
            End If
        End If

        sDbR.ConnectionClose("", True)
        sDbR.ConnectionDispose()
        sDbR = Nothing
        Exit Sub
ErrorHandle:
        sDbR2 = Nothing
        If Not (sDbR Is Nothing) Then
            sDbR.ConnectionClose("", True)
            sDbR.ConnectionDispose()
        End If
        sDbR = Nothing
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds every combo from msTikuSekisan and relabels the targets from gsPriceName.
    ''' </summary>
    Private Sub SetComboListCriKind()
        On Error Resume Next
        Dim i As Int32
        If Not (msTikuSekisan(0) Is Nothing) Then
            For i = 0 To 9
                GetCboSource(i).Items.Clear()

                ' The blank first item takes index 0, which is why index k matches source column k
                ' and msTikuSekisan(k - 1).
                GetCboSource(i).Items.Add("")
                For j As Int32 = 0 To 9
                    GetCboSource(i).Items.Add(msTikuSekisan(j))
                Next j
                ' Setting SelectedIndex raises the change handler, so the OK button's state
                ' follows the restored selections.
                GetCboSource(i).SelectedIndex = mnTikuSekisanBeforeSelectIndex(i)
            Next i
        End If

        For i = 0 To 9
            GetLblTarget(i).Text = gsPriceName(i)
        Next i

        If Err.Number Then Err.Clear()
    End Sub

    Private Function GetCboSource(Index As Int32) As ComboBox
        On Error Resume Next
        Select Case Index
            Case 0 : Return cboSource0
            Case 1 : Return cboSource1
            Case 2 : Return cboSource2
            Case 3 : Return cboSource3
            Case 4 : Return cboSource4
            Case 5 : Return cboSource5
            Case 6 : Return cboSource6
            Case 7 : Return cboSource7
            Case 8 : Return cboSource8
            Case 9 : Return cboSource9
            ' Any index outside 0 to 9 yields Nothing.
            Case Else : Return Nothing
        End Select
        If Err.Number Then Err.Clear()
    End Function

    Private Function GetLblTarget(Index As Int32) As Label
        On Error Resume Next
        Select Case Index
            Case 0 : Return lblTarget0
            Case 1 : Return lblTarget1
            Case 2 : Return lblTarget2
            Case 3 : Return lblTarget3
            Case 4 : Return lblTarget4
            Case 5 : Return lblTarget5
            Case 6 : Return lblTarget6
            Case 7 : Return lblTarget7
            Case 8 : Return lblTarget8
            Case 9 : Return lblTarget9
            Case Else : Return Nothing
        End Select
        If Err.Number Then Err.Clear()
    End Function

#Region " LinkTable "

    Friend gclsHandleDao As New ClassHandleDao
    ''' <summary>
    ''' Links the source table from the file behind clsDbSource's connection path.
    ''' </summary>
    Friend Function MakeLinkTable(clsDbSource As ClassHandleDatabase, sSourceTable As String, sTargetTable As String) As Int32
        MakeLinkTable(clsDbSource.ConnectionPath, sSourceTable, sTargetTable)
    End Function
    ''' <summary>
    ''' Creates sTargetTable in gclsDbCri as a link to sSourceTable in the file at sDbSourcePath.
    ''' The table is created through gclsHandleDao, then the code waits until gclsDbCri can see it.
    ''' </summary>
    Friend Function MakeLinkTable(sDbSourcePath As String, sSourceTable As String, sTargetTable As String) As Int32

        ' A leftover table with the same name is dropped first, so the new link does not clash
        ' with it.
        If gclsDbCri.IsExistTable(sTargetTable) Then
            gclsDbCri.Execute("DROP Table " & sTargetTable & ";")
        End If
        ' When either database file is missing, no link is made, and the caller's UPDATE then
        ' fails on the absent table.
        If File.Exists(sDbSourcePath) = False Then
            ' DB元なし
            Exit Function
        ElseIf File.Exists(gclsDbCri.ConnectionPath) = False Then
            ' DB先なし
            Exit Function
        End If

        gclsHandleDao.MakeLinkTable(sDbSourcePath, gclsDbCri.ConnectionPath, sSourceTable, sTargetTable)
        ' The connection is reopened after the link is created by the separate DAO handle, so
        ' gclsDbCri can see the new table.
        gclsDbCri.ConnectionClose("", False)
        gclsDbCri.ConnectionOpen("", False)
        Dim iCntErr As Int32 = 0
        ' Polls every 100 ms, reopening the connection each time. After 6 unsuccessful checks, the
        ' link is requested again and the count restarts.
        Do While gclsDbCri.IsExistTable(sTargetTable) = False
            If gclsDbCri.IsExistTable(sTargetTable) = False Then
                System.Threading.Thread.Sleep(100)
                iCntErr += 1
                If iCntErr > 5 Then
                    gclsHandleDao.MakeLinkTable(sDbSourcePath, gclsDbCri.ConnectionPath, sSourceTable, sTargetTable)
                    iCntErr = 0
                End If
            End If
            gclsDbCri.ConnectionClose("", False)
            gclsDbCri.ConnectionOpen("", False)
        Loop

        ' A final 400 ms pause follows before the caller runs its UPDATE.
        System.Threading.Thread.Sleep(400)
    End Function

#End Region

    ''' <summary>
    ''' Full path of the source database, shown in lblPathSource and read by both import steps.
    ''' </summary>
    Private msPathSource As String
    ''' <summary>
    ''' Source district names, one for each source price column, filled by GetTikuName.
    ''' </summary>
    Private msTikuSekisan(9) As String
    Private msTikuKensetu(9) As String
    ''' <summary>
    ''' Selection restored into each combo whenever the lists are rebuilt.
    ''' </summary>
    Private mnTikuSekisanBeforeSelectIndex(9) As Int32
    Private mnTikuKensetuBeforeSelectIndex(9) As Int32
    ''' <summary>
    ''' Set by GetTikuName when the source has construction price rows.
    ''' </summary>
    Private mbExistKensetu As Boolean = False
    Private msTargetTikuSekisan(9) As String
    Private msTargetTikuKensetu(9) As String

End Class
