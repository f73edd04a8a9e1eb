''' <summary>
''' Stores one price record in private fields behind plain properties: text descriptions, four
''' groups of four used prices, two entry prices, K prices, outline and area texts, code links and
''' eight department flags. GetData and SetData add string-keyed access on top of the properties, so
''' a caller can move a record field by field without naming each property in code. GetData accepts
''' a numeric key from "0" to "54" or the property name, but SetData accepts only the property name.
''' SetData sends each value through a conversion helper chosen by the field's type, while the
''' property setters store what they are given unchanged.
''' </summary>
Public Class classDataUsedCri
    ''' <summary>
    ''' Every string field starts as "" rather than Nothing, so a record that was never filled
    ''' returns "" for text, 0 for numbers and False for flags from GetData.
    ''' </summary>
    Private sCode As String = ""
    ''' <summary>
    ''' HC is the only Double among the numeric fields: prices are Decimal and CriKind is Integer.
    ''' GetData boxes each value as its declared type, so callers that compare or format results
    ''' must allow for the difference.
    ''' </summary>
    Private wHC As Double = 0
    Private sName As String = ""
    Private sStand As String = ""
    Private sStand2 As String = ""      '付加情報（大きさなど）
    Private sUnit As String = ""

    ''' <summary>
    ''' GetData reads UsedPrice1–4 under the keys "6" to "9". The F, S and Z groups below repeat the
    ''' same four-slot layout.
    ''' </summary>
    Private cUsedPrice1 As Decimal = 0       '1.新品時取引価格
    Private cUsedPrice2 As Decimal = 0       '2.使用時点の価格
    Private cUsedPrice3 As Decimal = 0       '3.1期の価格
    Private cUsedPrice4 As Decimal = 0       '4.2期の価格

    ''' <summary>
    ''' GetData numbers this group "10" to "13".
    ''' </summary>
    Private cFUsedPrice1 As Decimal = 0       '1.新品時取引価格
    Private cFUsedPrice2 As Decimal = 0       '2.使用時点の価格
    Private cFUsedPrice3 As Decimal = 0       '3.1期の価格
    Private cFUsedPrice4 As Decimal = 0       '4.2期の価格

    ''' <summary>
    ''' GetData numbers this group "14" to "17".
    ''' </summary>
    Private cSUsedPrice1 As Decimal = 0       '1.新品時取引価格
    Private cSUsedPrice2 As Decimal = 0       '2.使用時点の価格
    Private cSUsedPrice3 As Decimal = 0       '3.1期の価格
    Private cSUsedPrice4 As Decimal = 0       '4.2期の価格

    ''' <summary>
    ''' GetData numbers this group "18" to "21".
    ''' </summary>
    Private cZUsedPrice1 As Decimal = 0       '1.新品時取引価格
    Private cZUsedPrice2 As Decimal = 0       '2.使用時点の価格
    Private cZUsedPrice3 As Decimal = 0       '3.1期の価格
    Private cZUsedPrice4 As Decimal = 0       '4.2期の価格

    ''' <summary>
    ''' EntPrice1, EntPrice2 and EntPriceDay take GetData keys "22" to "24". EntPriceDay is held as
    ''' a String and nothing in this class parses it.
    ''' </summary>
    Private cEntPrice1 As Decimal = 0       '1.新品時取引価格
    Private cEntPrice2 As Decimal = 0       '2.使用時点の価格
    Private sEntPriceDay As String = ""      '価格を採用した現場名

    '改正以降の使用価格
    Private cKUsedPrice1 As Decimal = 0       '1.労務費除く価格
    ''' <summary>
    ''' The K prices are declared here, but GetData numbers them "42" to "45", after NewCriCode2.
    ''' Numeric keys therefore follow GetData's list, not the order in which the fields are
    ''' declared.
    ''' </summary>
    Private cKUsedPrice2 As Decimal = 0       '2.労務費込みの価格
    Private cKUsedPrice3 As Decimal = 0       '3.1期の価格
    Private cKUsedPrice4 As Decimal = 0       '4.2期の価格

    ''' <summary>
    ''' RoumuHosei is kept as a String, not a number, so this class does no arithmetic with it.
    ''' GetData returns it under key "46".
    ''' </summary>
    Private sRoumuHosei As String = ""

    ''' <summary>
    ''' GetData numbers the eight outline texts "25" to "32", in the same order as the fields.
    ''' </summary>
    Private sOutline1 As String = ""       '摘要
    Private sOutline2 As String = ""       '摘要
    Private sOutline3 As String = ""       '摘要
    Private sOutline4 As String = ""       '摘要
    Private sOutline5 As String = ""       '摘要
    Private sOutline6 As String = ""       '摘要
    Private sOutline7 As String = ""       '摘要
    Private sOutline8 As String = ""       '摘要

    ''' <summary>
    ''' ChangeCode is GetData key "33".
    ''' </summary>
    Private sChangeCode As String = ""     'H6分類からの変更など
    ''' <summary>
    ''' CriKind is GetData key "34" and the only Integer field. SetData fills it through
    ''' ThatsNullInt rather than ThatsNullNum.
    ''' </summary>
    Private lCriKind As Integer = 0

    ''' <summary>
    ''' GetData numbers the four area names "35" to "38".
    ''' </summary>
    Private sAreaName1 As String = ""     '適用地域名1
    Private sAreaName2 As String = ""     '適用地域名2
    Private sAreaName3 As String = ""     '適用地域名3
    Private sAreaName4 As String = ""     '適用地域名4

    ''' <summary>
    ''' NewNowCode, NewCriCode1 and NewCriCode2 take GetData keys "39" to "41".
    ''' </summary>
    Private sNewNowCode As String = ""     '新規追加項目（最新情報編集中）
    Private sNewCriCode1 As String = ""     '旧
    Private sNewCriCode2 As String = ""     '新

    '部門最新、それ以外
    Private bCheckFactory As Boolean = False
    ''' <summary>
    ''' The eight flags start False and take GetData keys "47" to "54", the last numeric keys.
    ''' </summary>
    Private bCheckProvide As Boolean = False
    Private bCheckSyobun As Boolean = False
    Private bCheckKiki As Boolean = False
    Private bCheckGenka As Boolean = False
    Private bCheckGijyutu As Boolean = False
    Private bCheckScrap As Boolean = False
    Private bCheckKanzai As Boolean = False

    ''' <summary>
    ''' The value 55 equals the number of numeric keys GetData accepts, "0" to "54". Adding a field
    ''' to GetData's numbered list changes that count.
    ''' </summary>
    Private nCountFields As Integer = 55

    ''' <summary>
    ''' Looks up one field by key and returns it as Object. Either the numeric position or the
    ''' property name works, so GetData("6") and GetData("UsedPrice1") both return the boxed Decimal
    ''' held in UsedPrice1. The method reads through the properties rather than the private fields,
    ''' so any logic later added to a getter also applies here.
    ''' </summary>
    Public Function GetData(ByVal sFieldName As String) As Object
        ' Any error raised during the lookup is swallowed, and vRet keeps whatever it held at that
        ' moment. The caller receives a value rather than an exception.
        On Error Resume Next

        Dim vRet As Object = ""

        ' Keys are matched as whole strings, so "06", " 6" or "UsedPrice 1" match no case and fall
        ' through to Case Else.
        Select Case sFieldName
            Case "0", "Code" : vRet = Me.Code
            Case "1", "HC" : vRet = Me.HC
            ' Name, Stand and Unit also answer to the aliases "cName", "cStand" and "cUnit".
            ' SetData has no such aliases.
            Case "2", "Name", "cName" : vRet = Me.Name
            Case "3", "Stand", "cStand" : vRet = Me.Stand
            Case "4", "Stand2" : vRet = Me.Stand2
            Case "5", "Unit", "cUnit" : vRet = Me.Unit
            ' Numbers come back typed, not as text: a price set to 1200 returns a boxed Decimal
            ' 1200. Only the string fields return String.
            Case "6", "UsedPrice1" : vRet = Me.UsedPrice1
            Case "7", "UsedPrice2" : vRet = Me.UsedPrice2
            Case "8", "UsedPrice3" : vRet = Me.UsedPrice3
            Case "9", "UsedPrice4" : vRet = Me.UsedPrice4

            Case "10", "FUsedPrice1" : vRet = Me.FUsedPrice1
            Case "11", "FUsedPrice2" : vRet = Me.FUsedPrice2
            Case "12", "FUsedPrice3" : vRet = Me.FUsedPrice3
            Case "13", "FUsedPrice4" : vRet = Me.FUsedPrice4
            Case "14", "SUsedPrice1" : vRet = Me.SUsedPrice1
            Case "15", "SUsedPrice2" : vRet = Me.SUsedPrice2
            Case "16", "SUsedPrice3" : vRet = Me.SUsedPrice3
            Case "17", "SUsedPrice4" : vRet = Me.SUsedPrice4

            Case "18", "ZUsedPrice1" : vRet = Me.ZUsedPrice1
            Case "19", "ZUsedPrice2" : vRet = Me.ZUsedPrice2
            Case "20", "ZUsedPrice3" : vRet = Me.ZUsedPrice3
            Case "21", "ZUsedPrice4" : vRet = Me.ZUsedPrice4

            Case "22", "EntPrice1" : vRet = Me.EntPrice1
            Case "23", "EntPrice2" : vRet = Me.EntPrice2
            Case "24", "EntPriceDay" : vRet = Me.EntPriceDay

            Case "25", "Outline1" : vRet = Me.Outline1
            Case "26", "Outline2" : vRet = Me.Outline2
            Case "27", "Outline3" : vRet = Me.Outline3
            Case "28", "Outline4" : vRet = Me.Outline4
            Case "29", "Outline5" : vRet = Me.Outline5
            Case "30", "Outline6" : vRet = Me.Outline6
            Case "31", "Outline7" : vRet = Me.Outline7
            Case "32", "Outline8" : vRet = Me.Outline8
            Case "33", "ChangeCode" : vRet = Me.ChangeCode
            Case "34", "CriKind" : vRet = Me.CriKind
            Case "35", "AreaName1" : vRet = Me.AreaName1
            Case "36", "AreaName2" : vRet = Me.AreaName2
            Case "37", "AreaName3" : vRet = Me.AreaName3
            Case "38", "AreaName4" : vRet = Me.AreaName4
            Case "39", "NewNowCode" : vRet = Me.NewNowCode
            Case "40", "NewCriCode1" : vRet = Me.NewCriCode1
            Case "41", "NewCriCode2" : vRet = Me.NewCriCode2
            ' The K prices sit at "42" to "45" even though their fields are declared right after
            ' the entry prices.
            Case "42", "KUsedPrice1" : vRet = Me.KUsedPrice1
            Case "43", "KUsedPrice2" : vRet = Me.KUsedPrice2
            Case "44", "KUsedPrice3" : vRet = Me.KUsedPrice3
            Case "45", "KUsedPrice4" : vRet = Me.KUsedPrice4
            Case "46", "RoumuHosei" : vRet = Me.RoumuHosei
            ' Flags return a boxed Boolean, not 0 or 1.
            Case "47", "CheckFactory" : vRet = Me.CheckFactory
            Case "48", "CheckProvide" : vRet = Me.CheckProvide
            Case "49", "CheckSyobun" : vRet = Me.CheckSyobun
            Case "50", "CheckKiki" : vRet = Me.CheckKiki
            Case "51", "CheckGenka" : vRet = Me.CheckGenka
            Case "52", "CheckGijyutu" : vRet = Me.CheckGijyutu
            Case "53", "CheckScrap" : vRet = Me.CheckScrap
            Case "54", "CheckKanzai" : vRet = Me.CheckKanzai

            ' An unknown key returns "", the same as an empty text field, so the result alone
            ' cannot tell a misspelled key from a blank field.
            Case Else
                vRet = ""
        End Select

        Return vRet
    End Function

    ''' <summary>
    ''' Writes one field chosen by property name. Numeric keys such as "6", and the aliases GetData
    ''' accepts, fall to Case Else and change nothing. A loop that reads with GetData("0") to
    ''' GetData("54") therefore cannot write back using the same keys.
    ''' </summary>
    Public Sub SetData(ByVal sFieldName As String, ByVal oValue As Object)
        ' Numbers and flags pass through the ThatsNull helpers, as the rows read from UsedEntry do,
        ' so DBNull or non-numeric text gives 0 or False instead of leaving the field's old value.
        On Error Resume Next

        ' Only exact property names are matched, and each case picks the helper that fixes the
        ' stored type. A new field must be added both here and in GetData, with the helper that
        ' matches its type.
        Select Case sFieldName
            ' All string fields, including AreaName1–4, NewNowCode, NewCriCode1–2 and RoumuHosei,
            ' pass through ThatsNull.
            Case "Code" : Me.Code = ThatsNull(oValue)
            ' HC and the price fields pass through ThatsNullNum. Text such as "1200" is parsed, and
            ' a null or a value that cannot be converted gives 0.
            Case "HC" : Me.HC = ThatsNullNum(oValue)
            Case "Name" : Me.Name = ThatsNull(oValue)
            Case "Stand" : Me.Stand = ThatsNull(oValue)
            Case "Stand2" : Me.Stand2 = ThatsNull(oValue)
            Case "Unit" : Me.Unit = ThatsNull(oValue)
            Case "UsedPrice1" : Me.UsedPrice1 = ThatsNullNum(oValue)
            Case "UsedPrice2" : Me.UsedPrice2 = ThatsNullNum(oValue)
            Case "UsedPrice3" : Me.UsedPrice3 = ThatsNullNum(oValue)
            Case "UsedPrice4" : Me.UsedPrice4 = ThatsNullNum(oValue)

            ' The F, S and Z price groups take the same numeric path as UsedPrice1–4.
            Case "FUsedPrice1" : Me.FUsedPrice1 = ThatsNullNum(oValue)
            Case "FUsedPrice2" : Me.FUsedPrice2 = ThatsNullNum(oValue)
            Case "FUsedPrice3" : Me.FUsedPrice3 = ThatsNullNum(oValue)
            Case "FUsedPrice4" : Me.FUsedPrice4 = ThatsNullNum(oValue)

            Case "SUsedPrice1" : Me.SUsedPrice1 = ThatsNullNum(oValue)
            Case "SUsedPrice2" : Me.SUsedPrice2 = ThatsNullNum(oValue)
            Case "SUsedPrice3" : Me.SUsedPrice3 = ThatsNullNum(oValue)
            Case "SUsedPrice4" : Me.SUsedPrice4 = ThatsNullNum(oValue)

            Case "ZUsedPrice1" : Me.ZUsedPrice1 = ThatsNullNum(oValue)
            Case "ZUsedPrice2" : Me.ZUsedPrice2 = ThatsNullNum(oValue)
            Case "ZUsedPrice3" : Me.ZUsedPrice3 = ThatsNullNum(oValue)
            Case "ZUsedPrice4" : Me.ZUsedPrice4 = ThatsNullNum(oValue)

            ' EntPrice1 and EntPrice2 are numeric, but EntPriceDay beside them goes through the
            ' string helper.
            Case "EntPrice1" : Me.EntPrice1 = ThatsNullNum(oValue)
            Case "EntPrice2" : Me.EntPrice2 = ThatsNullNum(oValue)
            Case "EntPriceDay" : Me.EntPriceDay = ThatsNull(oValue)

            Case "Outline1" : Me.Outline1 = ThatsNull(oValue)
            Case "Outline2" : Me.Outline2 = ThatsNull(oValue)
            Case "Outline3" : Me.Outline3 = ThatsNull(oValue)
            Case "Outline4" : Me.Outline4 = ThatsNull(oValue)
            Case "Outline5" : Me.Outline5 = ThatsNull(oValue)
            Case "Outline6" : Me.Outline6 = ThatsNull(oValue)
            Case "Outline7" : Me.Outline7 = ThatsNull(oValue)
            Case "Outline8" : Me.Outline8 = ThatsNull(oValue)
            Case "ChangeCode" : Me.ChangeCode = ThatsNull(oValue)
            ' ThatsNullInt gives 0 for a null, for text that is not a number and for a value
            ' outside the Integer range.
            Case "CriKind" : Me.CriKind = ThatsNullInt(oValue)
            ' These string fields pass through ThatsNull like the other string fields.
            Case "AreaName1" : Me.AreaName1 = ThatsNull(oValue)
            Case "AreaName2" : Me.AreaName2 = ThatsNull(oValue)
            Case "AreaName3" : Me.AreaName3 = ThatsNull(oValue)
            Case "AreaName4" : Me.AreaName4 = ThatsNull(oValue)
            Case "NewNowCode" : Me.NewNowCode = ThatsNull(oValue)
            Case "NewCriCode1" : Me.NewCriCode1 = ThatsNull(oValue)
            Case "NewCriCode2" : Me.NewCriCode2 = ThatsNull(oValue)
            ' The K prices convert like the other price groups. Writing them leaves UsedPrice1–4
            ' untouched.
            Case "KUsedPrice1" : Me.KUsedPrice1 = ThatsNullNum(oValue)
            Case "KUsedPrice2" : Me.KUsedPrice2 = ThatsNullNum(oValue)
            Case "KUsedPrice3" : Me.KUsedPrice3 = ThatsNullNum(oValue)
            Case "KUsedPrice4" : Me.KUsedPrice4 = ThatsNullNum(oValue)
            Case "RoumuHosei" : Me.RoumuHosei = ThatsNull(oValue)
            ' These flags pass through ThatsNullBln, so a number is True when it is non-zero, and a
            ' null or a value that cannot be converted gives False.
            Case "CheckFactory" : Me.CheckFactory = ThatsNullBln(oValue)
            Case "CheckProvide" : Me.CheckProvide = ThatsNullBln(oValue)
            Case "CheckSyobun" : Me.CheckSyobun = ThatsNullBln(oValue)
            Case "CheckKiki" : Me.CheckKiki = ThatsNullBln(oValue)
            Case "CheckGenka" : Me.CheckGenka = ThatsNullBln(oValue)
            Case "CheckGijyutu" : Me.CheckGijyutu = ThatsNullBln(oValue)
            Case "CheckScrap" : Me.CheckScrap = ThatsNullBln(oValue)
            Case "CheckKanzai" : Me.CheckKanzai = ThatsNullBln(oValue)

            ' This case is empty, so an unknown name is ignored without error and the record is
            ' left unchanged.
            Case Else

        End Select
    End Sub

    '**************************************************************************
    '*                      Publicプロパティの定義
    '**************************************************************************
    Public Property Code() As String
        Get
            ' Getters return the field directly, with no derived or cached value.
            Return sCode
        End Get
        Set(ByVal Value As String)
            ' The setter stores the value as given, with no trimming or conversion. Assigning
            ' Nothing stores Nothing, which GetData then returns instead of "".
            sCode = Value
        End Set
    End Property

    Public Property HC() As Double
        Get
            Return wHC
        End Get
        Set(ByVal Value As Double)
            ' A value stored here keeps binary floating-point rounding, unlike the Decimal price
            ' fields.
            wHC = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property

    Public Property Stand() As String
        Get
            Return sStand
        End Get
        Set(ByVal Value As String)
            sStand = Value
        End Set
    End Property

    Public Property Stand2() As String
        Get
            Return sStand2
        End Get
        Set(ByVal Value As String)
            sStand2 = Value
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return sUnit
        End Get
        Set(ByVal Value As String)
            sUnit = Value
        End Set
    End Property

    Public Property UsedPrice1() As Decimal
        Get
            ' UsedPrice1 to UsedPrice4 are independent. Nothing in the class keeps one price in
            ' step with another or with the F, S, Z or K groups.
            Return cUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            ' A negative or zero price is stored as given; no range is enforced here.
            cUsedPrice1 = Value
        End Set
    End Property

    Public Property UsedPrice2() As Decimal
        Get
            Return cUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cUsedPrice2 = Value
        End Set
    End Property

    Public Property UsedPrice3() As Decimal
        Get
            Return cUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cUsedPrice3 = Value
        End Set
    End Property

    Public Property UsedPrice4() As Decimal
        Get
            Return cUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cUsedPrice4 = Value
        End Set
    End Property

    Public Property FUsedPrice1() As Decimal
        Get
            ' The F group is stored apart from UsedPrice1–4, so setting one group never changes
            ' the other.
            Return cFUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            cFUsedPrice1 = Value
        End Set
    End Property

    Public Property FUsedPrice2() As Decimal
        Get
            Return cFUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cFUsedPrice2 = Value
        End Set
    End Property

    Public Property FUsedPrice3() As Decimal
        Get
            Return cFUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cFUsedPrice3 = Value
        End Set
    End Property

    Public Property FUsedPrice4() As Decimal
        Get
            Return cFUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cFUsedPrice4 = Value
        End Set
    End Property

    Public Property SUsedPrice1() As Decimal
        Get
            ' The S group follows the same independent four-slot storage.
            Return cSUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            cSUsedPrice1 = Value
        End Set
    End Property

    Public Property SUsedPrice2() As Decimal
        Get
            Return cSUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cSUsedPrice2 = Value
        End Set
    End Property

    Public Property SUsedPrice3() As Decimal
        Get
            Return cSUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cSUsedPrice3 = Value
        End Set
    End Property

    Public Property SUsedPrice4() As Decimal
        Get
            Return cSUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cSUsedPrice4 = Value
        End Set
    End Property

    Public Property ZUsedPrice1() As Decimal
        Get
            ' The Z group follows the same independent four-slot storage.
            Return cZUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            cZUsedPrice1 = Value
        End Set
    End Property

    Public Property ZUsedPrice2() As Decimal
        Get
            Return cZUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cZUsedPrice2 = Value
        End Set
    End Property

    Public Property ZUsedPrice3() As Decimal
        Get
            Return cZUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cZUsedPrice3 = Value
        End Set
    End Property

    Public Property ZUsedPrice4() As Decimal
        Get
            Return cZUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cZUsedPrice4 = Value
        End Set
    End Property

    Public Property EntPrice1() As Decimal
        Get
            ' EntPrice1 is read under GetData key "22" and is unrelated to UsedPrice1, despite the
            ' matching slot number.
            Return cEntPrice1
        End Get
        Set(ByVal Value As Decimal)
            cEntPrice1 = Value
        End Set
    End Property

    Public Property EntPrice2() As Decimal
        Get
            Return cEntPrice2
        End Get
        Set(ByVal Value As Decimal)
            cEntPrice2 = Value
        End Set
    End Property

    Public Property EntPriceDay() As String
        Get
            ' The text is returned exactly as stored. Any date or site meaning is up to the
            ' caller.
            Return sEntPriceDay
        End Get
        Set(ByVal Value As String)
            sEntPriceDay = Value
        End Set
    End Property

    Public Property Outline1() As String
        Get
            ' The eight outline texts are separate fields. Nothing joins them or requires them to
            ' be filled in order.
            Return sOutline1
        End Get
        Set(ByVal Value As String)
            sOutline1 = Value
        End Set
    End Property

    Public Property Outline2() As String
        Get
            Return sOutline2
        End Get
        Set(ByVal Value As String)
            sOutline2 = Value
        End Set
    End Property

    Public Property Outline3() As String
        Get
            Return sOutline3
        End Get
        Set(ByVal Value As String)
            sOutline3 = Value
        End Set
    End Property

    Public Property Outline4() As String
        Get
            Return sOutline4
        End Get
        Set(ByVal Value As String)
            sOutline4 = Value
        End Set
    End Property

    Public Property Outline5() As String
        Get
            Return sOutline5
        End Get
        Set(ByVal Value As String)
            sOutline5 = Value
        End Set
    End Property

    Public Property Outline6() As String
        Get
            Return sOutline6
        End Get
        Set(ByVal Value As String)
            sOutline6 = Value
        End Set
    End Property

    Public Property Outline7() As String
        Get
            Return sOutline7
        End Get
        Set(ByVal Value As String)
            sOutline7 = Value
        End Set
    End Property

    Public Property Outline8() As String
        Get
            Return sOutline8
        End Get
        Set(ByVal Value As String)
            sOutline8 = Value
        End Set
    End Property


    Public Property ChangeCode() As String
        Get
            ' ChangeCode is plain text with no format check.
            Return sChangeCode
        End Get
        Set(ByVal Value As String)
            sChangeCode = Value
        End Set
    End Property

    Public Property CriKind() As Integer
        Get
            ' Returns whatever Integer was stored. Through SetData, a value that cannot convert
            ' arrives as ThatsNullInt's result rather than raising.
            Return lCriKind
        End Get
        Set(ByVal Value As Integer)
            lCriKind = Value
        End Set
    End Property

    Public Property AreaName1() As String
        Get
            ' The four area names are independent; an empty name in one slot does not shift the
            ' others.
            Return sAreaName1
        End Get
        Set(ByVal Value As String)
            sAreaName1 = Value
        End Set
    End Property

    Public Property AreaName2() As String
        Get
            Return sAreaName2
        End Get
        Set(ByVal Value As String)
            sAreaName2 = Value
        End Set
    End Property

    Public Property AreaName3() As String
        Get
            Return sAreaName3
        End Get
        Set(ByVal Value As String)
            sAreaName3 = Value
        End Set
    End Property

    Public Property AreaName4() As String
        Get
            Return sAreaName4
        End Get
        Set(ByVal Value As String)
            sAreaName4 = Value
        End Set
    End Property

    Public Property NewNowCode() As String      '新時点コード
        Get
            ' NewNowCode, NewCriCode1 and NewCriCode2 are stored side by side with no link kept
            ' between them.
            Return sNewNowCode
        End Get
        Set(ByVal Value As String)
            sNewNowCode = Value
        End Set
    End Property

    Public Property NewCriCode1() As String      'CriCode（1.使用期間積算人員計画表,[20.クレーン運転手],2021.01～2022.06）
        Get
            Return sNewCriCode1
        End Get
        Set(ByVal Value As String)
            sNewCriCode1 = Value
        End Set
    End Property

    Public Property NewCriCode2() As String      'CriCode（2.使用期間積算人員計画表,[20.クレーン運転手],2021.01～2021.12）
        Get
            Return sNewCriCode2
        End Get
        Set(ByVal Value As String)
            sNewCriCode2 = Value
        End Set
    End Property

    Public Property KUsedPrice1() As Decimal
        Get
            ' KUsedPrice1–4 are stored separately from UsedPrice1–4, so callers that need both
            ' must read both groups.
            Return cKUsedPrice1
        End Get
        Set(ByVal Value As Decimal)
            cKUsedPrice1 = Value
        End Set
    End Property

    Public Property KUsedPrice2() As Decimal
        Get
            Return cKUsedPrice2
        End Get
        Set(ByVal Value As Decimal)
            cKUsedPrice2 = Value
        End Set
    End Property
    Public Property KUsedPrice3() As Decimal
        Get
            Return cKUsedPrice3
        End Get
        Set(ByVal Value As Decimal)
            cKUsedPrice3 = Value
        End Set
    End Property
    Public Property KUsedPrice4() As Decimal
        Get
            Return cKUsedPrice4
        End Get
        Set(ByVal Value As Decimal)
            cKUsedPrice4 = Value
        End Set
    End Property

    Public Property RoumuHosei() As String
        Get
            ' Returned as text even when it holds digits, so a numeric use needs conversion by the
            ' caller.
            Return sRoumuHosei
        End Get
        Set(ByVal Value As String)
            sRoumuHosei = Value
        End Set
    End Property

    Public Property CheckFactory() As Boolean
        Get
            ' Each flag is independent: nothing in the class makes them exclusive, so any number
            ' of them may be True at once.
            Return bCheckFactory
        End Get
        Set(ByVal Value As Boolean)
            bCheckFactory = Value
        End Set
    End Property
    Public Property CheckProvide() As Boolean
        Get
            Return bCheckProvide
        End Get
        Set(ByVal Value As Boolean)
            bCheckProvide = Value
        End Set
    End Property
    Public Property CheckSyobun() As Boolean
        Get
            Return bCheckSyobun
        End Get
        Set(ByVal Value As Boolean)
            bCheckSyobun = Value
        End Set
    End Property
    Public Property CheckKiki() As Boolean
        Get
            Return bCheckKiki
        End Get
        Set(ByVal Value As Boolean)
            bCheckKiki = Value
        End Set
    End Property
    Public Property CheckGenka() As Boolean
        Get
            Return bCheckGenka
        End Get
        Set(ByVal Value As Boolean)
            bCheckGenka = Value
        End Set
    End Property
    Public Property CheckGijyutu() As Boolean
        Get
            Return bCheckGijyutu
        End Get
        Set(ByVal Value As Boolean)
            bCheckGijyutu = Value
        End Set
    End Property
    Public Property CheckScrap() As Boolean
        Get
            Return bCheckScrap
        End Get
        Set(ByVal Value As Boolean)
            bCheckScrap = Value
        End Set
    End Property
    Public Property CheckKanzai() As Boolean
        Get
            Return bCheckKanzai
        End Get
        Set(ByVal Value As Boolean)
            ' Setting a flag directly bypasses ThatsNullBln, so only a real Boolean reaches this
            ' field by this path.
            bCheckKanzai = Value
        End Set
    End Property

End Class
