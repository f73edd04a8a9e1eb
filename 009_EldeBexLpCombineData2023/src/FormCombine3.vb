' Builds a new combined data folder under gsAppPath\File\ named on the first form: the chosen base
' folder is copied whole, then table groups from other folders are pulled into the copied
' LpVal.mdb, LpCri.mdb and LpExp.mdb. CombineData drives the run in a fixed order (clear target,
' copy base, per-row table copies, index renumbering, compaction) and reads its choices from
' frmCombine1 and frmCombine2, whose positions follow this form as it moves. Each Copy routine
' opens one source and one target database, copies a fixed list of tables through CopyTable, some
' filtered by a code-prefix expression, and reports progress through SetLabelText. Most helpers
' run under On Error Resume Next, so a failing step is passed over and the run continues; the two
' recursive file helpers show the pending error in a message box, while the Copy routines clear it
' silently.
Imports System.IO
Imports EldeBex
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Third form of the sequence after frmCombine1 and frmCombine2; the user's choices are read from
''' controls on those two forms rather than stored here.
''' </summary>
Public Class FormCombine3

    Private Sub frmCombine3_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub FormCombine3_Move(sender As Object, e As EventArgs) Handles Me.Move
        ' BoundsSpecified.X Or BoundsSpecified.Y makes SetBounds apply only the position, so the
        ' zero width and height are ignored and the earlier forms keep their size while sitting at
        ' this form's location, ready to be shown in the same place.
        frmCombine1.SetBounds(Me.Left, Me.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        frmCombine2.SetBounds(Me.Left, Me.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
    End Sub

    Private Sub cmdBack_Click(sender As Object, e As EventArgs) Handles cmdBack.Click
        ' Back shows the second form again and only hides this one, so its controls keep their
        ' contents for a later return.
        frmCombine2.Show()
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Order matters: the base folder is copied first so each later table copy finds LpVal.mdb,
    ''' LpCri.mdb and LpExp.mdb already in the target (each Copy routine does nothing when its
    ''' target file is missing), renumbering follows all copies, and compaction comes last. There is
    ''' no error trap here, so an exception from FixedCriInd or the grid access reaches the caller.
    ''' </summary>
    Friend Sub CombineData()
        Dim sSakiPath As String
        Dim sMotoPath As String
        Dim sBoseki As String
        Dim bTargetHasCri As Boolean

        ' The result is later joined to file names by plain concatenation (sSakiPath & "LpVal.mdb"
        ' in the Copy routines, sSakiFileFullDir & sName in MultiFileCopy), so this path has to
        ' end in a separator.
        sSakiPath = AddYenMark(gsAppPath & "File\" & ThatsNull(frmCombine1.txtName.Text))
        ' もしすでに同じ名前のフォルダがあれば、一旦削除
        If Directory.Exists(sSakiPath) Then
            ' MultiRemoveDir deletes the files of the existing folder and its subfolders so the
            ' base copy below starts from empty files; the folders themselves stay and are reused
            ' by MultiFileCopy.
            MultiRemoveDir(sSakiPath)
        End If

        ' The base folder is the selected item of cboStandard; a selection is required, since
        ' SelectedIndex is used directly as the item index.
        sBoseki = ThatsNull(frmCombine2.cboStandard.Items(frmCombine2.cboStandard.SelectedIndex))
        sMotoPath = AddYenMark(gsAppPath & "File\" & sBoseki)
        ' 基準歩掛単価データをコピー
        MultiFileCopy(sMotoPath & "*.*", sSakiPath, True)

        ' Each non-fixed grid row names a source folder in column 2 and a data kind in column 3;
        ' the kind picks which Copy routine pulls tables from that folder into the target.
        With frmCombine2.gridData
            For lp1 As Integer = .Rows.Fixed To .Rows.Count - 1
                ' Rows whose source is the base folder are skipped, because that folder's tables
                ' already arrived with the whole-folder copy above.
                If ThatsNull(.Item(lp1, 2)) <> sBoseki Then
                    sMotoPath = AddYenMark(gsAppPath & "File\" & ThatsNull(.Item(lp1, 2)))
                    ' The column 3 value is cast to genumGridData; a value outside the listed
                    ' cases matches no Case and copies nothing.
                    Select Case CType(.Item(lp1, 3), genumGridData)
                        Case genumGridData.eValStandard
                            CopyValStandard(sSakiPath, sMotoPath)
                        Case genumGridData.eValPackage
                            CopyValPackage(sSakiPath, sMotoPath)
                        Case genumGridData.eValSijyo
                            CopyValSijyo(sSakiPath, sMotoPath)
                        Case genumGridData.eCriRoumu
                            CopyCriRoumu(sSakiPath, sMotoPath)
                            ' bTargetHasCri is set only by the labour, material, machine-cost and
                            ' market-price copies, the four that bring code-filtered rows into
                            ' Cri_Ind or Cri_IndKB; the package and prefecture copies leave it
                            ' unchanged.
                            bTargetHasCri = True
                        Case genumGridData.eCriSizai
                            CopyCriSizai(sSakiPath, sMotoPath)
                            bTargetHasCri = True
                        Case genumGridData.eCriKikai
                            CopyCriKikai(sSakiPath, sMotoPath)
                            bTargetHasCri = True
                        Case genumGridData.eCriSijyo
                            CopyCriSijyo(sSakiPath, sMotoPath)
                            bTargetHasCri = True
                        Case genumGridData.eCriPackage
                            CopyCriPackage(sSakiPath, sMotoPath)
                        Case genumGridData.eCriPref
                            CopyCriPref(sSakiPath, sMotoPath)
                        Case genumGridData.eExp
                            CopyExp(sSakiPath, sMotoPath)
                    End Select
                End If
            Next
        End With

        ' インデックス単価番号の修正
        If bTargetHasCri Then
            ' FixedCriInd runs once after every grid row has been processed, so the ID renumbering
            ' sees the imported index rows from all sources together.
            FixedCriInd(sSakiPath)
        End If

        Call SetLabelText("データベース最適化中　代価データ")
        ' Compaction runs on the three databases of the target folder after all writes are done,
        ' each with the same temporary file name; the label set before each call shows which
        ' database is in progress.
        gclsHandleDao.CompactDB(sSakiPath, "LpVal.mdb", "CompactDataBase.tmp", "")
        Call SetLabelText("データベース最適化中　単価データ")
        gclsHandleDao.CompactDB(sSakiPath, "LpCri.mdb", "CompactDataBase.tmp", "")
        Call SetLabelText("データベース最適化中　経費データ")
        gclsHandleDao.CompactDB(sSakiPath, "LpExp.mdb", "CompactDataBase.tmp", "")

        MsgBox("歩掛・経費データを作成しました。", MsgBoxStyle.OkOnly, "確認メッセージ")

        ' UnloadAllForm ends the sequence once the message is closed, whether or not any Copy step
        ' failed, since those routines clear their errors without reporting them.
        Call UnloadAllForm()
    End Sub

    ''' <summary>
    ''' Copies the files matching the pattern part of sMotoFileFullName into sSakiFileFullDir and,
    ''' with bSubDir, repeats for each source subfolder into a same-named destination subfolder.
    ''' Example: "...\File\Base\*.*" gives folder "...\File\Base\" from Path.GetDirectoryName and
    ''' pattern "*.*" from GetFileName. The destination must end in a separator, since names are
    ''' appended to it directly.
    ''' </summary>
    Friend Sub MultiFileCopy(ByVal sMotoFileFullName As String, ByVal sSakiFileFullDir As String, ByVal bSubDir As Boolean)
        Dim lp1 As Integer
        Dim sPath As String
        Dim sFileName As String
        Dim sDirName As String
        Dim sMotoFileSubDirs() As String
        Dim sSakiFileSubDirs() As String
        Dim lUbs As Integer
        Dim sFiles() As String
        Dim sName As String

        ' On Error Resume Next lets a failed create, delete or copy be passed over so the
        ' remaining files still go across; the error still pending is shown once at the end of
        ' this level.
        On Error Resume Next
        If Not Directory.Exists(sSakiFileFullDir) Then
            Call Directory.CreateDirectory(sSakiFileFullDir)
        End If
        sPath = AddYenMark(Path.GetDirectoryName(sMotoFileFullName))
        sFileName = GetFileName(sMotoFileFullName)
        lUbs = 0
        ReDim sMotoFileSubDirs(0)
        ReDim sSakiFileSubDirs(0)

        ' コピー先にいらないファイルを削除
        sFiles = Directory.GetFiles(sSakiFileFullDir)
        ' Every file directly in the destination is deleted first, so afterwards it holds only the
        ' files copied from the source; subfolders are handled by the recursive calls further
        ' down.
        If Not sFiles Is Nothing Then
            For lp1 = 0 To sFiles.GetUpperBound(0)
                If sFiles(lp1) <> "." And sFiles(lp1) <> ".." Then
                    If Directory.Exists(sFiles(lp1)) Then
                        ' サブフォルダは何もしない
                    Else
                        File.Delete(sFiles(lp1))
                    End If
                End If
            Next
            sFiles = Nothing
        End If

        ' コピー元からコピー先に必要なファイルをコピー
        sFiles = Directory.GetFiles(sPath, sFileName)
        If Not sFiles Is Nothing Then
            For lp1 = 0 To sFiles.GetUpperBound(0)
                sName = GetFileName(sFiles(lp1))
                ' A source file whose name already exists as a folder in the destination is not
                ' copied.
                If Directory.Exists(sSakiFileFullDir & sName) Then
                    ' すでにフォルダが在る
                Else
                    ' The label shows each file name as it is copied, through SetLabelText's
                    ' repaint and message pumping.
                    Call SetLabelText("ファイルコピー中　" & sName)
                    Call File.Copy(sPath & sName, sSakiFileFullDir & sName, True)
                End If
            Next
        End If
        sFiles = Nothing

        If bSubDir Then
            ' Subfolders are gathered first and copied after the loop; each entry pairs the source
            ' subfolder plus the same file pattern with the destination path plus the subfolder
            ' name and a separator.
            sFiles = Directory.GetDirectories(sPath)
            If Not sFiles Is Nothing Then
                For lp1 = 0 To sFiles.GetUpperBound(0)
                    sDirName = GetFileName(sFiles(lp1))
                    If Directory.Exists(sSakiFileFullDir & sFiles(lp1)) Then
                    Else
                        sMotoFileSubDirs(lUbs) = sPath & AddYenMark(sDirName) & sFileName
                        sSakiFileSubDirs(lUbs) = sSakiFileFullDir & AddYenMark(sDirName)
                        ' The arrays grow by one after each entry, so they always end with one
                        ' unused slot; the loop below stops at UBound - 1 to skip it. With two
                        ' subfolders UBound is 2 and the loop runs for indexes 0 and 1; with none
                        ' it does not run.
                        ReDim Preserve sMotoFileSubDirs(lUbs + 1)
                        ReDim Preserve sSakiFileSubDirs(lUbs + 1)
                        lUbs += 1
                    End If
                Next
            End If
            sFiles = Nothing
            For lp1 = 0 To UBound(sMotoFileSubDirs) - 1
                ' The recursive call receives the same bSubDir, so the whole tree below the source
                ' is mirrored; each call creates its own destination folder at its start when it
                ' is absent.
                Call MultiFileCopy(sMotoFileSubDirs(lp1), sSakiFileSubDirs(lp1), bSubDir)
            Next
        End If
        sMotoFileSubDirs = Nothing
        sSakiFileSubDirs = Nothing

        ' Shows the error still pending when this level finishes, then clears it so the calling
        ' level does not report it a second time.
        If Err().Number Then
            MsgBox(Err().Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' Deletes every file in sSakiFileFullDir and, through recursion, in all its subfolders; no
    ''' folder is removed, so the folder tree itself remains. Returns at once when the folder does
    ''' not exist.
    ''' </summary>
    Friend Sub MultiRemoveDir(ByVal sSakiFileFullDir As String)
        On Error Resume Next
        If Not Directory.Exists(sSakiFileFullDir) Then Return

        Dim lUbs As Integer
        Dim sSubDirs() As String
        Dim sFiles() As String
        Dim lp1 As Integer

        lUbs = 0
        ReDim sSubDirs(0)

        ' Subfolders are listed before this level's files are deleted and are visited afterwards,
        ' using the same grow-by-one array with a trailing unused slot as MultiFileCopy.
        sFiles = Directory.GetDirectories(sSakiFileFullDir)
        For lp1 = 0 To sFiles.GetUpperBound(0)
            If Directory.Exists(sFiles(lp1)) Then
                sSubDirs(lUbs) = AddYenMark(sFiles(lp1))
                ReDim Preserve sSubDirs(lUbs + 1)
                lUbs += 1
            End If
        Next
        sFiles = Nothing

        sFiles = Directory.GetFiles(sSakiFileFullDir)
        For lp1 = 0 To sFiles.GetUpperBound(0)
            If File.Exists(sFiles(lp1)) Then
                Call File.Delete(sFiles(lp1))
            End If
        Next
        sFiles = Nothing

        For lp1 = 0 To UBound(sSubDirs) - 1
            Call MultiRemoveDir(sSubDirs(lp1))
        Next
        sSubDirs = Nothing

        ' As in MultiFileCopy, the error pending at the end of this level is shown and then
        ' cleared.
        If Err().Number Then
            MsgBox(Err().Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' Returns the text after the last backslash or slash, scanning from the end. For "C:\a\b.txt"
    ''' (10 characters) the scan stops at position 5 and Substring(5, 5) gives "b.txt". With no
    ''' separator, or an empty string, the loop leaves lp1 at 0 and the input comes back unchanged;
    ''' a path ending in a separator gives an empty string. The argument is not modified.
    ''' </summary>
    Friend Function GetFileName(ByRef sFileName As String) As String
        On Error Resume Next
        Dim lLen As Integer
        Dim lp1 As Integer
        Dim sChar As String

        lLen = Len(sFileName)
        For lp1 = lLen To 1 Step -1
            sChar = Mid(sFileName, lp1, 1)
            If sChar = "\" Or sChar = "/" Then
                Exit For
            End If
        Next

        Select Case lp1
            Case Is < 1
                GetFileName = sFileName
            Case Else
                GetFileName = sFileName.Substring(lp1, sFileName.Length - lp1)
        End Select

        If Err().Number Then
            Err().Clear()
        End If
    End Function

    ''' <summary>
    ''' Copies the fixed list of LpVal.mdb tables whole (empty filter) from the source folder into
    ''' the target's LpVal.mdb. Nothing happens when the source file is missing; when the target
    ''' file is missing, the source is opened and closed again without copying.
    ''' </summary>
    Private Sub CopyValStandard(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase

        sPath = sSourcePath & "LpVal.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpVal.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            Dim sCopyTable() = {"AutoSave", "AutoSaves", "Book", "JJDat", "PlantTable", "Pole_Ind",
                "SpeExe", "SpeHistory",
                "Val_Ind", "Val_Ind_Top", "Val_IndD", "Val_IndExplain",
                "Val120", "Val120_Ind", "Val120s",
                "Val130", "Val130_Ind", "Val130s",
                "Val140", "Val140_Ind", "Val140s",
                "Val150", "Val150_Ind", "Val150s",
                "Val160", "Val160_Ind", "Val160s",
                "Val180", "Val180_Ind", "Val180s",
                "Val200", "Val200_Ind", "Val200s",
                "Val210", "Val210_Ind", "Val210s",
                "Val230", "Val230_Ind", "Val230s",
                "Val240", "Val240_Ind", "Val240s",
                "Val360", "Val360_Ind", "Val360s",
                "Val400", "Val400_Ind", "Val400s",
                "Val430", "Val430_Ind", "Val430s",
                "Val450", "Val450_Ind", "Val450s",
                "Val500", "Val500_Ind", "Val500s",
                "Val510", "Val510_Ind", "Val510s",
                "Val520", "Val520_Ind", "Val520s",
                "Val530", "Val530_Ind", "Val530s",
                "Val540", "Val540_Ind", "Val540s",
                "Val550", "Val550_Ind", "Val550s",
                "Val560", "Val560_Ind", "Val560s",
                "Val570", "Val570_Ind", "Val570s",
                "Val580", "Val580_Ind", "Val580s",
                "Val600", "Val600_Ind", "Val600s",
                "Val610", "Val610_Ind", "Val610s",
                "Val620", "Val620_Ind", "Val620s",
                "Val700", "Val700_Ind", "Val700s",
                "Val710", "Val710_Ind", "Val710s",
                "Val720", "Val720_Ind", "Val720s",
                "Val730", "Val730_Ind", "Val730s",
                "Val770", "Val770_Ind", "Val770s",
                "Val790", "Val790_Ind", "Val790s",
                "Val800", "Val800_Ind", "Val800s",
                "Val810", "Val810_Ind", "Val810s",
                "Val820", "Val820_Ind", "Val820s",
                "Val830", "Val830_Ind", "Val830s",
                "Val850", "Val850_Ind", "Val850s",
                "Val860", "Val860_Ind", "Val860s",
                "Val870", "Val870_Ind", "Val870s",
                "Val880", "Val880_Ind", "Val880s",
                "Val890", "Val890_Ind", "Val890s",
                "Val910", "Val910_Ind", "Val910s",
                "Val950", "Val950_Ind", "Val950s",
                "Val960", "Val960_Ind", "Val960s",
                "Val970", "Val970_Ind", "Val970s",
                "Woody_Ind"}
            For lp1 = 0 To sCopyTable.Length - 1
                ' The label shows the 1-based position and the list length, so progress runs from
                ' ( 1 / total ) to ( total / total ).
                Call SetLabelText("歩掛データ　基準データ( " & (lp1 + 1).ToString & " / " & sCopyTable.Length.ToString & " )")
                CopyTable(clsDbSource, clsDbTarget, sCopyTable(lp1), "", "")
            Next

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' Copies the three Val190 tables whole, then makes two filtered passes over SpeExe: rows whose
    ''' Special begins with '120000', then rows whose Special begins with '190'.
    ''' </summary>
    Private Sub CopyValSijyo(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase

        sPath = sSourcePath & "LpVal.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpVal.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            Dim sCopyTable() = {"Val190", "Val190_Ind", "Val190s"}
            ' ↑市場単価外の代価
            For lp1 = 0 To sCopyTable.Length - 1
                ' The total is the list length plus the two SpeExe passes, so the label runs 1 / 5
                ' to 3 / 5 here and the next two calls show 4 / 5 and 5 / 5.
                Call SetLabelText("歩掛データ　市場単価データ( " & (lp1 + 1).ToString & " / " & (sCopyTable.Length + 2).ToString & " )")
                CopyTable(clsDbSource, clsDbTarget, sCopyTable(lp1), "", "")
            Next

            ' ↓市場単価版
            Call SetLabelText("歩掛データ　市場単価データ( 4 / 5 )")
            ' MID(Special, 1, 6) is the Access SQL substring starting at position 1 with length 6,
            ' so the filter tests the first six characters against the literal.
            CopyTable(clsDbSource, clsDbTarget, "SpeExe", "MID(Special, 1, 6)='120000'", "")

            ' ↓変動単価版
            Call SetLabelText("歩掛データ　市場単価データ( 5 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "SpeExe", "MID(Special, 1, 3)='190'", "")

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub


    ''' <summary>
    ''' Copies Special_Package and the Val770 and Val870 table sets whole from LpVal.mdb; the same
    ''' Val770 and Val870 tables also appear in CopyValStandard's list.
    ''' </summary>
    Private Sub CopyValPackage(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase

        sPath = sSourcePath & "LpVal.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpVal.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            Dim sCopyTable() = {"Special_Package",
                "Val770", "Val770_Ind", "Val770s",
                "Val870", "Val870_Ind", "Val870s"}
            For lp1 = 0 To sCopyTable.Length - 1
                Call SetLabelText("歩掛データ　施工パッケージデータ( " & (lp1 + 1).ToString & " / " & sCopyTable.Length.ToString & " )")
                CopyTable(clsDbSource, clsDbTarget, sCopyTable(lp1), "", "")
            Next

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' Pulls the code-prefix '81' group from LpCri.mdb: Cri rows by Code, index rows through
    ''' CopyTableCriInd with the same test on StrtCode, and the two relation tables with the test on
    ''' CodeS; RoumuHosei goes across whole.
    ''' </summary>
    Private Sub CopyCriRoumu(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase
        Dim sKikan As String
        Dim sChStrtCode As String
        Dim sChCodeS As String

        sPath = sSourcePath & "LpCri.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpCri.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            sKikan = "MID(Code, 1, 2) = '81'"
            ' Replace swaps every occurrence of Code, so "MID(Code, 1, 2) = '81'" becomes
            ' "MID(StrtCode, 1, 2) = '81'" and "MID(CodeS, 1, 2) = '81'"; one range definition
            ' thus filters three differently named columns.
            sChStrtCode = Replace(sKikan, "Code", "StrtCode")
            sChCodeS = Replace(sKikan, "Code", "CodeS")

            Call SetLabelText("単価データ　労務単価データ( 1 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri", sKikan, "")
            Call SetLabelText("単価データ　労務単価データ( 2 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "RoumuHosei", "", "")
            Call SetLabelText("単価データ　労務単価データ( 3 / 5 )")
            ' Cri_Ind goes through CopyTableCriInd rather than CopyTable and receives only the
            ' filter; FixedCriInd later renumbers the IDs of these rows.
            CopyTableCriInd(clsDbSource, clsDbTarget, "Cri_Ind", sChStrtCode)
            Call SetLabelText("単価データ　労務単価データ( 4 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_IndRelation", sChCodeS, "")
            Call SetLabelText("単価データ　労務単価データ( 5 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_Relation", sChCodeS, "")

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' Pulls the material code ranges from LpCri.mdb: Cri, Cri_KB and Cri_Memo by Code, the four
    ''' Woody tables whole, both index tables by StrtCode, and the relation tables by CodeS.
    ''' </summary>
    Private Sub CopyCriSizai(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase
        Dim sKikan As String
        Dim sChStrtCode As String
        Dim sChCodeS As String

        sPath = sSourcePath & "LpCri.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpCri.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            ' String comparisons on the first four characters: '0001' up to but excluding '8100',
            ' prefixes '85' and '87', and '8900' up to but excluding '9600'. A code starting 8950
            ' matches the last part, while 8100 to 8499, 86, 88 and 96 belong to the other Cri
            ' filters. The same expression is repeated on StrtCode in FixedCriInd and has to be
            ' kept in step with it.
            sKikan = "(MID(Code, 1, 4)>='0001' And MID(Code, 1, 4)<'8100') OR " &
                "MID(Code, 1, 2) = '85' OR MID(Code, 1, 2) = '87' OR " &
                "(MID(Code, 1,4)>='8900' And MID(Code, 1,4)<'9600')"
            sChStrtCode = Replace(sKikan, "Code", "StrtCode")
            sChCodeS = Replace(sKikan, "Code", "CodeS")

            Call SetLabelText("単価データ　資材単価データ( 1 / 11 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri", sKikan, "")
            Call SetLabelText("単価データ　資材単価データ( 2 / 11 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_KB", sKikan, "")
            Call SetLabelText("単価データ　資材単価データ( 3 / 11 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_Memo", sKikan, "")
            Call SetLabelText("単価データ　資材単価データ( 4 / 11 )")
            ' The Woody tables have no Code filter and are copied in full.
            CopyTable(clsDbSource, clsDbTarget, "Woody", "", "")
            Call SetLabelText("単価データ　資材単価データ( 5 / 11 )")
            CopyTable(clsDbSource, clsDbTarget, "Woody_Index", "", "")
            Call SetLabelText("単価データ　資材単価データ( 6 / 11 )")
            CopyTable(clsDbSource, clsDbTarget, "Woody_KB", "", "")
            Call SetLabelText("単価データ　資材単価データ( 7 / 11 )")
            CopyTable(clsDbSource, clsDbTarget, "WoodySub", "", "")
            Call SetLabelText("単価データ　資材単価データ( 8 / 11 )")
            CopyTableCriInd(clsDbSource, clsDbTarget, "Cri_Ind", sChStrtCode)
            Call SetLabelText("単価データ　資材単価データ( 9 / 11 )")
            CopyTableCriInd(clsDbSource, clsDbTarget, "Cri_IndKB", sChStrtCode)
            Call SetLabelText("単価データ　資材単価データ( 10 / 11 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_IndRelation", sChCodeS, "")
            Call SetLabelText("単価データ　資材単価データ( 11 / 11 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_Relation", sChCodeS, "")

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' Pulls the machine-cost code ranges from LpCri.mdb, plus the ChangeCode and AutoSave tables
    ''' copied whole.
    ''' </summary>
    Private Sub CopyCriKikai(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase
        Dim sKikan As String
        Dim sChStrtCode As String
        Dim sChCodeS As String

        sPath = sSourcePath & "LpCri.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpCri.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            ' '8200' up to but excluding '8500', plus prefixes '86' and '88'. Together with the
            ' '81', material and '96' filters, the four ranges do not overlap, so each code falls
            ' into at most one kind; codes beginning '0000' or '97' to '99' are in none of them.
            sKikan = "(MID(Code, 1, 4)>='8200' And MID(Code, 1, 4)<'8500') OR " &
                "MID(Code, 1, 2) = '86' OR MID(Code, 1, 2) = '88'"
            sChStrtCode = Replace(sKikan, "Code", "StrtCode")
            sChCodeS = Replace(sKikan, "Code", "CodeS")

            Call SetLabelText("単価データ　機械損料データ( 1 / 6 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri", sKikan, "")
            Call SetLabelText("単価データ　機械損料データ( 2 / 6 )")
            CopyTable(clsDbSource, clsDbTarget, "ChangeCode", "", "")
            Call SetLabelText("単価データ　機械損料データ( 3 / 6 )")
            CopyTableCriInd(clsDbSource, clsDbTarget, "Cri_Ind", sChStrtCode)
            Call SetLabelText("単価データ　機械損料データ( 4 / 6 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_IndRelation", sChCodeS, "")
            Call SetLabelText("単価データ　機械損料データ( 5 / 6 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_Relation", sChCodeS, "")
            Call SetLabelText("単価データ　機械損料データ( 6 / 6 )")
            CopyTable(clsDbSource, clsDbTarget, "AutoSave", "", "")

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' Pulls the '96' group from LpCri.mdb: Cri and Cri_KB by Code, both index tables by StrtCode,
    ''' and the relation tables by CodeS.
    ''' </summary>
    Private Sub CopyCriSijyo(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase
        Dim sKikan As String
        Dim sChStrtCode As String
        Dim sChCodeS As String

        sPath = sSourcePath & "LpCri.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpCri.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            ' FixedCriInd moves index rows with this prefix behind the material rows when they
            ' sort before them.
            sKikan = "MID(Code, 1, 2) = '96'"
            sChStrtCode = Replace(sKikan, "Code", "StrtCode")
            sChCodeS = Replace(sKikan, "Code", "CodeS")

            Call SetLabelText("単価データ　市場単価データ( 1 / 6 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri", sKikan, "")
            Call SetLabelText("単価データ　市場単価データ( 2 / 6 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_KB", sKikan, "")
            Call SetLabelText("単価データ　市場単価データ( 3 / 6 )")
            CopyTableCriInd(clsDbSource, clsDbTarget, "Cri_Ind", sChStrtCode)
            Call SetLabelText("単価データ　市場単価データ( 4 / 6 )")
            CopyTableCriInd(clsDbSource, clsDbTarget, "Cri_IndKB", sChStrtCode)
            Call SetLabelText("単価データ　市場単価データ( 5 / 6 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_IndRelation", sChCodeS, "")
            Call SetLabelText("単価データ　市場単価データ( 6 / 6 )")
            CopyTable(clsDbSource, clsDbTarget, "Cri_Relation", sChCodeS, "")

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' Copies only Cri_PackageStand, whole, from LpCri.mdb; no index table is touched, which is why
    ''' CombineData does not set bTargetHasCri for this kind.
    ''' </summary>
    Private Sub CopyCriPackage(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase

        sPath = sSourcePath & "LpCri.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpCri.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            Call SetLabelText("単価データ　施工パッケージデータ")
            CopyTable(clsDbSource, clsDbTarget, "Cri_PackageStand", "", "")

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub


    ''' <summary>
    ''' Copies Cri_Base and Cri_Base_Ind whole under a single progress label.
    ''' </summary>
    Private Sub CopyCriPref(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase

        sPath = sSourcePath & "LpCri.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpCri.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            Call SetLabelText("単価データ　県単価データ")
            CopyTable(clsDbSource, clsDbTarget, "Cri_Base", "", "")
            CopyTable(clsDbSource, clsDbTarget, "Cri_Base_Ind", "", "")

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub

    ''' <summary>
    ''' Copies five LpExp.mdb tables whole; as in the other Copy routines, a missing source or
    ''' target database means nothing is copied.
    ''' </summary>
    Private Sub CopyExp(ByVal sTargetPath As String, ByVal sSourcePath As String)
        On Error Resume Next
        Dim sPath As String
        Dim sSaki As String
        Dim clsDbSource As New ClassHandleDatabase
        Dim clsDbTarget As New ClassHandleDatabase

        sPath = sSourcePath & "LpExp.mdb"
        If Not File.Exists(sPath) Then
            Exit Sub
        End If
        clsDbSource.ConnectionPath = sPath
        clsDbSource.ConnectionOpen()

        sSaki = sTargetPath & "LpExp.mdb"
        If File.Exists(sSaki) Then
            clsDbTarget.ConnectionPath = sSaki
            clsDbTarget.ConnectionOpen()

            Call SetLabelText("経費データ( 1 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "Exp_Ind", "", "")
            Call SetLabelText("経費データ( 2 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "Exp_Marume", "", "")
            Call SetLabelText("経費データ( 3 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "Expenses", "", "")
            Call SetLabelText("経費データ( 4 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "ExpOption", "", "")
            Call SetLabelText("経費データ( 5 / 5 )")
            CopyTable(clsDbSource, clsDbTarget, "MinPrice", "", "")

            clsDbTarget.ConnectionClose()
            clsDbTarget.ConnectionDispose()
        End If
        clsDbSource.ConnectionClose()
        clsDbSource.ConnectionDispose()

        If Err().Number Then
            Err().Clear()
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' On Yes this form is hidden and all forms are unloaded; on No the sequence stays as it
        ' is.
        If MsgBox("処理を中止して終了します。よろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ") = MsgBoxResult.Yes Then
            Me.Visible = False
            Call UnloadAllForm()
        End If
    End Sub

    ''' <summary>
    ''' Sets and immediately repaints the progress label, and calls DoEvents so the window keeps
    ''' processing messages during the long copy. ProgressLabel.Tag serves as a call counter: while
    ''' the same text repeats, only counter values 0, 10, 20 and so on trigger DoEvents, and any
    ''' change of text always does.
    ''' </summary>
    Private Sub SetLabelText(ByVal sText As String)
        Dim sPrev As String

        sPrev = ThatsNull(ProgressLabel.Text)
        ProgressLabel.Text = sText
        ProgressLabel.Refresh()
        If ThatsNullNum(ProgressLabel.Tag) Mod 10 = 0 OrElse sText <> sPrev Then
            My.Application.DoEvents()
        End If
        ProgressLabel.Tag = (ThatsNullNum(ProgressLabel.Tag) + 1).ToString
    End Sub

    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click

    End Sub


    ''' <summary>
    ''' Renumbers the ID column of Cri_Ind and Cri_IndKB in the target LpCri.mdb after imports from
    ''' several sources. Each table gets three passes: move the '96' rows behind the material rows
    ''' if they sort first, move the 9850000000 to 9900000000 block beyond the highest ID, then
    ''' rewrite every ID in order as a three-level numbering. There is no error trap here, so a
    ''' failing query raises to the caller.
    ''' </summary>
    Private Sub FixedCriInd(ByVal sTargetPath As String)
        Dim sPath As String
        Dim csTargetDao As New ClassHandleDatabase

        ' LpCri 
        sPath = sTargetPath & "LpCri.mdb"
        If File.Exists(sPath) Then
            csTargetDao.ConnectionPath = sPath
            csTargetDao.ConnectionOpen()

            Dim lMinID As Integer
            Dim lMinIDB As Integer
            Dim lForward As Integer
            Dim lMaxID As Integer
            Dim dtTable As DataTable
            Dim sCriInd As String
            Dim lNewID As Integer
            Dim lOldID As Integer

            ' The same three passes run for Cri_Ind and then for Cri_IndKB.
            For lp1 = 1 To 2
                If lp1 = 1 Then
                    sCriInd = "Cri_Ind"
                Else
                    sCriInd = "Cri_IndKB"
                End If

                ' 資材単価より前に市場単価があるとき、市場単価のIDを後へ移動
                lMinID = csTargetDao.ExecuteScalarInteger("SELECT MIN([ID]) FROM " & sCriInd &
                    " WHERE (MID(StrtCode, 1, 4)>='0001' And MID(StrtCode, 1, 4)<'8100') OR " &
                    "MID(StrtCode, 1, 2) = '85' OR MID(StrtCode, 1, 2) = '87' OR " &
                    "(MID(StrtCode, 1,4)>='8900' And MID(StrtCode, 1,4)<'9600');")
                lMinIDB = csTargetDao.ExecuteScalarInteger("SELECT MIN([ID]) FROM " & sCriInd &
                    " WHERE MID(StrtCode, 1, 2) = '96';")
                lMaxID = csTargetDao.ExecuteScalarInteger("SELECT MAX([ID]) FROM " & sCriInd & ";")
                ' When the smallest material ID is above the smallest '96' ID, the '96' rows shift
                ' up by a multiple of 10000. Example: MAX 35012 and MIN '96' ID 20001 give (3 - 2
                ' + 1) * 10000 = 20000, so 20001 becomes 40001. The lowest shifted ID is at least
                ' (Int(max / 10000) + 1) * 10000, above every current ID, so no shifted row lands
                ' on an unshifted one and the last four digits are kept.
                If lMinID > lMinIDB Then
                    lMaxID = csTargetDao.ExecuteScalarInteger("SELECT MAX([ID]) FROM " & sCriInd & ";")
                    lForward = (CInt(Int(lMaxID * 0.0001)) - CInt(Int(lMinIDB * 0.0001)) + 1) * 10000
                    csTargetDao.Execute("UPDATE " & sCriInd & " SET [ID]=[ID]+" & lForward &
                        " WHERE MID(StrtCode, 1, 2) = '96';")
                End If

                ' コード 9850000000～9900000000 の範囲のIDを後へ移動
                lMinID = csTargetDao.ExecuteScalarInteger("SELECT MIN([ID]) FROM " & sCriInd &
                    " WHERE StrtCode>='9850000000' AND EndCode<='9900000000';")
                ' The maximum is read again after the first shift, so this block is moved, with
                ' the same formula, beyond every ID including those just moved.
                lMaxID = csTargetDao.ExecuteScalarInteger("SELECT MAX([ID]) FROM " & sCriInd & ";")
                lForward = (CInt(Int(lMaxID * 0.0001)) - CInt(Int(lMinID * 0.0001)) + 1) * 10000
                csTargetDao.Execute("UPDATE " & sCriInd & " SET [ID]=[ID]+" & lForward &
                    " WHERE StrtCode>='9850000000' AND EndCode<='9900000000';")

                ' インデックス番号を連番に修正
                lNewID = 1
                ' All rows are read once in ID order before any update, so the loop works from the
                ' old IDs while the table is rewritten.
                dtTable = csTargetDao.EditTable("SELECT * FROM " & sCriInd & " ORDER BY [ID];")

                Try

                    If dtTable.Rows.Count > 0 Then
                        lOldID = ThatsNullInt(dtTable.Rows(0).Item("ID"))
                        ' The first row in ID order always becomes 1.
                        If lOldID <> lNewID Then
                            csTargetDao.Execute("UPDATE " & sCriInd & " SET [ID]=" & lNewID & " WHERE [ID]=" & lOldID.ToString() & ";")
                        End If
                        ' Each later number is derived from the previous one: a BigIndex row jumps
                        ' to the next multiple of 10000 plus 1, a MdlIndex row to the next
                        ' multiple of 100 plus 1, a SmlIndex row to the next number. From 1: Big
                        ' gives Int(10001 * 0.0001) * 10000 + 1 = 10001, Mdl gives Int(10101 *
                        ' 0.01) * 100 + 1 = 10101, Sml gives 10102, Mdl gives 10201, Big gives
                        ' 20001.
                        For lp2 = 1 To dtTable.Rows.Count - 1
                            If ThatsNull(dtTable.Rows(lp2).Item("BigIndex")).Length > 0 Then
                                lNewID = CInt(Int((lNewID + 10000) * 0.0001)) * 10000 + 1
                            ElseIf ThatsNull(dtTable.Rows(lp2).Item("MdlIndex")).Length > 0 Then
                                lNewID = CInt(Int((lNewID + 100) * 0.01)) * 100 + 1
                            ElseIf ThatsNull(dtTable.Rows(lp2).Item("SmlIndex")).Length > 0 Then
                                lNewID += 1
                            End If
                            lOldID = ThatsNullInt(dtTable.Rows(lp2).Item("ID"))
                            ' Only rows whose ID actually changes are written, one UPDATE per row
                            ' keyed by its old ID.
                            If lOldID <> lNewID Then
                                csTargetDao.Execute("UPDATE " & sCriInd & " SET [ID]=" & lNewID & " WHERE [ID]=" & lOldID.ToString() & ";")
                            End If
                        Next
                    End If
                    dtTable.Dispose()
                Finally
                    If Not dtTable Is Nothing Then
                        dtTable.Dispose()
                    End If
                End Try
            Next

            csTargetDao.ConnectionClose()
            csTargetDao.ConnectionDispose()
        End If


    End Sub

End Class
