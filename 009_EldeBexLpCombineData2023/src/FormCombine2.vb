' Second page of a data-combining wizard, where the user picks, for each data category, which
' folder under the application's File directory supplies it. Load builds a fixed grid of
' categories, each tagged in a hidden column with a genumGridData value, and lists those folders
' in both cboStandard and the grid's source column. Choosing a folder in cboStandard overwrites
' every row's source, and editing either package row copies its source to the other package row.
' Next hands off to frmCombine3.CombineData, Back returns to frmCombine1, and moving this form
' keeps both sibling pages at the same position.
Imports C1.Win.C1FlexGrid

Public Class FormCombine2
    '-------- 変数定義 --------
    Private msComboList As String = "" '分類の取得元コンボリスト

    Private Sub FormCombine2_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        With Me.gridData
            '行数と列数を設定
            .Rows.Count = 11
            ' Column 3 holds each row's genumGridData tag, so rows are found by tag rather than
            ' position by AfterEdit and by the prefecture-row hiding in Load.
            .Cols.Count = 4

            'フレックスグリッドの設定
            .AllowMerging = AllowMergingEnum.Custom

            '行・列の詳細を設定
            .Rows(0).TextAlign = TextAlignEnum.CenterCenter
            .Cols(0).TextAlign = TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = TextAlignEnum.LeftCenter

            '表示タグ情報は非表示
            .Cols(3).Width = 0
            .Cols(3).Visible = False

            'マスタ項目の設定
            .Item(0, 0) = "種別"
            .Item(0, 1) = "分類"
            .Item(0, 2) = "取得元"

            .Item(1, 0) = "歩掛データ"
            .Item(1, 1) = "下記以外の基本データ"
            .Item(1, 3) = genumGridData.eValStandard

            .Item(2, 1) = "市場単価"
            .Item(2, 3) = genumGridData.eValSijyo

            .Item(3, 1) = "施工パッケージ"
            .Item(3, 3) = genumGridData.eValPackage

            ' With AllowMerging set to Custom, only ranges added to MergedRanges merge; this one
            ' spans rows 1–3 of column 0 under one group label.
            .MergedRanges.Add(.GetCellRange(1, 0, 3, 0))

            ' The "DrawLine" tag is read by OwnerDrawCell to draw a separator line at the first
            ' row of this group.
            .Rows(4).UserData = "DrawLine"
            .Item(4, 0) = "単価データ"
            .Item(4, 1) = "労務"
            .Item(4, 3) = genumGridData.eCriRoumu

            .Item(5, 1) = "資材"
            .Item(5, 3) = genumGridData.eCriSizai

            .Item(6, 1) = "機械"
            .Item(6, 3) = genumGridData.eCriKikai

            .Item(7, 1) = "市場単価"
            .Item(7, 3) = genumGridData.eCriSijyo

            .Item(8, 1) = "施工パッケージ"
            .Item(8, 3) = genumGridData.eCriPackage

            .Item(9, 1) = "県単価"
            .Item(9, 3) = genumGridData.eCriPref

            .MergedRanges.Add(.GetCellRange(4, 0, 9, 0))

            .Rows(10).UserData = "DrawLine"
            .Item(10, 0) = "経費データ"
            .Item(10, 3) = genumGridData.eExp

            ' The expense row has no sub-category, so its label spans columns 0 and 1.
            .MergedRanges.Add(.GetCellRange(10, 0, 10, 1))

            '色変更用のスタイルを登録
            .Styles.Add("NotEnabledCell", .Styles.Normal)
            .Styles("NotEnabledCell").BackColor = SystemColors.ButtonFace

            '変更不可のセルの色を変更
            .GetCellRange(1, 2).Style = .Styles("NotEnabledCell")
            .GetCellRange(6, 2).Style = .Styles("NotEnabledCell")

            'セルを自動調整
            .AutoSizeCol(0)
            .AutoSizeCol(1)

        End With

        'コンボボックスのクリア
        Me.cboStandard.Items.Clear()

        '基本になる歩掛・経費データを選択するためのコンボボックス設定
        Dim asFolder() As String
        Dim iIndex As Integer
        Try
            asFolder = System.IO.Directory.GetDirectories(gsAppPath & "File\")
            For iIndex = 0 To asFolder.GetUpperBound(0)
                If ThatsNull(asFolder(iIndex)).Length > 0 Then
                    If asFolder(iIndex).IndexOf("\") > -1 Then
                        ' Keeps only the last path segment; for example, "C:\App\File\StdA" has
                        ' its last separator just before "StdA", so "StdA" is added.
                        Dim iPos As Integer = asFolder(iIndex).LastIndexOfAny("\/".ToCharArray)
                        Dim sDir As String = asFolder(iIndex).Substring(iPos + 1, asFolder(iIndex).Length - iPos - 1)
                        Me.cboStandard.Items.Add(sDir)
                        ' Builds a pipe-separated list with a leading "|", such as "|StdA|StdB",
                        ' which is trimmed below before use.
                        msComboList &= "|" & sDir
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure while listing folders is discarded, leaving the combo and the source
            ' list with whatever was added before the error.
            Err.Clear()
        End Try

        '種別の取得元コンボを設定
        If msComboList.Length > 1 Then
            ' Drops the leading pipe so "|StdA|StdB" becomes "StdA|StdB", which the grid shows as
            ' a drop-down in the source column; with no folders, no list is set.
            Me.gridData.Cols(2).ComboList = msComboList.Substring(1, msComboList.Length - 1)
        End If

        '基本になる歩掛・経費データの初期表示を設定
        If Me.cboStandard.Items.Count > 0 Then
            ' Setting the index raises SelectedIndexChanged, which fills the source column of
            ' every row with the first folder.
            Me.cboStandard.SelectedIndex = 0 'コンボボックスの一番目を初期表示
        End If

        '県単価データがない場合は非表示に
        If IsExistCriPref() = False Then
            With Me.gridData
                For iIndex = 1 To .Rows.Count - 1
                    If ThatsNullInt(.Item(iIndex, 3)) = genumGridData.eCriPref Then
                        .Rows(iIndex).Visible = False
                        ' Only one row carries the eCriPref tag, so the search stops at the first
                        ' match.
                        Exit For
                    End If
                Next
            End With
        End If
    End Sub

    Private Sub FormCombine2_Move(sender As Object, e As System.EventArgs) Handles Me.Move
        ' Only X and Y are applied, so the zero width and height are ignored and the other pages
        ' keep their own size.
        frmCombine1.SetBounds(Me.Left, Me.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        frmCombine3.SetBounds(Me.Left, Me.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
    End Sub

    Private Sub cmdNext_Click(sender As System.Object, e As System.EventArgs) Handles cmdNext.Click
        Dim sMsg As String = "歩掛・経費データ「" & frmCombine1.txtName.Text & "」を作成します。" & vbCrLf & _
                                "作成には時間がかかる場合があります。" & vbCrLf & _
                                "作成してもよろしいですか？"
        '最終確認
        If MsgBox(sMsg, MsgBoxStyle.YesNo, "確認メッセージ") = MsgBoxResult.No Then
            '中止
            Exit Sub
        End If

        '歩掛・経費データを作成
        frmCombine3.Show()
        Me.Visible = False
        ' frmCombine3 is shown before this form hides and before CombineData starts, so a wizard
        ' page stays on screen during the combine.
        frmCombine3.CombineData()
    End Sub

    Private Sub cmdBack_Click(sender As System.Object, e As System.EventArgs) Handles cmdBack.Click
        frmCombine1.Show()
        Me.Visible = False
    End Sub

    Private Sub cboStandard_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboStandard.SelectedIndexChanged
        If Me.cboStandard.Items.Count = 0 Then Exit Sub
        If Me.cboStandard.SelectedIndex < 0 Then Exit Sub

        Dim iIndex As Integer

        '取得元をすべて書き換える
        With Me.gridData
            For iIndex = .Rows.Fixed To .Rows.Count - 1
                ' Also overwrites the read-only cells, since styles only block user edits.
                .Item(iIndex, 2) = Me.cboStandard.Items(Me.cboStandard.SelectedIndex)
            Next
        End With
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        If MsgBox("処理を中止して終了します。よろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ") = MsgBoxResult.Yes Then
            Me.Visible = False
            UnloadAllForm()
        End If
    End Sub

    Private Sub gridData_AfterEdit(sender As System.Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridData.AfterEdit
        With Me.gridData
            If .Rows.Count > 0 Then
                If .Row > 0 Then '行クリック以外は何もしない
                    Dim iTarget As genumGridData
                    ' eFixed serves as a "no partner row" marker; only the two package rows are
                    ' paired.
                    iTarget = genumGridData.eFixed 'ありえない値
                    Select Case CInt(.Item(.Row, 3))
                        Case genumGridData.eValPackage '施工パッケージ（値）
                            iTarget = genumGridData.eCriPackage '⇒施工パッケージ（単価）

                        Case genumGridData.eCriPackage '施工パッケージ（単価）
                            iTarget = genumGridData.eValPackage '⇒施工パッケージ（値）

                    End Select

                    If iTarget <> genumGridData.eFixed Then
                        'パッケージ選択時は、値・単価を同じ取得元にする
                        Dim iIndex As Integer
                        For iIndex = .Rows.Fixed To .Rows.Count - 1
                            If CInt(.Item(iIndex, 3)) = iTarget Then
                                ' For example, setting row 3 (eValPackage) to "StdB" finds row 8,
                                ' tagged eCriPackage, and sets its source to "StdB" as well.
                                .Item(iIndex, 2) = .Item(.Row, 2)
                            End If
                        Next
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub gridData_OwnerDrawCell(sender As System.Object, e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles gridData.OwnerDrawCell
        With Me.gridData
            If .Rows.Count > 0 Then
                If e.Row > 0 Then
                    If ThatsNull(.Rows(e.Row).UserData) = "DrawLine" Then
                        '歩掛・市場単価・施工パッケージを単価データから区切る
                        DrawGridLine(Me.gridData, e, SystemColors.ControlText, 1, 0, 0, 0)
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub gridData_RowColChange(sender As System.Object, e As System.EventArgs) Handles gridData.RowColChange
        With Me.gridData
            ' Editing is turned off on every cell change and turned back on only for an editable
            ' source cell.
            .AllowEditing = False
            If .Rows.Count > 0 Then
                ' Only rows past the fixed row count qualify, and only column 2 can become
                ' editable.
                If .Row > .Rows.Fixed Then
                    If .Col = 2 Then
                        '分類が「取得元」な行をクリックした時に変更可能にする
                        .AllowEditing = .GetCellRange(.Row, 2).StyleDisplay.Name <> "NotEnabledCell"
                    End If
                End If
            End If
        End With
    End Sub

    '説明：県単価データがあるかを返す
    Private Function IsExistCriPref() As Boolean
        ' Any error, including having no selected folder, leaves bReturn False, so the prefectural
        ' unit-price row is then hidden.
        On Error Resume Next

        Dim sPath As String
        Dim oHandle As New ClassHandleDatabase
        Dim bReturn As Boolean

        Dim sStandard As String = ThatsNull(Me.cboStandard.Items(Me.cboStandard.SelectedIndex))

        sPath = AddYenMark(gsAppPath & "File\" & sStandard)
        sPath = sPath & "LpCri.mdb"
        If System.IO.File.Exists(sPath) = True Then
            oHandle.ConnectionPath = sPath
            oHandle.ConnectionOpen()
            ' The data is treated as present when the Cri_KB table of LpCri.mdb in the selected
            ' folder has at least one Code value; if the file is missing, the result stays False.
            bReturn = (oHandle.ExecuteScalarInteger("SELECT COUNT(Code) FROM Cri_KB") > 0)
            oHandle.ConnectionClose()
            oHandle.ConnectionDispose()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

        Return bReturn
    End Function

End Class
