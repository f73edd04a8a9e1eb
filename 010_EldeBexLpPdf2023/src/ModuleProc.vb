' Shared helpers that turn possibly missing or mistyped values into strings or numbers with
' defaults, read and write single values in a settings XML laid out as Root/Section/Key, cut and
' measure strings by their Shift_JIS byte counts, and format numbers and dates, including Japanese
' era dates. The conversion, XML and formatting routines catch or ignore runtime errors and fall
' back to "" or a default number instead of throwing. The XML readers and the formatters use
' ThatsNull and ThatsNullNum to normalize their input. Each formatter passes its result to
' CompareFormat, whose body is empty, so that call does not change any output.
Option Strict Off
Option Explicit On
Imports System.IO
Imports C1.C1Zip

Module ModuleProc
#Region "データ型変換系"
    ''' <summary>
    ''' 変換できないものは すべて空文字 に戻します
    ''' </summary>
    ''' <param name="vValue">対象</param>
    Friend Function ThatsNull(ByVal vValue As Object) As String
        ' Nothing and DBNull both give ""; anything else goes through CStr, and a value CStr
        ' cannot convert is caught and also gives "".
        Try
            If vValue Is Nothing Then
                ThatsNull = ""
            ElseIf IsDBNull(vValue) Then
                ThatsNull = ""
            ElseIf vValue Is Nothing Then
                ThatsNull = ""
            Else
                ThatsNull = CStr(vValue)
            End If
        Catch
            ThatsNull = ""
            Err.Clear()
        End Try
    End Function
    ''' <summary>
    ''' 変換できない場合は 指定した数値 で返す
    ''' </summary>
    ''' <param name="vValue">対象文字列</param>
    ''' <param name="wInit">デフォルト値</param>
    Friend Function ThatsNullNum(ByVal vValue As Object, Optional ByVal wInit As Double = 0) As Double
        Try
            If vValue Is Nothing Then
                ThatsNullNum = wInit
            ElseIf IsDBNull(vValue) Then
                ThatsNullNum = wInit
            ElseIf Not IsNumeric(vValue) Then
                ThatsNullNum = wInit
            Else
                ' IsNumeric screens first, so ThatsNullNum("x", 5) returns 5. A numeric value is
                ' converted with CDec and then widened to the Double return type, and any overflow
                ' in that conversion is caught and yields wInit.
                ThatsNullNum = CDec(vValue)
            End If
        Catch
            ThatsNullNum = wInit
            Err.Clear()
        End Try
    End Function
    ''' <summary>
    ''' 変換できない場合は 指定した数値 で返す
    ''' </summary>
    ''' <param name="vValue">対象文字列</param>
    ''' <param name="wInit">デフォルト値</param>
    Friend Function ThatsNullInt(ByVal vValue As Object, Optional ByVal wInit As Integer = 0) As Integer
        Try
            If vValue Is Nothing Then
                ThatsNullInt = wInit
            ElseIf IsDBNull(vValue) Then
                ThatsNullInt = wInit
            ElseIf Not IsNumeric(vValue) Then
                ThatsNullInt = wInit
            Else
                ' CInt rounds to the nearest even integer on a .5 tie, so "2.5" gives 2 and "3.5"
                ' gives 4. A numeric value outside the Integer range throws an overflow, which is
                ' caught and returns wInit.
                ThatsNullInt = CInt(vValue)
            End If
        Catch
            ThatsNullInt = wInit
            Err.Clear()
        End Try
    End Function
    ''' <summary>
    ''' Null文字があればその手前までを戻す
    ''' </summary>
    ''' <param name="s">対象文字列</param>
    Private Function DelApiNullChar(ByVal s As String) As String
        On Error Resume Next

        Dim Pos As Integer
        ' InStr is 1-based, so for "AB" & vbNullChar & "C" Pos is 3, and Left keeps the first 2
        ' characters, "AB". Without a null character Pos is 0 and s is returned unchanged.
        Pos = InStr(s, vbNullChar, CompareMethod.Binary)
        If Pos > 0 Then
            s = Left(s, Pos - 1)
        End If
        DelApiNullChar = s
        If Err.Number Then Err.Clear()
    End Function
