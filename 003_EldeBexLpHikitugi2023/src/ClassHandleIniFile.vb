' Reads values from a Shift_JIS text file laid out in [section] headers and key=value lines,
' parsing the whole file by hand on every call instead of caching it. FileName and Section are set
' first; GetString and EnumSectionKey then look only at lines between the first occurrence of
' "[Section]" and the next header line, while EnumSection scans the whole file. GetInteger adds a
' numeric conversion on top of GetString. A missing file, an empty Section or an absent section
' gives an empty result instead of an error.
Option Strict On
Option Explicit On
Imports System.Text




Friend Class ClassHandleIniFile

    Private msFileName As String
    Private msSection As String


    '       プロパティ（FileName, Section）
    '---------------------------------------------------------------------------------------
    Friend Property FileName() As String
        Get
            Return msFileName
        End Get
        Set(ByVal Value As String)
            msFileName = Value
        End Set
    End Property

    Friend Property Section() As String
        Get
            Return msSection
        End Get
        Set(ByVal Value As String)
            msSection = Value
        End Set
    End Property


    '　キーに対するゲット関数
    '---------------------------------------------------------------------------------------
    Friend Function GetString(ByVal sFindKey As String) As String
        'iniファイルのキーに対する文字列を取得する。（文字列）
        Dim sValue As String
        Dim sBuf As String
        Dim i As Integer

        sValue = ""
        sBuf = ""
        If System.IO.File.Exists(msFileName) = False Then Return ""
        If mdlProc.ThatsNull(msSection).Length = 0 Then Return ""

        Using IniReader As New System.IO.StreamReader(msFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
            sBuf = IniReader.ReadToEnd()
            IniReader.Close()
        End Using


        'セクションを検索
        Dim sSTr As String = "[" & msSection & "]"
        ' IndexOf finds the first "[Section]" text anywhere in the file, and scanning starts just
        ' after its closing bracket.
        i = sBuf.IndexOf(sSTr)

        If i >= 0 Then

            Dim Line As String = ""
            '次のセクションの開始位置まで（見つかるか最後まで）
            For i2 As Integer = i + sSTr.Length To sBuf.Length - 1
                Dim c As String = sBuf.Substring(i2, 1)
                If c <> vbCr AndAlso c <> vbLf Then
                    Line += c
                ElseIf Line.Length > 0 Then
                    '次のセクション
                    Line = Line.Trim
                    If Line.Length > 0 AndAlso Line.Substring(0, 1) = "[" AndAlso Line.Substring(Line.Length - 1, 1) = "]" Then
                        '次のセクション
                        Line = ""
                        Exit For
                    End If

                    '変数検索　見つかれば次のセクションまでは調べない
                    If Line.IndexOf("=") > 0 Then
                        Dim keyname As String = Line.Substring(0, Line.IndexOf("=")).Trim
                        Dim value As String = Line.Substring(Line.IndexOf("=") + 1)

                        ' The first matching key wins; a later duplicate in the same section is
                        ' never read.
                        If keyname = sFindKey Then
                            sValue = value
                            'すでに見つかったので調査終了
                            Exit For
                        End If
                    End If

                    Line = ""
                End If
            Next

            ' Handles a last line that has no line break, so a file ending in Port=8080 with no
            ' newline still returns 8080 for Port.
            If sValue.Length = 0 AndAlso Line.Length > 0 Then
                Line = Line.Trim
                If Line.IndexOf("=") > 0 Then
                    Dim keyname As String = Line.Substring(0, Line.IndexOf("=")).Trim
                    Dim value As String = Line.Substring(Line.IndexOf("=") + 1)

                    If keyname = sFindKey Then
                        sValue = value
                    End If

                End If
            End If
        End If

        ' Empty both for a missing key and for key= with nothing after it, so callers cannot tell
        ' them apart.
        Return sValue

    End Function


    Friend Function GetInteger(ByVal sFindKey As String) As Integer
        ' A missing key reaches mdlProc.ThatsNullInt as an empty string.
        Return mdlProc.ThatsNullInt(GetString(sFindKey))
    End Function

    '　存在するセクションを列挙する。
    Friend Function EnumSection(ByRef sSection() As String) As Integer
        Dim sValue As String
        Dim sBuf As String

        sValue = ""
        sBuf = ""
        ' With no sections the array still holds one empty slot while the return is 0, so callers
        ' should go by the return value.
        ReDim sSection(0)
        EnumSection = 0
        If System.IO.File.Exists(msFileName) = False Then Exit Function

        Using IniReader As New System.IO.StreamReader(msFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
            sBuf = IniReader.ReadToEnd()
            IniReader.Close()
        End Using


        Dim Line As String = ""
        'ファイルの先頭から最後まで
        For i2 As Integer = 0 To sBuf.Length
            ' A virtual LF is fed after the last character so a final header without a line break
            ' is still counted.
            Dim c As String = If(i2 < sBuf.Length, sBuf.Substring(i2, 1), vbLf)
            If c <> vbCr AndAlso c <> vbLf Then
                Line += c
            ElseIf Line.Length > 0 Then
                Line = Line.Trim
                If Line.Length > 0 AndAlso Line.Substring(0, 1) = "[" AndAlso Line.Substring(Line.Length - 1, 1) = "]" Then
                    'セクションが見つかった
                    EnumSection += 1
                    ReDim Preserve sSection(EnumSection - 1)
                    ' Brackets are dropped and trailing spaces trimmed, so "[Data ]" yields
                    ' "Data".
                    sSection(EnumSection - 1) = Line.Substring(1, Line.Length - 2).TrimEnd()
                End If

                Line = ""
            End If
        Next

    End Function

    '　セクション内に存在するキーを列挙する。
    Friend Function EnumSectionKey(ByRef sKey() As String) As Integer
        Dim sValue As String
        Dim sBuf As String
        Dim i As Integer

        sValue = ""
        sBuf = ""
        ReDim sKey(0)
        EnumSectionKey = 0
        If System.IO.File.Exists(msFileName) = False Then Exit Function
        If mdlProc.ThatsNull(msSection).Length = 0 Then Exit Function

        Using IniReader As New System.IO.StreamReader(msFileName, System.Text.Encoding.GetEncoding("Shift_JIS"))
            sBuf = IniReader.ReadToEnd()
            IniReader.Close()
        End Using


        'セクションを検索
        Dim sSTr As String = "[" & msSection & "]"
        i = sBuf.IndexOf(sSTr)

        If i >= 0 Then

            Dim Line As String = ""
            '次のセクションの開始位置まで（見つかるか最後まで）
            For i2 As Integer = i + sSTr.Length To sBuf.Length
                Dim c As String = If(i2 < sBuf.Length, sBuf.Substring(i2, 1), vbLf)
                If c <> vbCr AndAlso c <> vbLf Then
                    Line += c
                ElseIf Line.Length > 0 Then
                    '次のセクション
                    Line = Line.Trim
                    If Line.Length > 0 AndAlso Line.Substring(0, 1) = "[" AndAlso Line.Substring(Line.Length - 1, 1) = "]" Then
                        '次のセクション
                        Exit For
                    End If

                    If Line.IndexOf("=") > 0 Then
                        'キーが見つかった
                        EnumSectionKey += 1
                        ReDim Preserve sKey(EnumSectionKey - 1)
                        ' Every key= line is listed in file order, duplicates included, until the
                        ' next header line or the end of the file.
                        sKey(EnumSectionKey - 1) = Line.Substring(0, Line.IndexOf("=")).Trim
                    End If

                    Line = ""
                End If
            Next

        End If

    End Function

End Class
