' Copies both cover databases into the Backup folder under names stamped with the current date, so
' at most one copy of each is made per day. The structure describes which control to change,
' whether it is the free or dedicated kind, and whether it is current.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class FormTop
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' フォームの状態を変更する構造体
    ''' </summary>
    Private Structure mtypSelectControl
        ''' <summary>変更するコントロールのインデックス</summary>
        Dim Index As Integer
        ''' <summary>True:フリー Fales:専用</summary>
        Dim IsUCovers As Boolean
        ''' <summary>カレントかどうか</summary>
        Dim IsCurrent As Boolean
    End Structure

#Region "補助メソッド"

    ''' <summary>
    ''' データベースをバックアップフォルダにコピー
    ''' </summary>
    ''' <remarks>お為ごかし機能</remarks>
    Private Sub BackupLpCover()

        On Error Resume Next

        Dim stPath As String = gsAppPath & "\Backup\"
        Dim stFile As String = "LpCover_" & FormatDate(Now, "yyyyMMdd") & ".mdb"
        Dim stUserFile As String = "LpCoverUser_" & FormatDate(Now, "yyyyMMdd") & ".mdb"

        ' An existing dated copy is never overwritten, so a later run on the same day keeps the
        ' first backup.
        If Not System.IO.File.Exists(stPath & stFile) Then
            System.IO.File.Copy(gsAppPath & "Cover\LpCover.mdb", stPath & stFile)
        End If
        If Not System.IO.File.Exists(stPath & stUserFile) Then
            System.IO.File.Copy(gsAppPath & "Cover\LpCoverUser.mdb", stPath & stUserFile)
        End If

        ' Errors such as a missing source file or folder are dropped here, so a failed backup does
        ' not stop the caller.
        If Err.Number > 0 Then
            Err.Clear()
        End If

    End Sub

#End Region

End Class