#End Region
#Region "XML"
    ''' <summary>
    ''' XMLの作成
    ''' </summary>
    ''' <param name="sFileFullName">ファイルパス</param>
    ''' <param name="sSection">XML 設定項目</param>
    ''' <param name="sKey">XML 設定項目</param>
    ''' <param name="sValue">設定内容</param>
    Friend Sub PutXmlSetting(sFileFullName As String, sSection As String, sKey As String, sValue As String)
        ' Errors here are skipped and execution continues on the next line. If the file does not
        ' exist nothing is written, so this routine updates a settings file but never creates one.
        On Error Resume Next

        ' 作成するXMLドキュメントオブジェクトを生成
        Dim xmlDoc As System.Xml.XmlDocument
        xmlDoc = New System.Xml.XmlDocument()

        'ファイルの存在確認
        If System.IO.File.Exists(sFileFullName) Then
            'XMLを読む
            xmlDoc.Load(sFileFullName)

            'Root/Section/Key が存在するか確認
            Dim xmlNodes As System.Xml.XmlNodeList = xmlDoc.SelectNodes("Root/" + sSection + "/" + sKey)
            ' Only the first matching Key node is updated, because Exit For follows the first
            ' assignment. Any other duplicates keep their old text.
            If Not xmlNodes Is Nothing AndAlso xmlNodes.Count > 0 Then
                'Root/Section/Keyが存在する
                Dim xmlNode As System.Xml.XmlNode
                For Each xmlNode In xmlNodes
                    xmlNode.InnerText = sValue
                    Exit For
                Next xmlNode
            Else
                'Root/Section/Keyが存在しない
                'Sectionが存在するか確認
                Dim xmlSection As System.Xml.XmlNode
                xmlSection = xmlDoc.SelectSingleNode("Root/" + sSection)

                Dim xmlElement As System.Xml.XmlElement
                ' A missing Section is created as a new child of Root and then selected again by
                ' path, so that the new Key element can be appended under it.
                If xmlSection Is Nothing Then
                    'Rootの取得
                    Dim xmlRoot As System.Xml.XmlNode
                    xmlRoot = xmlDoc.SelectSingleNode("Root")

                    Dim xmlElement11 As System.Xml.XmlElement
                    xmlElement11 = xmlDoc.CreateElement(sSection)
                    xmlRoot.AppendChild(xmlElement11)
                    xmlSection = xmlDoc.SelectSingleNode("Root/" + sSection)
                    xmlElement11 = Nothing
                    xmlRoot = Nothing
                End If

                '一つのエレメントに文字列を追加する
                xmlElement = xmlDoc.CreateElement(sKey)
                xmlElement.InnerText = sValue

                ' The new Key is appended as the last child of the Section, so a key added later
                ' always follows the keys already there.
                xmlSection.AppendChild(xmlElement)
                xmlElement = Nothing
                xmlSection = Nothing
            End If
            xmlNodes = Nothing

            'ファイルへの保存
            xmlDoc.Save(sFileFullName)
        End If
        xmlDoc = Nothing
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' XMLの読込
    ''' </summary>
    ''' <param name="sFileFullName">ファイルパス</param>
    ''' <param name="sSection">XML 設定項目</param>
    ''' <param name="sKey">XML 設定項目</param>
    Friend Function GetXmlSettingStr(sFileFullName As String, sSection As String, sKey As String) As String
        On Error Resume Next

        ' 作成するXMLドキュメントオブジェクトを生成
        Dim xmlDoc As System.Xml.XmlDocument
        xmlDoc = New System.Xml.XmlDocument()

        Dim sReturn As String
        sReturn = ""

        'ファイルの存在確認
        If System.IO.File.Exists(sFileFullName) Then
            'ファイルが存在する

            'XMLを読む
            xmlDoc.Load(sFileFullName)

            'Root/Section/Key が存在するか確認
            Dim xmlNodes As System.Xml.XmlNodeList = xmlDoc.SelectNodes("Root/" + sSection + "/" + sKey)
            Dim xmlNode As System.Xml.XmlNode
            ' The first Key matching Root/Section/Key wins. When the file, section or key is
            ' missing, or the load fails, sReturn keeps its initial "".
            For Each xmlNode In xmlNodes
                sReturn = xmlNode.InnerText
                Exit For
            Next xmlNode
            xmlNodes = Nothing
        End If
        xmlDoc = Nothing

        GetXmlSettingStr = sReturn
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' XMLの読込（数値）
    ''' </summary>
    ''' <param name="sFileFullName">ファイルパス</param>
    ''' <param name="sSection">XML 設定項目</param>
    ''' <param name="sKey">XML 設定項目</param>
    Friend Function GetXmlSettingNum(sFileFullName As String, sSection As String, sKey As String) As Decimal
        On Error Resume Next

        ' 作成するXMLドキュメントオブジェクトを生成
        Dim xmlDoc As System.Xml.XmlDocument
        xmlDoc = New System.Xml.XmlDocument()

        Dim sReturn As Decimal
        sReturn = 0

        'ファイルの存在確認
        If System.IO.File.Exists(sFileFullName) Then
            'ファイルが存在する

            'XMLを読む
            xmlDoc.Load(sFileFullName)

            'Root/Section/Key が存在するか確認
            Dim xmlNodes As System.Xml.XmlNodeList = xmlDoc.SelectNodes("Root/" + sSection + "/" + sKey)
            Dim xmlNode As System.Xml.XmlNode
            For Each xmlNode In xmlNodes
                ' Key text that is not numeric, for example "abc", becomes 0 through ThatsNullNum.
                ' The Double that comes back is stored in the Decimal result, and a missing file
                ' or key also leaves 0.
                sReturn = ThatsNullNum(xmlNode.InnerText)
                Exit For
            Next xmlNode
            xmlNodes = Nothing
        End If
        xmlDoc = Nothing

        GetXmlSettingNum = sReturn
        If Err.Number Then Err.Clear()
    End Function

#End Region

#Region "バイトセット"
    ''' <summary>
    ''' Lengths here count Shift_JIS bytes rather than characters: a full-width character takes 2
    ''' bytes and an ASCII character takes 1.
    ''' </summary>
    Friend Function LeftB(ByVal sTarget As String, ByVal lByteSize As Integer) As String
        Return MidB(sTarget, 1, lByteSize)
    End Function
    Friend Function LeftB(ByVal bTarget() As Byte, ByVal lByteSize As Integer) As String
        Return MidB(bTarget, 1, lByteSize)
    End Function
    Friend Function MidB(ByVal sTarget As String, ByVal iStart As Integer, Optional ByVal lByteSize As Integer = -1) As String
        Dim sEnc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        Dim bTarget() As Byte
        bTarget = sEnc.GetBytes(sTarget)

        ' When no length is given (the default -1), the rest of the bytes are taken. For "ABCDE"
        ' with iStart 2 the length is 5 - 2 + 1 = 4, which gives "BCDE".
        If lByteSize < 1 Then lByteSize = bTarget.Length - iStart + 1

        ' iStart is 1-based, so it is shifted down by one to give the 0-based offset that
        ' GetString expects.
        Return sEnc.GetString(bTarget, iStart - 1, lByteSize)
    End Function
    Friend Function MidB(ByVal bTarget() As Byte, ByVal iStart As Integer, Optional ByVal lByteSize As Integer = -1) As String
        If lByteSize < 1 Then lByteSize = bTarget.Length - iStart + 1
        ' This caps the length at the size of the whole array, not at the bytes left after iStart.
        If lByteSize > bTarget.Length Then lByteSize = bTarget.Length
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetString(bTarget, iStart - 1, lByteSize)
    End Function
    Friend Function RightB(ByVal sTarget As String, ByVal lByteSize As Integer) As String
        Dim bTarget() As Byte
        bTarget = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(sTarget)
        ' The start is counted from the end of the byte array. For "あいう" (6 bytes) with lByteSize
        ' 2 the start is 6 - 2 + 1 = 5, and MidB returns "う".
        Return MidB(sTarget, bTarget.Length - lByteSize + 1, lByteSize)
    End Function
    Friend Function RightB(ByVal bTarget() As Byte, ByVal lByteSize As Integer) As String
        Return MidB(bTarget, bTarget.Length - lByteSize + 1, lByteSize)
    End Function
    ''' <summary>
    ''' "Aあ" gives 3: 1 byte for the ASCII letter and 2 for the full-width character.
    ''' </summary>
    Friend Function LenB(ByVal sTarget As String) As Integer
        Dim bTarget() As Byte
        bTarget = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(sTarget)
        Return bTarget.Length
    End Function
    Friend Function GetUnicodeByteToString(ByVal bTarget() As Byte) As String
        ' Encoding.Unicode reads the bytes as little-endian UTF-16, so each character takes two
        ' bytes.
        Dim sEnc As Text.Encoding = Text.Encoding.Unicode
        Return sEnc.GetString(bTarget, 0, bTarget.Length)
    End Function
