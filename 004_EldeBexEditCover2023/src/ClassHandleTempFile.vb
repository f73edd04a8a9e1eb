' Copies source database files into a work folder under numbered names built from a key, and
' reuses one copy per source path for the life of the object. Construction prepares the folder and
' deletes earlier copies that carry the same key. Errors are swallowed, so failure shows only as
' an empty path or a False result.
Option Explicit On 
Option Strict Off

Public Class ClassHandleTempFile
    ''' <summary>
    ''' Maps each source path to the number used in its copy's name.
    ''' </summary>
    Private mdicMakedTempFile As New Dictionary(Of String, Integer)
    Private msWorkPath As String
    Private msKey As String

    Public Sub New(sWorkPath As String, sKey As String)

        On Error Resume Next

        msWorkPath = AddYenMark(sWorkPath)
        msKey = sKey

        If Not IO.Directory.Exists(msWorkPath) Then
            IO.Directory.CreateDirectory(msWorkPath)
        End If

        '以前の一時ファイルを削除する
        Dim asFileNames() As String = IO.Directory.GetFiles(sWorkPath, msKey & "*.mdb")

        Dim i As Integer
        For i = 0 To asFileNames.GetUpperBound(0)
            If IO.File.Exists(asFileNames(i)) Then
                IO.File.Delete(asFileNames(i))
            End If
        Next

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Public Function MakeTempFile(sSourcePath As String, ByRef sNewTempPath As String) As Boolean

        On Error Resume Next

        sNewTempPath = ""

        ' A copy made earlier is reused only if its file still exists; otherwise a new number is
        ' picked below.
        If mdicMakedTempFile.ContainsKey(sSourcePath) Then
            sNewTempPath = msWorkPath & msKey & Format(mdicMakedTempFile.Item(sSourcePath), "0000") & ".mdb"
            If Not IO.File.Exists(sNewTempPath) Then
                sNewTempPath = ""
            End If
        End If

        If sNewTempPath.Length = 0 Then
            Dim i As Integer
            For i = 1 To 99999
                ' Takes the first free number, e.g. key K with no copies yet gives K0001.mdb.
                sNewTempPath = msWorkPath & msKey & Format(i, "0000") & ".mdb"
                If Not IO.File.Exists(sNewTempPath) Then
                    Exit For
                End If
            Next
            IO.File.Copy(sSourcePath, sNewTempPath, True)
            mdicMakedTempFile.Add(sSourcePath, i)
        End If

        If Not IO.File.Exists(sNewTempPath) Then
            sNewTempPath = ""
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

        Return IO.File.Exists(sNewTempPath)
    End Function
End Class
