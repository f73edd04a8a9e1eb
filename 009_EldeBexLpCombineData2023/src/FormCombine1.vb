' Lists the subfolder names under the application's File folder in a grid, then checks the name
' typed by the user against them. A non-empty, unused name is stored back in its
' GetZenkakuFileName form before frmCombine2 is shown and this form is hidden. Moving this form
' moves frmCombine2 and frmCombine3 to the same position, and Cancel hides it and calls
' UnloadAllForm after a Yes confirmation.
Imports System.IO

Public Class FormCombine1

    Private Sub frmCombine1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        gsAppPath = AddYenMark(My.Application.Info.DirectoryPath)

        ' Empty the grid first so that it holds only the folder names found below.
        gridUsedName.Rows.Count = 0

        Try
            Dim vFileArry() As String
            Dim wIndex As Int32
            Dim wFindIndex As Int32
            Dim wLen As Int32
            ' If the File folder is missing or unreadable, GetDirectories throws and the grid
            ' stays empty.
            vFileArry = System.IO.Directory.GetDirectories(gsAppPath + "File\")
            Dim wEndIndex As Integer = vFileArry.GetUpperBound(0)
            For wIndex = 0 To wEndIndex
                If (ThatsNull(vFileArry(wIndex)).Length > 0) Then       '２７．０４．２６（ＵＰＤ）
                    wFindIndex = vFileArry(wIndex).IndexOf("\")
                    If (wFindIndex > -1) Then
                        ' GetDirectories returns full paths, so only the text after the last
                        ' separator is kept, e.g. "C:\App\File\Work" gives "Work".
                        wLen = vFileArry(wIndex).LastIndexOfAny("\/".ToCharArray)
                        gridUsedName.AddItem(vFileArry(wIndex).Substring(wLen + 1, vFileArry(wIndex).Length - wLen - 1))   'ファイル名（フォルダ名）を表示する
                    End If
                End If
            Next
        Catch myex As Exception
            ' Listing errors are swallowed; any names already added stay in the grid.
            Err.Clear()
            Exit Try
        End Try

    End Sub

    Private Sub FormCombine1_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        ' Only X and Y are applied, so the zero width and height are ignored.
        frmCombine2.SetBounds(Me.Left, Me.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        frmCombine3.SetBounds(Me.Left, Me.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
    End Sub

    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click
        Dim nRow As Int32

        If ThatsNull(txtName.Text).Length = 0 Then
            MsgBox("歩掛・経費データの名称に文字を入力してください。",, "確認メッセージ")
            Exit Sub
        End If

        Dim bNameUsed As Boolean '２８．１１．２７（ＵＰＤ）
        For nRow = 0 To gridUsedName.Rows.Count - 1
            ' The entered text is compared both as typed and as GetZenkakuFileName converts it below.
            If txtName.Text = ThatsNull(gridUsedName(nRow, 0)) OrElse GetZenkakuFileName(ThatsNull(txtName.Text)) = ThatsNull(gridUsedName(nRow, 0)) Then
                bNameUsed = True
                Exit For
            End If
        Next

        If bNameUsed = True Then
            '２８．１１．２７（ＵＰＤ）
            MsgBox("その名称はすでに使用されています。" + vbCrLf + _
                   "歩掛・経費データの名称を変更してください。",, "確認メッセージ")
            Exit Sub
        End If

        ' The converted name replaces the typed text, so txtName holds the converted form when
        ' frmCombine2 is shown.
        txtName.Text = GetZenkakuFileName(ThatsNull(txtName.Text))   '２６．０２．２４（ＵＰＤ）

        frmCombine2.Show()
        Me.Visible = False
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Dim btn As MsgBoxResult
        btn = MsgBox("処理を中止して終了します。よろしいですか？", MsgBoxStyle.YesNo, "確認メッセージ")
        ' Any answer other than Yes leaves the form open.
        If btn <> vbYes Then Exit Sub

        Me.Visible = False
        UnloadAllForm()
    End Sub
End Class