#End Region

#Region "書式系"
    ''' <summary>
    ''' ゼロサプレス 無しの数値
    ''' </summary>
    ''' <param name="o">対象</param>
    ''' <param name="ZeroFormat">書式</param>
    Friend Function FormatPaddingZero(ByVal o As Object, ByVal ZeroFormat As String) As String
        On Error Resume Next
        '2桁ゼロ でないと書式を適用します
        If o Is Nothing Then Return ""

        Dim dValue As Decimal
        ' Non-numeric input becomes 0, so it is still formatted, as "0" or "00" for example,
        ' rather than being passed through as text.
        dValue = ThatsNullNum(o)

        ' An empty or missing format falls back to "0", which prints the number rounded to a whole
        ' number.
        If ThatsNull(ZeroFormat).Length = 0 Then
            ZeroFormat = "0"
        End If
        Dim sReturn As String
        ' With ZeroFormat "00", the value 5 prints as "05", and 3.6 with "0" prints as "4".
        sReturn = dValue.ToString(ZeroFormat)

        CompareFormat("FormatPaddingZero", sReturn, o, ZeroFormat)
        If Err.Number Then Err.Clear()
        Return sReturn
    End Function

    ''' <summary>
    ''' 文字列変換
    ''' </summary>
    ''' <param name="o">対象</param>
    Friend Function FormatToString(ByVal o As Object) As String
        On Error Resume Next

        'DECIMAL
        '99999999999999999999999999999.99
        '1234567890123456789012345678901
        If o Is Nothing Then Return ""

        Dim sReturn As String
        sReturn = ""
        If IsNumeric(o) Then
            sReturn = ThatsNull(ThatsNullNum(o))
            ' Trailing zeros are trimmed only when there is a decimal point and no exponent, so
            ' "12.50" becomes "12.5" and "3.0" becomes "3". A text such as "1E+20" is left alone
            ' because its zeros belong to the exponent.
            If sReturn.IndexOf(".") > -1 AndAlso sReturn.IndexOf("E") = -1 Then
                '少数点以下の0削除
                Do While sReturn.EndsWith("0")
                    sReturn = sReturn.Substring(0, sReturn.Length - 1)
                Loop
                '少数点以下がすべて0なら最後の.は消える
                If sReturn.EndsWith(".") Then
                    sReturn = sReturn.Substring(0, sReturn.Length - 1)
                End If
            End If
        Else
            ' Non-numeric input is returned as its plain string form, without any trimming.
            sReturn = ThatsNull(o)

        End If

        CompareFormat("FormatToString", sReturn, o, "")
        If Err.Number Then Err.Clear()
        Return sReturn
    End Function


    ''' <summary>
    '''数値を3桁カンマ
    ''' </summary>
    ''' <param name="o">対象</param>
    Friend Function FormatNumericComma(ByVal o As Object) As String
        On Error Resume Next
        '3桁カンマ
        If o Is Nothing Then Return ""

        Dim sReturn As String
        sReturn = ""
        If IsNumeric(o) Then
            ' "#,0" groups digits in threes and drops any fraction, so 1234567 becomes "1,234,567"
            ' and 1234.4 becomes "1,234". Non-numeric input is returned as text.
            sReturn = ThatsNullNum(o).ToString("#,0")
        Else
            sReturn = ThatsNull(o)
        End If

        CompareFormat("FormatNumericComma", sReturn, o, "#,##0")
        If Err.Number Then Err.Clear()
        Return sReturn
    End Function
    ''' <summary>
    '''小数点変更
    ''' </summary>
    ''' <param name="o">対象</param>
    ''' <param name="DecimalFormat">小数点の桁</param>
    Friend Function FormatNumericDecimal(ByVal o As Object, ByVal DecimalFormat As String) As String
        On Error Resume Next
        If o Is Nothing Then Return ""

        Dim sReturn As String
        sReturn = ""
        If IsNumeric(o) Then
            ' DecimalFormat is a .NET numeric format string. For example, 1.5 with "0.00" becomes
            ' "1.50".
            sReturn = ThatsNullNum(o).ToString(DecimalFormat)
        Else
            sReturn = ThatsNull(o)
        End If

        CompareFormat("FormatNumericDecimal", sReturn, o, DecimalFormat)
        If Err.Number Then Err.Clear()
        Return sReturn
    End Function
    ''' <summary>
    ''' 西暦で表記
    ''' </summary>
    ''' <param name="o">yyyy/MM/dd 2018/02/19 12:02:01</param>
    ''' <param name="DateFormat">yyyy/MM/dd H:mm:ss</param>
    Friend Function FormatDate(ByVal o As Object, ByVal DateFormat As String) As String
        On Error Resume Next
        'フォーマットで出力
        If o Is Nothing Then Return ""

        Dim sReturn As String
        sReturn = ""
        Dim bDateOne As Boolean
        ' A one-character format such as "d" would be read by .NET as a standard date pattern.
        ' Prefixing the literal "仮" turns it into a custom format where "d" means the day, and the
        ' prefix character is removed again once the date is formatted.
        If DateFormat.Length = 1 Then
            DateFormat = "仮" & DateFormat
            bDateOne = True

        End If
        If IsDate(o) Then
            Dim dt As Date
            dt = CDate(o)
            ' The date is formatted in the current culture, and input that IsDate rejects is
            ' returned unchanged as text.
            sReturn = dt.ToString(DateFormat)
        Else
            sReturn = ThatsNull(o)
        End If

        CompareFormat("FormatDate", sReturn, o, DateFormat)
        ' The leading character is removed only when the prefix was added and the input really was
        ' a date, so for 2018/02/19 with "d" the result is "19" and not "仮19".
        If bDateOne AndAlso DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
            sReturn = sReturn.Substring(1)
        End If

        If Err.Number Then Err.Clear()
        Return sReturn
    End Function
    ''' <summary>
    ''' 和暦で表記 (ｇ 元号 ｙ 年)
    ''' </summary>
    ''' <param name="o">Date型の値</param>
    ''' <param name="DateFormat">gy.MM.d</param>
    Friend Function FormatDateWareki(ByVal o As Object, ByVal DateFormat As String) As String
        On Error Resume Next
        'フォーマットで出力
        If o Is Nothing Then Return ""

        Dim sReturn As String
        sReturn = ""
        Dim bDateOne As Boolean
        If DateFormat.Length = 1 Then
            DateFormat = "仮" & DateFormat
            bDateOne = True
        End If
        If IsDate(o) Then
            Dim dt As Date
            dt = CDate(o)

            Dim ci As New Globalization.CultureInfo("ja-JP", False)
            ' Switching the ja-JP culture to JapaneseCalendar makes "g" print the era name and "y"
            ' the year within that era. For example, 2018/02/19 with "gy.MM.d" gives "平成30.02.19".
            ci.DateTimeFormat.Calendar = New Globalization.JapaneseCalendar()

            sReturn = dt.ToString(DateFormat, ci)
        Else
            sReturn = ThatsNull(o)
        End If

        ' This replacement only changes the format string passed to CompareFormat. sReturn has
        ' already been built with the original pattern.
        DateFormat = DateFormat.Replace("y", "e")
        CompareFormat("FormatDateWareki", sReturn, o, DateFormat)
        ' The same prefix removal as in FormatDate: the "仮" added for a one-character pattern is
        ' stripped only from a successfully formatted date.
        If bDateOne AndAlso DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
            sReturn = sReturn.Substring(1)
        End If

        If Err.Number Then Err.Clear()
        Return sReturn
    End Function

    ''' <summary>
    ''' デバッグ用
    ''' </summary>
    ''' <param name="MethodName">呼び出し元メソッド</param>
    ''' <param name="result">返値</param>
    ''' <param name="o">対象</param>
    ''' <param name="ZeroFormat">書式</param>
    Private Sub CompareFormat(ByVal MethodName As String, ByVal result As String, ByVal o As Object, ByVal ZeroFormat As String)
    End Sub
#End Region

End Module
