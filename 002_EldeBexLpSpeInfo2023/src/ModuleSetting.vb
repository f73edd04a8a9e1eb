Option Strict Off
Option Explicit On
''' <summary>
''' ローカル設定(アプリケーションフォルダの LandSetting.xml: Root/セクション/キー)の読み書き
''' </summary>
Public Module ModuleSetting

    ''' <summary>
    ''' The file is looked for beside the assembly, not in the working directory. The function
    ''' returns "" when the file is absent, after a message only if bShowErrMessage is set, and
    ''' callers test for "".
    ''' </summary>
    Public Function GetLocalSettingFilePath(Optional ByVal bShowErrMessage As Boolean = True) As String
        Dim sSettingFileName As String = "LandSetting.xml"
        ' アプリケーションフォルダ（このライブラリが置かれたフォルダ）の設定ファイル
        GetLocalSettingFilePath = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ModuleSetting).Assembly.Location), sSettingFileName)

        If Not IO.File.Exists(GetLocalSettingFilePath) Then
            If bShowErrMessage Then
                MsgBox("ファイル「" & sSettingFileName & "」が見つかりません", , "エラーメッセージ")
            End If
            GetLocalSettingFilePath = ""
        End If
    End Function

    ''' <summary>
    ''' The result is "" both when the file is missing and when the key is missing.
    ''' </summary>
    Friend Function GetLocalSettingStr(ByVal sSection As String, ByVal sKey As String, ByVal bShowErrMessage As Boolean) As String
        Dim sPath As String = GetLocalSettingFilePath(bShowErrMessage)
        Return If(sPath <> "", GetXmlSettingStr(sPath, sSection, sKey), "")
    End Function

    Friend Sub PutLocalSetting(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String, ByVal bShowErrMessage As Boolean)
        Dim sPath As String = GetLocalSettingFilePath(bShowErrMessage)
        If sPath <> "" Then PutXmlSetting(sPath, sSection, sKey, sValue)
    End Sub

    Public Function GetXmlSettingStr(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As String
        ' Under On Error Resume Next, a failing statement is skipped. So unreadable XML or a bad
        ' path expression leaves the result at "".
        On Error Resume Next

        GetXmlSettingStr = ""
        If IO.File.Exists(sFileFullName) Then
            Dim xml As New Xml.XmlDocument
            xml.Load(sFileFullName)
            ' sSection and sKey go straight into the XPath, so each must be a single valid element
            ' name, as in Root/Section/Key.
            Dim node As Xml.XmlNode = xml.SelectSingleNode("Root/" & sSection & "/" & sKey)
            If node IsNot Nothing Then GetXmlSettingStr = node.InnerText
        End If

        ' Err is cleared so the caller's Err does not see an error from this function.
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>キーが無ければセクション・キーを作って書き込む</summary>
    Friend Sub PutXmlSetting(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        On Error Resume Next

        ' Only an existing file is changed; a missing file is not created.
        If IO.File.Exists(sFileFullName) Then
            Dim xml As New Xml.XmlDocument
            xml.Load(sFileFullName)
            Dim root As Xml.XmlNode = xml.SelectSingleNode("Root")
            Dim sec As Xml.XmlNode = root.SelectSingleNode(sSection)
            ' A missing section or key is appended as a new element under its parent before the
            ' value is set.
            If sec Is Nothing Then sec = root.AppendChild(xml.CreateElement(sSection))
            Dim key As Xml.XmlNode = sec.SelectSingleNode(sKey)
            If key Is Nothing Then key = sec.AppendChild(xml.CreateElement(sKey))
            key.InnerText = sValue
            ' The whole document is written back to the same file.
            xml.Save(sFileFullName)
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Module
