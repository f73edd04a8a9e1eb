Option Strict Off
Option Explicit On
''' <summary>
''' 特殊代価(LpSpe)から呼ばれる参考表示の入口。Info2 の説明と上書き前の代価表を表示する。
''' </summary>
Public Class ClassInfo

    ''' <summary>
    ''' Both folder fields start as "" and the setters turn Nothing into "", so GetInfo2Text can
    ''' read their Length without a null check. An empty folder is simply skipped.
    ''' </summary>
    Private msInfoDir As String = ""
    Private msTempDir As String = ""
    Private mfrmInfo2 As FormInfo2
    Private mfrmBeforeVal As FormBeforeVal

    ''' <summary>Info2 の説明ファイルがあるフォルダ</summary>
    Public Property InfoDir As String
        Get
            Return msInfoDir
        End Get
        Set(ByVal value As String)
            msInfoDir = If(value, "")
        End Set
    End Property

    ''' <summary>Info2 の説明ファイルを InfoDir に見つけられない時に探すフォルダ(Help)</summary>
    Public Property TempDir As String
        Get
            Return msTempDir
        End Get
        Set(ByVal value As String)
            msTempDir = If(value, "")
        End Set
    End Property

    '==========================================================================================
    '　機能： Info2 を表示する
    '　引数： sInfo2    : Info2 の内容(説明ファイル名または説明文)
    '　　　： sCaption  : クリックされた見出し
    '　　　： frmParent : 親フォーム
    '　戻値： True=表示した
    '==========================================================================================
    Public Function ShowForm(ByVal sInfo2 As String, ByVal sCaption As String, ByVal frmParent As Form) As Boolean
        ' FormInfo2 hides itself when the user closes it, so the same instance is normally shown
        ' again. A new window is built only after UnloadForm or after the old one was disposed.
        If mfrmInfo2 Is Nothing OrElse mfrmInfo2.IsDisposed Then
            mfrmInfo2 = New FormInfo2
        End If
        ' The text comes from GetInfo2Text: file contents when sInfo2 names a file in a folder,
        ' otherwise sInfo2 itself. The function returns True in every case.
        mfrmInfo2.ShowInfo(sCaption, GetInfo2Text(sInfo2), frmParent)
        Return True
    End Function

    '==========================================================================================
    '　機能： 上書き前の代価表を表示する
    '==========================================================================================
    Public Sub ShowFormBeforeVal(ByVal sName As String, ByVal sStand As String, ByVal sUnit As String, ByVal sContents(,) As String, ByVal frmParent As Form)
        ' The window is reused in the same way as mfrmInfo2. The parent is set on it before
        ' ShowForm fills and shows it.
        If mfrmBeforeVal Is Nothing OrElse mfrmBeforeVal.IsDisposed Then
            mfrmBeforeVal = New FormBeforeVal
        End If
        mfrmBeforeVal.SetParentForm(frmParent)
        mfrmBeforeVal.ShowForm(sName, sStand, sUnit, sContents)
    End Sub

    '==========================================================================================
    '　機能： 表示したフォームを閉じる
    '==========================================================================================
    Public Sub UnloadForm()
        ' Each window is closed, disposed and set to Nothing, so the next ShowForm or
        ' ShowFormBeforeVal call builds a new one.
        If mfrmInfo2 IsNot Nothing Then
            mfrmInfo2.Close()
            mfrmInfo2.Dispose()
            mfrmInfo2 = Nothing
        End If
        If mfrmBeforeVal IsNot Nothing Then
            mfrmBeforeVal.Close()
            mfrmBeforeVal.Dispose()
            mfrmBeforeVal = Nothing
        End If
    End Sub

    ''' <summary>
    ''' sInfo2 が InfoDir(無ければ TempDir)にあるファイルの名前ならその内容を、そうでなければ sInfo2 そのものを返す。
    ''' </summary>
    Friend Function GetInfo2Text(ByVal sInfo2 As String) As String
        ' sInfo2 is trimmed and Nothing becomes "". For example, " a.txt " is looked up as "a.txt"
        ' and, if no file matches, comes back as "a.txt".
        sInfo2 = If(sInfo2, "").Trim
        ' InfoDir is searched before TempDir, and the first folder that has the file wins.
        For Each sDir As String In New String() {msInfoDir, msTempDir}
            ' Text with invalid path characters skips the lookup, which keeps Path.Combine from
            ' throwing on plain explanatory text. If sInfo2 is an absolute path, Path.Combine
            ' ignores sDir.
            If sDir.Length > 0 AndAlso sInfo2.Length > 0 AndAlso sInfo2.IndexOfAny(IO.Path.GetInvalidPathChars) < 0 Then
                Dim sFile As String = IO.Path.Combine(sDir, sInfo2)
                If IO.File.Exists(sFile) Then
                    ' BOM のない説明ファイルは Shift_JIS とする
                    Return IO.File.ReadAllText(sFile, Text.Encoding.GetEncoding(932))
                End If
            End If
        Next
        Return sInfo2
    End Function

End Class
