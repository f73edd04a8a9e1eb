' Keeps an in-memory list of records keyed by a material code and works it like a recordset. Each
' record holds names, several four-slot price groups, outlines, area names and flags. A cursor
' picks one record, and the many pass-through properties read or write that record's fields only
' while the cursor is on a live record. Records arrive through Add (which reuses an existing
' record with the same code instead of appending), LoadWorkDB from a work table, or LetDataTable
' from a DataTable, and they leave through SaveWorkDB, GetDataTable, Replica, ReplicaCurrent and
' SaveFile. FindFirst, FindNext and their Ex forms move the cursor to matches and record the
' outcome for NoMatch, while MoveFirst, MoveNext and EOF drive plain scans; Add, the searches and
' Sort all move the shared cursor, so a scan in progress needs RemainPos and ResumePos around such
' calls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class classDataUsedCris
	
	'クラス内で使用する配列変数の宣言
	Private mclsUsedCris() As classDataUsedCri
	
	''' <summary>
	''' Number of live records and the upper bound for every scan, for CheckCurrentPosition and for
	''' EOF. Add raises it before resizing the array, and Delete lowers it after shifting values
	''' down.
	''' </summary>
	Private mlUsedCriCount As Integer
	''' <summary>
	''' Index of the current record, shared by the pass-through properties, GetData, SetData,
	''' ReplicaCurrent and the Find methods. It may sit at or past the count after MoveNext or after
	''' a Delete at the end; the properties then read defaults and ignore writes, while GetData and
	''' SetData index the array directly.
	''' </summary>
	Private mlCurrentPos As Integer
	''' <summary>
	''' Single bookmark slot used by RemainPos and ResumePos; a second RemainPos overwrites the
	''' first, and Clear and Sort set it back to 0.
	''' </summary>
	Private mlRemainPos As Integer
	''' <summary>
	''' Outcome of the latest Add or search, exposed by NoMatch. It is True after a failed search
	''' and also after Add appends a record, False after a hit or after Add finds an existing code.
	''' </summary>
	Private mbNoMatch As Boolean
	Private mbEOF As Boolean
	
	Public Sub New()
		mclsUsedCris = Nothing
		
		mlUsedCriCount = 0
		mlCurrentPos = 0
		mlRemainPos = 0
		mbNoMatch = True
		mbEOF = True
		' Clear, not the assignments above, is what gives the array its first element. Without it
		' the array would stay Nothing until the first Add, and members that use
		' mclsUsedCris.Length or index the cursor's element directly (CopyPrice, CopyField,
		' GetData, SetData) would have no array to work on.
		Clear()
	End Sub
	
    ''' <summary>
    ''' Appends a record with the given code unless one with that code already exists, and in both
    ''' cases leaves the cursor on the record the caller should fill. The return value is True when
    ''' an existing record was found and nothing was added, False when a record was appended;
    ''' NoMatch holds the opposite. Example: with codes A and B, Add("B") returns True and moves the
    ''' cursor to index 1 without growing the list, while Add("C") appends at index 2, returns False
    ''' and leaves NoMatch True.
    ''' </summary>
    Public Function Add(Optional ByVal sCode As String = "") As Boolean
        Dim fc As Boolean = False ' 20130402   Replace sClass to sCode

        ' An empty code skips the duplicate search, so Add() with no argument always appends a
        ' blank record; LetDataTable and ReplicaCurrent use this to grow the list. A non-empty
        ' code that is found moves the cursor through FindFirst, which is how a repeated code
        ' makes the setters that follow overwrite the earlier record.
        If sCode.Length > 0 Then
            fc = FindFirst(sCode)
        Else
            fc = False
        End If
        If Not (fc) Then
            ' The count is raised first so that count - 1 is both the new upper bound and the new
            ' record's index. Example: from 2 records the count becomes 3, the array is resized to
            ' indexes 0 to 2, and index 2 receives the new record.
            mlUsedCriCount = mlUsedCriCount + 1
            ' ReDim Preserve keeps the existing records. When the list was empty it also keeps the
            ' blank element left at index 0 by Clear or Delete; the next line replaces that
            ' element with a fresh record rather than reusing it.
            ReDim Preserve mclsUsedCris(mlUsedCriCount - 1)
            mclsUsedCris(mlUsedCriCount - 1) = New classDataUsedCri
            mclsUsedCris(mlUsedCriCount - 1).Code = sCode
            ' The cursor moves onto the new record so that setters called right after Add, as in
            ' LoadWorkDB, Replica and ReplicaCurrent, write into it.
            mlCurrentPos = mlUsedCriCount - 1
        End If

        ' Set again here because the empty-code path never calls FindFirst; on the other path the
        ' value agrees with what FindFirst already stored.
        mbNoMatch = Not (fc)
        Return fc
    End Function
	
	Public Sub MoveFirst()
		mlCurrentPos = 0
	End Sub
	
	''' <summary>
	''' Neither move checks bounds. A scan pairs MoveFirst and MoveNext with the EOF property, and
	''' reading a property after stepping past the last record returns its default through
	''' CheckCurrentPosition instead of failing.
	''' </summary>
	Public Sub MoveNext()
		mlCurrentPos = mlCurrentPos + 1
	End Sub
	
    ''' <summary>
    ''' Searches forward from lStartPos for the first record whose Code equals sCode. On a hit the
    ''' cursor moves there; on a miss it stays where it was, so callers must test the result or
    ''' NoMatch before reading the properties. A start position at or past the count runs no
    ''' iteration and reports no match, which is how FindNext ends a run.
    ''' </summary>
    Public Function FindFirst(ByVal sCode As String, Optional ByVal lStartPos As Integer = 0) As Boolean
        Dim i As Integer
        Dim f As Boolean

        f = False
        For i = lStartPos To mlUsedCriCount - 1
            If mclsUsedCris(i).Code = sCode Then
                ' Exit For keeps the cursor on the first match at or after the start, not the
                ' last.
                mlCurrentPos = i
                f = True
                Exit For
            End If
        Next i

        ' NoMatch is written on every call, hit or miss, whereas the cursor changes only on a hit.
        mbNoMatch = Not (f)

        Return f
    End Function
	
	''' <summary>
	''' Resumes the search one past the cursor, so after FindFirst, repeated calls visit every
	''' record with that code in index order, provided nothing moves the cursor between calls.
	''' Example: with codes [X, Y, X], FindFirst("X") stops at 0, FindNext("X") stops at 2, and a
	''' further FindNext returns False with the cursor still at 2.
	''' </summary>
	Public Function FindNext(ByVal sCode As String) As Boolean
		FindNext = FindFirst(sCode, mlCurrentPos + 1)
	End Function
	
	'***************************************
	'*  @Function name : FindFirstEx
	'*  @Parameter     : sCode/sName/sStand/sUnit/lStartPos
	'*  @Description   : スタート位置以降に
	'*                 : « 資材コード »<sCode>に
	'*                 : 一致する最初のレコードを検索する
	'*                 : « 資材コード »<sCode>が一致したレコード集合のうち
	'*                 : « 名称 »<sName>と一致する最初のレコードを検索する
	'*                 : « 規格 »<sStand>が一致したレコード集合のうち
	'*                 : « 規格 »<sStand>一致する最初のレコードを検索する
	'*                 : « 単位 »<sUnit>が一致したレコード集合のうち
	'*                 : « 単位 »<sUnit>一致する最初のレコードを検索する
	'*  @Return        : 指定した項目がすべて一致するレコードがある場合　- True
	'*                 : 指定した項目がすべて一致するレコードがない場合　- False
	'***************************************
	Public Function FindFirstEx(ByVal sCode As String, ByVal sName As String, ByVal sStand As String, ByVal sUnit As String, Optional ByVal lStartPos As Integer = 0) As Boolean
		Dim i As Integer
		Dim bFound As Boolean
		Dim bMatch As Boolean
		
		bFound = False
		' Each criterion is applied only when its argument is non-empty, so an empty argument
		' works as a wildcard and FindFirstEx("", "", "", "") matches the first record at or after
		' lStartPos. bMatch carries the result from one stage to the next, and a stage runs only
		' if every earlier one passed. Example: FindFirstEx("", "Pipe", "", "m") stops at the
		' first record whose Name is "Pipe" and Unit is "m", whatever its code and standard.
		' Stand2 takes no part in the test.
		For i = lStartPos To mlUsedCriCount - 1
			bMatch = False
			' An empty sCode lets every record through this first stage.
			If sCode <> "" Then
				If mclsUsedCris(i).Code = sCode Then
					bMatch = True
				End If
			Else
				bMatch = True
			End If
			If bMatch = True Then
				bMatch = False
				If sName <> "" Then
					If mclsUsedCris(i).Name = sName Then
						bMatch = True
					End If
				Else
					bMatch = True
				End If
			End If
			If bMatch = True Then
				bMatch = False
				If sStand <> "" Then
					If mclsUsedCris(i).Stand = sStand Then
						bMatch = True
					End If
				Else
					bMatch = True
				End If
			End If
			If bMatch = True Then
				bMatch = False
				If sUnit <> "" Then
					If mclsUsedCris(i).Unit = sUnit Then
						bMatch = True
					End If
				Else
					bMatch = True
				End If
			End If
			' As in FindFirst, only a hit moves the cursor, and the first full match ends the
			' scan.
			If bMatch Then
				mlCurrentPos = i
				bFound = True
				Exit For
			End If
		Next i
		
		mbNoMatch = Not (bFound)
		
		'一致が見つかった場合はTrueを返す
		FindFirstEx = bFound
	End Function
	
	'***************************************
	'*  @Function name : FindNextEx
	'*  @Parameter     : sCode/sName/sStand/sUnit
	'*  @Description   : 現在地点以降で
	'*                 : « 資材コード »<sCode>が等しい
	'*                 : « 名称 »<sName>が等しい
	'*                 : « 規格 »<sStand>が等しい
	'*                 : « 単位 »<sUnit>が等しい
	'*                 : レコードを検索する
	'*  @Return        : 指定した項目がすべて一致するレコードがある場合　- True
	'*                 : 指定した項目がすべて一致するレコードがない場合　- False
	'***************************************
	Public Function FindNextEx(ByVal sCode As String, ByVal sName As String, ByVal sStand As String, ByVal sUnit As String) As Boolean
		' Continues the four-way match one past the cursor. No criteria are remembered between
		' calls, so the same four arguments must be passed each time, and moving the cursor
		' between calls changes where the next search starts.
		FindNextEx = FindFirstEx(sCode, sName, sStand, sUnit, mlCurrentPos + 1)
	End Function
	
	''' <summary>
	''' A lookup by code that leaves both the cursor and NoMatch untouched. It returns the element
	''' at the first index whose Code matches, or Nothing when no live record has that code, so
	''' callers test the result against Nothing rather than reading NoMatch.
	''' </summary>
	Public Function IsExist(ByVal sCode As String) As classDataUsedCri
		Dim i As Integer
		Dim f As Boolean
		Dim cri As classDataUsedCri
		
		f = False
        cri = Nothing
        ' The scan starts at index 0 on every call and ignores the cursor; there is no resume form
        ' of this lookup.
        For i = 0 To mlUsedCriCount - 1
            If mclsUsedCris(i).Code = sCode Then
                f = True
                cri = New classDataUsedCri
                cri = mclsUsedCris(i)
                Exit For
            End If
        Next i

        Return cri
    End Function
	
	'****************************************
	'* @Function name : CopyPrice
	'* @Parameter     : nCopySource/複写元工種順序番号
	'*                 : nCopyTarget/複写先工種順序番号
	'* @Description   : 工種順序番号<nCopySource>の各単価・概要の値を
	'*                 : 工種順序番号<nCopyTarget>へコピーする
	'****************************************
	Public Sub CopyPrice(ByVal nCopySource As Short, ByVal nCopyTarget As Short)
		Dim lIndex As Integer
		
		' The loop runs to the array length, not the count, so with an empty list it also writes
		' into the blank element.
		For lIndex = 0 To mclsUsedCris.Length - 1
			' Each value is read and written on the same element, so every record copies within
			' itself and no values pass between records.
			mclsUsedCris(lIndex).SetData("UsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(lIndex).GetData("UsedPrice" & ThatsNull(nCopySource)))
			mclsUsedCris(lIndex).SetData("FUsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(lIndex).GetData("FUsedPrice" & ThatsNull(nCopySource)))
			mclsUsedCris(lIndex).SetData("SUsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(lIndex).GetData("SUsedPrice" & ThatsNull(nCopySource)))
			mclsUsedCris(lIndex).SetData("ZUsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(lIndex).GetData("ZUsedPrice" & ThatsNull(nCopySource)))
            mclsUsedCris(lIndex).SetData("KUsedPrice" & ThatsNull(nCopyTarget), mclsUsedCris(lIndex).GetData("KUsedPrice" & ThatsNull(nCopySource)))
            ' Outline numbers are derived from the slot: slot n maps to outline (n - 1) * 2 + 1,
            ' so slots 1, 2, 3 and 4 use outlines 1, 3, 5 and 7. Example: CopyPrice(2, 4) copies
            ' Outline3 into Outline7 of every record; the even-numbered outlines are never touched
            ' here.
            mclsUsedCris(lIndex).SetData("Outline" & ThatsNull(((nCopyTarget - 1) * 2 + 1)), mclsUsedCris(lIndex).GetData("Outline" & ThatsNull(((nCopySource - 1) * 2 + 1))))
        Next lIndex
	End Sub
	
    '******************************************************************************
    'Function name  : Clear
    'Description    : 集録している工種順序のデータをすべて初期化する
    'Return         : 
    'Public Date    : 2002.7.17
    'Modify         : 
    'parameter      : [I/ ]
    '******************************************************************************
    Public Sub Clear()

        ' The array is replaced rather than emptied. One new element remains at index 0 and Init
        ' resets its fields, while the count of 0 keeps every guarded member from treating it as a
        ' record.
        ReDim mclsUsedCris(0)
        mclsUsedCris(0) = New classDataUsedCri

        Init(0)

        ' Cursor, bookmark and NoMatch go back to the values of a newly constructed object, so a
        ' reload through LoadWorkDB starts from the same state.
        mlUsedCriCount = 0
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        mbEOF = True

    End Sub
	
	'****************************************************************************
	'*  @Property Name    : Code
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 資材コード »<sCode>を返す
	'*  @Description      : 現在地点のレコードの« 資材コード »<sCode>を返す
	'************************************************************************
	Public Property Code() As String
		Get
			' Every pass-through property below follows this pattern. The getter starts from a
			' default ("" for text, 0 for numbers, False for flags) and returns the record's value
			' only when CheckCurrentPosition confirms the cursor is on a live record; the setter
			' silently does nothing otherwise. A caller therefore cannot tell an empty field from
			' an invalid cursor by the value alone and should test EOF or NoMatch first.
			Code = ""
			If CheckCurrentPosition = True Then
				Code = mclsUsedCris(mlCurrentPos).Code
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				' Writing Code renames the current record without any duplicate check, so two
				' records can end up with the same code. Add and FindFirst then reach only the one
				' at the lower index, and GetDataTable cannot hold both.
				mclsUsedCris(mlCurrentPos).Code = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : HC
	'*
	'*  @Property Type    : Double
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 資材HC »<dHc>を返す
	'*  @Description      : 現在地点のレコードの« 資材HC »<dHc>を返す
	'************************************************************************
	Public Property HC() As Double
		Get
			' HC is held as Double while the price properties below are Decimal; the DataTable
			' built by MakeDataTable stores both kinds in Double columns.
			HC = 0
			If CheckCurrentPosition = True Then
				HC = mclsUsedCris(mlCurrentPos).HC
			End If
		End Get
		Set(ByVal Value As Double)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).HC = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : Name
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 名称 »<sName>を返す
	'*  @Description      : 現在地点のレコードの « 名称 »<sName>を返す
	'************************************************************************
	Public Property Name() As String
		Get
			Name = ""
			If CheckCurrentPosition = True Then
				Name = mclsUsedCris(mlCurrentPos).Name
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Name = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : Stand
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 規格 »<sStand>を返す
	'*  @Description      : 現在地点のレコードの « 規格 »<sStand>を返す
	'************************************************************************
	Public Property Stand() As String
		Get
			Stand = ""
			If CheckCurrentPosition = True Then
				Stand = mclsUsedCris(mlCurrentPos).Stand
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Stand = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : Stand2
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 規格2 »<sStand2>を返す
	'*  @Description      : 現在地点のレコードの « 規格2 »<sStand2>を返す
	'************************************************************************
	Public Property Stand2() As String
		Get
			' Stand2 does not come from a table: LoadWorkDB and LetDataTable set it to "", and
			' SaveWorkDB and GetDataTable do not write it. Its value is kept only in memory and
			' carried by Replica, ReplicaCurrent, Delete and SaveFile.
			Stand2 = ""
			If CheckCurrentPosition = True Then
				Stand2 = mclsUsedCris(mlCurrentPos).Stand2
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Stand2 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : Unit
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単位 »<sUnit>を返す
	'*  @Description      : 現在地点のレコードの « 単位 »<sUnit>を返す
	'************************************************************************
	Public Property Unit() As String
		Get
			Unit = ""
			If CheckCurrentPosition = True Then
				Unit = mclsUsedCris(mlCurrentPos).Unit
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Unit = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : UsedPrice1
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(標準)1 »<dUsedPrice1>を返す
	'*  @Description      : 現在地点のレコードの « 単価(標準)1 »<dUsedPrice1>を返す
	'************************************************************************
	Public Property UsedPrice1() As Decimal
		Get
			' UsedPrice1 to UsedPrice4 can also be read by number through GetUsedPrice, where any
			' index outside 1 to 4 gives 0.
			UsedPrice1 = 0
			If CheckCurrentPosition = True Then
				UsedPrice1 = mclsUsedCris(mlCurrentPos).UsedPrice1
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).UsedPrice1 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : UsedPrice2
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(標準)2 »<dUsedPrice2>を返す
	'*  @Description      : 現在地点のレコードの « 単価(標準)2 »<dUsedPrice2>を返す
	'************************************************************************
	Public Property UsedPrice2() As Decimal
		Get
			UsedPrice2 = 0
			If CheckCurrentPosition = True Then
				UsedPrice2 = mclsUsedCris(mlCurrentPos).UsedPrice2
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).UsedPrice2 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : UsedPrice3
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(標準)3 »<dUsedPrice3>を返す
	'*  @Description      : 現在地点のレコードの « 単価(標準)3 »<dUsedPrice3>を返す
	'************************************************************************
	Public Property UsedPrice3() As Decimal
		Get
			UsedPrice3 = 0
			If CheckCurrentPosition = True Then
				UsedPrice3 = mclsUsedCris(mlCurrentPos).UsedPrice3
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).UsedPrice3 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : UsedPrice4
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(標準)4 »<dUsedPrice4>を返す
	'*  @Description      : 現在地点のレコードの « 単価(標準)4 »<dUsedPrice4>を返す
	'************************************************************************
	Public Property UsedPrice4() As Decimal
		Get
			UsedPrice4 = 0
			If CheckCurrentPosition = True Then
				UsedPrice4 = mclsUsedCris(mlCurrentPos).UsedPrice4
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).UsedPrice4 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : FUsedPrice1
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(高規格)1 »<dFUsedPrice1>を返す
	'*  @Description      : 現在地点のレコードの « 単価(高規格)1 »<dFUsedPrice1>を返す
	'************************************************************************
	Public Property FUsedPrice1() As Decimal
		Get
			' The F, S, Z and K price groups repeat the four-slot layout of UsedPrice1 to
			' UsedPrice4, and CopyPrice copies slot n of all five groups together.
			FUsedPrice1 = 0
			If CheckCurrentPosition = True Then
				FUsedPrice1 = mclsUsedCris(mlCurrentPos).FUsedPrice1
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).FUsedPrice1 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : FUsedPrice2
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(高規格)2 »<dFUsedPrice2>を返す
	'*  @Description      : 現在地点のレコードの « 単価(高規格)2 »<dFUsedPrice2>を返す
	'************************************************************************
	Public Property FUsedPrice2() As Decimal
		Get
			FUsedPrice2 = 0
			If CheckCurrentPosition = True Then
				FUsedPrice2 = mclsUsedCris(mlCurrentPos).FUsedPrice2
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).FUsedPrice2 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : FUsedPrice3
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(高規格)3 »<dFUsedPrice3>を返す
	'*  @Description      : 現在地点のレコードの « 単価(高規格)3 »<dFUsedPrice3>を返す
	'************************************************************************
	Public Property FUsedPrice3() As Decimal
		Get
			FUsedPrice3 = 0
			If CheckCurrentPosition = True Then
				FUsedPrice3 = mclsUsedCris(mlCurrentPos).FUsedPrice3
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).FUsedPrice3 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : FUsedPrice4
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(高規格)4 »<dFUsedPrice4>を返す
	'*  @Description      : 現在地点のレコードの « 単価(高規格)4 »<dFUsedPrice4>を返す
	'************************************************************************
	Public Property FUsedPrice4() As Decimal
		Get
			FUsedPrice4 = 0
			If CheckCurrentPosition = True Then
				FUsedPrice4 = mclsUsedCris(mlCurrentPos).FUsedPrice4
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).FUsedPrice4 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : SUsedPrice1
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(設計)1 »<dSUsedPrice1>を返す
	'*  @Description      : 現在地点のレコードの « 単価(設計)1 »<dSUsedPrice1>を返す
	'************************************************************************
	Public Property SUsedPrice1() As Decimal
		Get
			SUsedPrice1 = 0
			If CheckCurrentPosition = True Then
				SUsedPrice1 = mclsUsedCris(mlCurrentPos).SUsedPrice1
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).SUsedPrice1 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : SUsedPrice2
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(設計)2 »<dSUsedPrice2>を返す
	'*  @Description      : 現在地点のレコードの « 単価(設計)2 »<dSUsedPrice2>を返す
	'************************************************************************
	Public Property SUsedPrice2() As Decimal
		Get
			SUsedPrice2 = 0
			If CheckCurrentPosition = True Then
				SUsedPrice2 = mclsUsedCris(mlCurrentPos).SUsedPrice2
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).SUsedPrice2 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : SUsedPrice3
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(設計)3 »<dSUsedPrice3>を返す
	'*  @Description      : 現在地点のレコードの « 単価(設計)3 »<dSUsedPrice3>を返す
	'************************************************************************
	Public Property SUsedPrice3() As Decimal
		Get
			SUsedPrice3 = 0
			If CheckCurrentPosition = True Then
				SUsedPrice3 = mclsUsedCris(mlCurrentPos).SUsedPrice3
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).SUsedPrice3 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : SUsedPrice4
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(設計)4 »<dSUsedPrice4>を返す
	'*  @Description      : 現在地点のレコードの « 単価(設計)4 »<dSUsedPrice4>を返す
	'************************************************************************
	Public Property SUsedPrice4() As Decimal
		Get
			SUsedPrice4 = 0
			If CheckCurrentPosition = True Then
				SUsedPrice4 = mclsUsedCris(mlCurrentPos).SUsedPrice4
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).SUsedPrice4 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : ZUsedPrice1
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(残土)1 »<dZUsedPrice1>を返す
	'*  @Description      : 現在地点のレコードの « 単価(残土)1 »<dZUsedPrice1>を返す
	'************************************************************************
	Public Property ZUsedPrice1() As Decimal
		Get
			ZUsedPrice1 = 0
			If CheckCurrentPosition = True Then
				ZUsedPrice1 = mclsUsedCris(mlCurrentPos).ZUsedPrice1
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).ZUsedPrice1 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : ZUsedPrice2
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(残土)2 »<dZUsedPrice2>を返す
	'*  @Description      : 現在地点のレコードの « 単価(残土)2 »<dZUsedPrice2>を返す
	'************************************************************************
	Public Property ZUsedPrice2() As Decimal
		Get
			ZUsedPrice2 = 0
			If CheckCurrentPosition = True Then
				ZUsedPrice2 = mclsUsedCris(mlCurrentPos).ZUsedPrice2
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).ZUsedPrice2 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : ZUsedPrice3
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(残土)3 »<dZUsedPrice3>を返す
	'*  @Description      : 現在地点のレコードの « 単価(残土)3 »<dZUsedPrice3>を返す
	'************************************************************************
	Public Property ZUsedPrice3() As Decimal
		Get
			ZUsedPrice3 = 0
			If CheckCurrentPosition = True Then
				ZUsedPrice3 = mclsUsedCris(mlCurrentPos).ZUsedPrice3
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).ZUsedPrice3 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : ZUsedPrice4
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 単価(残土)4 »<dZUsedPrice4>を返す
	'*  @Description      : 現在地点のレコードの « 単価(残土)4 »<dZUsedPrice4>を返す
	'************************************************************************
	Public Property ZUsedPrice4() As Decimal
		Get
			ZUsedPrice4 = 0
			If CheckCurrentPosition = True Then
				ZUsedPrice4 = mclsUsedCris(mlCurrentPos).ZUsedPrice4
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).ZUsedPrice4 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : EntPrice1
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 歩掛りベース単価1 »を返す
	'*  @Description      : 現在地点のレコードの « 歩掛りベース単価1 »を返す
	'************************************************************************
	Public Property EntPrice1() As Decimal
		Get
			' EntPrice1, EntPrice2 and EntPriceDay are kept together by Delete, Replica,
			' ReplicaCurrent, the work table and the DataTable. EntPriceDay is text, and the
			' DataTable column for it allows at most 10 characters.
			EntPrice1 = 0
			If CheckCurrentPosition = True Then
				EntPrice1 = mclsUsedCris(mlCurrentPos).EntPrice1
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).EntPrice1 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : EntPrice2
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 歩掛りベース単価2 »を返す
	'*  @Description      : 現在地点のレコードの « 歩掛りベース単価2 »を返す
	'************************************************************************
	Public Property EntPrice2() As Decimal
		Get
			EntPrice2 = 0
			If CheckCurrentPosition = True Then
				EntPrice2 = mclsUsedCris(mlCurrentPos).EntPrice2
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).EntPrice2 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : EntPriceDay
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 適用日付 »を返す
	'*  @Description      : 現在地点のレコードの « 適用日付 »を返す
	'************************************************************************
	Public Property EntPriceDay() As String
		Get
			EntPriceDay = ""
			If CheckCurrentPosition = True Then
				EntPriceDay = mclsUsedCris(mlCurrentPos).EntPriceDay
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).EntPriceDay = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : Outline1～Outline8
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 概要 »を返す
	'*  @Description      : 現在地点のレコードの « 概要 »を返す
	'************************************************************************
	Public Property Outline1() As String
		Get
			' The eight outline values are plain text; in the DataTable each column allows at most
			' 255 characters.
			Outline1 = ""
			If CheckCurrentPosition = True Then
				Outline1 = mclsUsedCris(mlCurrentPos).Outline1
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Outline1 = Value
			End If
		End Set
	End Property
	
	Public Property Outline2() As String
		Get
			Outline2 = ""
			If CheckCurrentPosition = True Then
				Outline2 = mclsUsedCris(mlCurrentPos).Outline2
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Outline2 = Value
			End If
		End Set
	End Property
	
	Public Property Outline3() As String
		Get
			Outline3 = ""
			If CheckCurrentPosition = True Then
				Outline3 = mclsUsedCris(mlCurrentPos).Outline3
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Outline3 = Value
			End If
		End Set
	End Property
	
	Public Property Outline4() As String
		Get
			Outline4 = ""
			If CheckCurrentPosition = True Then
				Outline4 = mclsUsedCris(mlCurrentPos).Outline4
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Outline4 = Value
			End If
		End Set
	End Property
	
	Public Property Outline5() As String
		Get
			Outline5 = ""
			If CheckCurrentPosition = True Then
				Outline5 = mclsUsedCris(mlCurrentPos).Outline5
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Outline5 = Value
			End If
		End Set
	End Property
	
	Public Property Outline6() As String
		Get
			Outline6 = ""
			If CheckCurrentPosition = True Then
				Outline6 = mclsUsedCris(mlCurrentPos).Outline6
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Outline6 = Value
			End If
		End Set
	End Property
	
	Public Property Outline7() As String
		Get
			Outline7 = ""
			If CheckCurrentPosition = True Then
				Outline7 = mclsUsedCris(mlCurrentPos).Outline7
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Outline7 = Value
			End If
		End Set
	End Property
	
	Public Property Outline8() As String
		Get
			Outline8 = ""
			If CheckCurrentPosition = True Then
				Outline8 = mclsUsedCris(mlCurrentPos).Outline8
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).Outline8 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : ChangeCode
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 工種順序変更コードを返す
	'*  @Description      : 現在地点のレコードの工種順序変更コードを返す
	'************************************************************************
	Public Property ChangeCode() As String
		Get
			' The DataTable column for ChangeCode allows at most 15 characters, a tighter limit
			' than the other text fields.
			ChangeCode = ""
			If CheckCurrentPosition = True Then
				ChangeCode = mclsUsedCris(mlCurrentPos).ChangeCode
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).ChangeCode = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : CriKind
	'*
	'*  @Property Type    : Integer
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 資材種別を返す
	'*  @Description      : 現在地点のレコードの資材種別を返す
	'************************************************************************
	Public Property CriKind() As Integer
		Get
			' CriKind is an Integer. The work table and the DataTable both hold it as a number,
			' and a NULL in the work table loads as 0.
			CriKind = 0
			If CheckCurrentPosition = True Then
				CriKind = mclsUsedCris(mlCurrentPos).CriKind
			End If
		End Get
		Set(ByVal Value As Integer)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).CriKind = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : AreaName1
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 工事価格ベースの地区名を返す
	'*  @Description      : 現在地点のレコードに工事価格ベースの地区名を入れる
	'************************************************************************
	Public Property AreaName1() As String
		Get
			' The four area names are stored under the columns 地区名1 to 地区名4 in both the work table
			' and the DataTable.
			AreaName1 = ""
			If CheckCurrentPosition = True Then
				AreaName1 = mclsUsedCris(mlCurrentPos).AreaName1
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).AreaName1 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : AreaName2
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 残土価格ベースの地区名を返す
	'*  @Description      : 現在地点のレコードに残土価格ベースの地区名を入れる
	'************************************************************************
	Public Property AreaName2() As String
		Get
			AreaName2 = ""
			If CheckCurrentPosition = True Then
				AreaName2 = mclsUsedCris(mlCurrentPos).AreaName2
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).AreaName2 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : AreaName3
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 施設別市場価格ベースの地区名を返す
	'*  @Description      : 現在地点のレコードに施設別市場価格ベースの地区名を入れる
	'************************************************************************
	Public Property AreaName3() As String
		Get
			AreaName3 = ""
			If CheckCurrentPosition = True Then
				AreaName3 = mclsUsedCris(mlCurrentPos).AreaName3
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).AreaName3 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : AreaName4
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 直接仮設費の地区名を返す
	'*  @Description      : 現在地点のレコードに直接仮設費の地区名を入れる
	'************************************************************************
	Public Property AreaName4() As String
		Get
			AreaName4 = ""
			If CheckCurrentPosition = True Then
				AreaName4 = mclsUsedCris(mlCurrentPos).AreaName4
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).AreaName4 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : NewNowCode
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 切替後資材コードを返す
	'*  @Description      : 現在地点のレコードの切替後資材コードを返す
	'************************************************************************
	Public Property NewNowCode() As String
		Get
			' NewNowCode, NewCriCode1 and NewCriCode2 are moved along by Delete. Replica,
			' ReplicaCurrent, SaveWorkDB, GetDataTable and SaveFile do not write them, LoadWorkDB
			' and LetDataTable do not read them, and Init does not reset them.
			NewNowCode = ""
			If CheckCurrentPosition = True Then
				NewNowCode = mclsUsedCris(mlCurrentPos).NewNowCode
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).NewNowCode = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : NewCriCode1
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 新資材コード1を返す
	'*  @Description      : 現在地点のレコードの新資材コード1を返す
	'************************************************************************
	Public Property NewCriCode1() As String
		Get
			NewCriCode1 = ""
			If CheckCurrentPosition = True Then
				NewCriCode1 = mclsUsedCris(mlCurrentPos).NewCriCode1
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				If CheckCurrentPosition = True Then
					mclsUsedCris(mlCurrentPos).NewCriCode1 = Value
				End If
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : NewCriCode2
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 新資材コード2を返す
	'*  @Description      : 現在地点のレコードの新資材コード2を返す
	'************************************************************************
	Public Property NewCriCode2() As String
		Get
			NewCriCode2 = ""
			If CheckCurrentPosition = True Then
				NewCriCode2 = mclsUsedCris(mlCurrentPos).NewCriCode2
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				If CheckCurrentPosition = True Then
					mclsUsedCris(mlCurrentPos).NewCriCode2 = Value
				End If
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : KUsedPrice1
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 工事価格ベースの単価1 »<dKUsedPrice1>を返す
	'*  @Description      : 現在地点のレコードの « 工事価格ベースの単価1 »<dKUsedPrice1>を返す
	'************************************************************************
	Public Property KUsedPrice1() As Decimal
		Get
			KUsedPrice1 = 0
			If CheckCurrentPosition = True Then
				KUsedPrice1 = mclsUsedCris(mlCurrentPos).KUsedPrice1
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).KUsedPrice1 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : KUsedPrice2
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 工事価格ベースの単価2 »<dKUsedPrice2>を返す
	'*  @Description      : 現在地点のレコードの « 工事価格ベースの単価2 »<dKUsedPrice2>を返す
	'************************************************************************
	Public Property KUsedPrice2() As Decimal
		Get
			KUsedPrice2 = 0
			If CheckCurrentPosition = True Then
				KUsedPrice2 = mclsUsedCris(mlCurrentPos).KUsedPrice2
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).KUsedPrice2 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : KUsedPrice3
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 工事価格ベースの単価3 »<dKUsedPrice3>を返す
	'*  @Description      : 現在地点のレコードの « 工事価格ベースの単価3 »<dKUsedPrice3>を返す
	'************************************************************************
	Public Property KUsedPrice3() As Decimal
		Get
			KUsedPrice3 = 0
			If CheckCurrentPosition = True Then
				KUsedPrice3 = mclsUsedCris(mlCurrentPos).KUsedPrice3
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).KUsedPrice3 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : KUsedPrice4
	'*
	'*  @Property Type    : Decimal
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : « 工事価格ベースの単価4 »<dKUsedPrice4>を返す
	'*  @Description      : 現在地点のレコードの « 工事価格ベースの単価4 »<dKUsedPrice4>を返す
	'************************************************************************
	Public Property KUsedPrice4() As Decimal
		Get
			KUsedPrice4 = 0
			If CheckCurrentPosition = True Then
				KUsedPrice4 = mclsUsedCris(mlCurrentPos).KUsedPrice4
			End If
		End Get
		Set(ByVal Value As Decimal)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).KUsedPrice4 = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : RoumuHosei
	'*
	'*  @Property Type    : String
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 労務費補正を返す
	'*  @Description      : 現在地点のレコードの労務費の補正値を返す
	'************************************************************************
	Public Property RoumuHosei() As String
		Get
			' RoumuHosei is text, not a number. It goes through the DataTable, Replica and
			' SaveFile, but SaveWorkDB does not write it and LoadWorkDB does not read it.
			RoumuHosei = ""
			If CheckCurrentPosition = True Then
				RoumuHosei = mclsUsedCris(mlCurrentPos).RoumuHosei
			End If
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).RoumuHosei = Value
			End If
		End Set
	End Property
	
	''' <summary>
	''' Of the eight flags, only CheckFactory, CheckProvide, CheckSyobun and CheckKiki are kept in
	''' the work table, under FactChk, ProvideChk, ZandoChk and KikiChk, with 1 for True and 0 for
	''' False. CheckGenka, CheckGijyutu, CheckScrap and CheckKanzai travel only through the
	''' DataTable, Replica, ReplicaCurrent, Delete and SaveFile.
	''' </summary>
	Public Property CheckFactory() As Boolean
		Get
			CheckFactory = False
			If CheckCurrentPosition = True Then
				CheckFactory = mclsUsedCris(mlCurrentPos).CheckFactory
			End If
		End Get
		Set(ByVal Value As Boolean)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).CheckFactory = Value
			End If
		End Set
	End Property
	
	Public Property CheckProvide() As Boolean
		Get
			CheckProvide = False
			If CheckCurrentPosition = True Then
				CheckProvide = mclsUsedCris(mlCurrentPos).CheckProvide
			End If
		End Get
		Set(ByVal Value As Boolean)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).CheckProvide = Value
			End If
		End Set
	End Property
	
	Public Property CheckSyobun() As Boolean
		Get
			CheckSyobun = False
			If CheckCurrentPosition = True Then
				CheckSyobun = mclsUsedCris(mlCurrentPos).CheckSyobun
			End If
		End Get
		Set(ByVal Value As Boolean)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).CheckSyobun = Value
			End If
		End Set
	End Property
	
	Public Property CheckKiki() As Boolean
		Get
			CheckKiki = False
			If CheckCurrentPosition = True Then
				CheckKiki = mclsUsedCris(mlCurrentPos).CheckKiki
			End If
		End Get
		Set(ByVal Value As Boolean)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).CheckKiki = Value
			End If
		End Set
	End Property
	
	''' <summary>
	''' In the DataTable, this flag and the three after it use their property names as column names,
	''' unlike the first four flags.
	''' </summary>
	Public Property CheckGenka() As Boolean
		Get
			CheckGenka = False
			If CheckCurrentPosition = True Then
				CheckGenka = mclsUsedCris(mlCurrentPos).CheckGenka
			End If
		End Get
		Set(ByVal Value As Boolean)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).CheckGenka = Value
			End If
		End Set
	End Property
	
	Public Property CheckGijyutu() As Boolean
		Get
			CheckGijyutu = False
			If CheckCurrentPosition = True Then
				CheckGijyutu = mclsUsedCris(mlCurrentPos).CheckGijyutu
			End If
		End Get
		Set(ByVal Value As Boolean)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).CheckGijyutu = Value
			End If
		End Set
	End Property
	Public Property CheckScrap() As Boolean
		Get
			CheckScrap = False
			If CheckCurrentPosition = True Then
				CheckScrap = mclsUsedCris(mlCurrentPos).CheckScrap
			End If
		End Get
		Set(ByVal Value As Boolean)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).CheckScrap = Value
			End If
		End Set
	End Property
	
	Public Property CheckKanzai() As Boolean
		Get
			CheckKanzai = False
			If CheckCurrentPosition = True Then
				CheckKanzai = mclsUsedCris(mlCurrentPos).CheckKanzai
			End If
		End Get
		Set(ByVal Value As Boolean)
			If CheckCurrentPosition = True Then
				mclsUsedCris(mlCurrentPos).CheckKanzai = Value
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Property Name    : Count
	'*
	'*  @Property Type    : Long
	'*  @Property Access  : READ
	'*  @Parameter        : なし
	'*  @Return Value     : 保有レコード数を返す
	'*  @Description      : 保有レコード数を返す
	'************************************************************************
	Public ReadOnly Property Count() As Long
		Get
			' The live record count; the array length differs from it when the list is empty.
			Return mlUsedCriCount
		End Get
	End Property
	
	'****************************************************************************
	'*  @Property Name    : EOF
	'*
	'*  @Property Type    : Boolean
	'*  @Property Access  : READ
	'*  @Parameter        : なし
	'*  @Return Value     : 現在レコードポジションがEOF状態ならTrue,
	'*                    : そうでなければ False
	'*  @Description      :
	'************************************************************************
	Public ReadOnly Property EOF() As Boolean
		Get
			' Computed from the cursor each time rather than read from a field. Example: with 3
			' records, cursors 0, 1 and 2 give False and 3 gives True. With no records the cursor
			' at 0 already gives True (0 > -1), so a MoveFirst and EOF loop runs no body.
			EOF = mlCurrentPos > mlUsedCriCount - 1
		End Get
	End Property
	
	'****************************************************************************
	'*  @Property Name    : NoMatch
	'*
	'*  @Property Type    : Boolean
	'*  @Property Access  : READ
	'*  @Parameter        : なし
	'*  @Return Value     : 資材検索が該当なしならばTrue, 該当ありならFalseを返す
	'*  @Description      :
	'************************************************************************
	Public ReadOnly Property NoMatch() As Boolean
		Get
			' Reflects the latest Add, FindFirst, FindNext, FindFirstEx or FindNextEx, and is
			' reset to True by Clear and Sort; MoveFirst, MoveNext, Delete and ResumePos leave it
			' unchanged.
			Return mbNoMatch
		End Get
	End Property
	
	'****************************************************************************
	'*  @Property Name    : CurrentPos
	'*
	'*  @Property Type    : Integer
	'*  @Property Access  : READ / WRITE
	'*  @Parameter        : なし
	'*  @Return Value     : 現在のレコードポジションを返す
	'*  @Description      :
	'************************************************************************
	Public Property CurrentPos() As Integer
		Get
			Return mlCurrentPos
		End Get
		Set(ByVal lNewPos As Integer)
			If CheckCurrentPosition = True Then
				mlCurrentPos = lNewPos
			End If
		End Set
	End Property
	
	'****************************************************************************
	'*  @Function Name    : GetData
	'*
	'*  @Return Type      : Object
	'*  @Parameter        : sFieldName/値を持つフィールド名
	'*  @Return Value     : 現在地点のレコードの指定フィールドの値を返す
	'****************************************************************************
	Public Function GetData(ByVal sFieldName As String) As Object
		' There is no CheckCurrentPosition guard here. On Error Resume Next swallows any failure,
		' such as a cursor past the end or whatever the record's own GetData raises, and the
		' function then returns Nothing because the assignment never completes. With an empty list
		' and the cursor at 0, the blank element is read without error.
		On Error Resume Next
        GetData = mclsUsedCris(mlCurrentPos).GetData(sFieldName)
	End Function
	
	'****************************************************************************
	'*  @Method Name      : SetData
	'*
	'*  @Parameter        : sFieldName/値を持つフィールド名
	'*  @Parameter        : oValue/セットする値
	'*  @Description      : 現在地点のレコードの指定フィールドに値をセットする
	'****************************************************************************
	Public Sub SetData(ByVal sFieldName As String, ByVal oValue As Object)
		' Same handling as GetData: a failed write is dropped without notice. With an empty list
		' and the cursor at 0, the value lands in the blank element.
		On Error Resume Next
        mclsUsedCris(mlCurrentPos).SetData(sFieldName, oValue)
	End Sub
	
	'****************************************************************************
	' @ Function Name    : GetMaxCodeUserMakeData
	' @ Parameter        : なし
	' @ Return Value     : String
	' @                  : ユーザー作成データの次の資材コードを返す
	' @ Description      :
	'****************************************************************************
	Public Function GetMaxCodeUserMakeData() As String
		Dim i As Integer
		
		' Only 9-character codes starting with "99" are considered, and the largest is picked by
		' string comparison; for digit strings of equal length this matches numeric order. The
		' result starts as "", which is below every such code, so it stays "" when none exists.
		GetMaxCodeUserMakeData = ""
        For i = 0 To mlUsedCriCount - 1
            ' The length test comes first, and AndAlso skips Substring when it fails, so codes
            ' shorter than two characters never reach it.
            If mclsUsedCris(i).Code.Length = 9 AndAlso mclsUsedCris(i).Code.Substring(0, 2) = "99" Then
                If mclsUsedCris(i).Code > GetMaxCodeUserMakeData Then
                    GetMaxCodeUserMakeData = mclsUsedCris(i).Code
                End If
            End If
        Next i

        ' Anything below "996000001" yields "996000001"; this includes no match at all and codes
        ' such as "990000005". Otherwise the largest code is read as a number with 0 as the
        ' fallback, increased by one and turned back into text. Example: codes "990000005" and
        ' "996000123" give a largest code of "996000123" and a result of "996000124".
        If GetMaxCodeUserMakeData < "996000001" Then
            GetMaxCodeUserMakeData = "996000001"
        Else
            ' 現在の最大値に１を追加する
            GetMaxCodeUserMakeData = ThatsNull(ThatsNullNum(GetMaxCodeUserMakeData, 0) + 1)
        End If

    End Function

    '****************************************************************************
    'Function name  : GetUsedPrice
    'Description    : 単価ＮｏのIndexの位置にある単価を戻す
    'Return         : 
    'Public Date    : 2010.9.30 目標単価
    'Modify         : 
    'parameter      : [I/ ]
    '****************************************************************************
    Public Function GetUsedPrice(ByVal nIndex As Integer) As Decimal

        GetUsedPrice = 0
        ' Reads through the properties, so an invalid cursor gives 0, and so does any index
        ' outside 1 to 4. A result of 0 therefore does not distinguish a zero price from a bad
        ' index or cursor.
        Select Case nIndex
            Case 1
                GetUsedPrice = Me.UsedPrice1
            Case 2
                GetUsedPrice = Me.UsedPrice2
            Case 3
                GetUsedPrice = Me.UsedPrice3
            Case 4
                GetUsedPrice = Me.UsedPrice4

        End Select

    End Function

    '****************************************************************************
    'Function name  : DeleteValUserPrice
    'Description    : 資材コードが16文字を超えるレコードを削除する
    'Return         : 
    'Public Date    : 2013.02.06
    'Modify         : 
    'parameter      : [I/ ]
    '****************************************************************************
    Public Sub DeleteValUserPrice()
        Dim lCurrentPos As Integer

        ' The caller's cursor is saved because the scan below moves it, and it is written back as
        ' the same index once the scan ends.
        lCurrentPos = Me.mlCurrentPos
        Me.MoveFirst()


        ' After Delete, the following record slides into the cursor position, so the cursor
        ' advances only when the record is kept. Example: with codes [L1, S, L2], where L1 and L2
        ' are longer than 16 characters, index 0 is deleted and S moves to 0. S is kept and the
        ' cursor moves to 1. L2, now at 1, is deleted, the count becomes 1 and EOF ends the loop.
        Do While EOF = False
            
            ' EOF is False inside the loop, so the cursor is valid and Code returns the real
            ' value, not the default.
            If Me.Code.Length > 16 Then
                Delete()
            Else
                Me.MoveNext()
            End If
        Loop

        Me.mlCurrentPos = lCurrentPos
    End Sub

    '****************************************************************************
    'Function name  : Delete
    'Description    : 指定位置(省略時は現在地点)のレコードを削除する
    'Return         : 
    'Public Date    : 2013.02.06
    'Modify         : 
    'parameter      : [I/ ]
    '****************************************************************************
    Public Sub Delete(Optional ByVal lDeletePos As Integer = -1)
        ' Removes one record by shifting the field values of every later record down one index and
        ' then shortening the array. The cursor is not moved: after deleting at the cursor it
        ' points at the record that followed, or at the count if the last record went. Example:
        ' with 4 records, Delete(1) copies index 2 into 1 and 3 into 2, then the array is cut to
        ' indexes 0 to 2.
        Dim i As Integer

        ' A negative argument, including the default -1, selects the record at the cursor.
        If lDeletePos < 0 Then
            lDeletePos = mlCurrentPos
        End If

        ' Values are copied upward from the deleted index, so each slot is read before the next
        ' iteration overwrites it. When the deleted index is the last one or beyond, no iteration
        ' runs.
        For i = lDeletePos + 1 To mlUsedCriCount - 1
            mclsUsedCris(i - 1).Code = mclsUsedCris(i).Code
            mclsUsedCris(i - 1).HC = mclsUsedCris(i).HC
            mclsUsedCris(i - 1).Name = mclsUsedCris(i).Name
            mclsUsedCris(i - 1).Stand = mclsUsedCris(i).Stand
            mclsUsedCris(i - 1).Stand2 = mclsUsedCris(i).Stand2
            mclsUsedCris(i - 1).Unit = mclsUsedCris(i).Unit

            mclsUsedCris(i - 1).UsedPrice1 = mclsUsedCris(i).UsedPrice1
            mclsUsedCris(i - 1).UsedPrice2 = mclsUsedCris(i).UsedPrice2
            mclsUsedCris(i - 1).UsedPrice3 = mclsUsedCris(i).UsedPrice3
            mclsUsedCris(i - 1).UsedPrice4 = mclsUsedCris(i).UsedPrice4

            mclsUsedCris(i - 1).FUsedPrice1 = mclsUsedCris(i).FUsedPrice1
            mclsUsedCris(i - 1).FUsedPrice2 = mclsUsedCris(i).FUsedPrice2
            mclsUsedCris(i - 1).FUsedPrice3 = mclsUsedCris(i).FUsedPrice3
            mclsUsedCris(i - 1).FUsedPrice4 = mclsUsedCris(i).FUsedPrice4

            mclsUsedCris(i - 1).SUsedPrice1 = mclsUsedCris(i).SUsedPrice1
            mclsUsedCris(i - 1).SUsedPrice2 = mclsUsedCris(i).SUsedPrice2
            mclsUsedCris(i - 1).SUsedPrice3 = mclsUsedCris(i).SUsedPrice3
            mclsUsedCris(i - 1).SUsedPrice4 = mclsUsedCris(i).SUsedPrice4

            mclsUsedCris(i - 1).ZUsedPrice1 = mclsUsedCris(i).ZUsedPrice1
            mclsUsedCris(i - 1).ZUsedPrice2 = mclsUsedCris(i).ZUsedPrice2
            mclsUsedCris(i - 1).ZUsedPrice3 = mclsUsedCris(i).ZUsedPrice3
            mclsUsedCris(i - 1).ZUsedPrice4 = mclsUsedCris(i).ZUsedPrice4

            mclsUsedCris(i - 1).EntPrice1 = mclsUsedCris(i).EntPrice1
            mclsUsedCris(i - 1).EntPrice2 = mclsUsedCris(i).EntPrice2
            mclsUsedCris(i - 1).EntPriceDay = mclsUsedCris(i).EntPriceDay

            mclsUsedCris(i - 1).KUsedPrice1 = mclsUsedCris(i).KUsedPrice1
            mclsUsedCris(i - 1).KUsedPrice2 = mclsUsedCris(i).KUsedPrice2
            mclsUsedCris(i - 1).KUsedPrice3 = mclsUsedCris(i).KUsedPrice3
            mclsUsedCris(i - 1).KUsedPrice4 = mclsUsedCris(i).KUsedPrice4

            mclsUsedCris(i - 1).RoumuHosei = mclsUsedCris(i).RoumuHosei

            mclsUsedCris(i - 1).Outline1 = mclsUsedCris(i).Outline1
            mclsUsedCris(i - 1).Outline2 = mclsUsedCris(i).Outline2
            mclsUsedCris(i - 1).Outline3 = mclsUsedCris(i).Outline3
            mclsUsedCris(i - 1).Outline4 = mclsUsedCris(i).Outline4
            mclsUsedCris(i - 1).Outline5 = mclsUsedCris(i).Outline5
            mclsUsedCris(i - 1).Outline6 = mclsUsedCris(i).Outline6
            mclsUsedCris(i - 1).Outline7 = mclsUsedCris(i).Outline7
            mclsUsedCris(i - 1).Outline8 = mclsUsedCris(i).Outline8

            mclsUsedCris(i - 1).ChangeCode = mclsUsedCris(i).ChangeCode

            mclsUsedCris(i - 1).CriKind = mclsUsedCris(i).CriKind

            mclsUsedCris(i - 1).AreaName1 = mclsUsedCris(i).AreaName1
            mclsUsedCris(i - 1).AreaName2 = mclsUsedCris(i).AreaName2
            mclsUsedCris(i - 1).AreaName3 = mclsUsedCris(i).AreaName3
            mclsUsedCris(i - 1).AreaName4 = mclsUsedCris(i).AreaName4


            mclsUsedCris(i - 1).CheckFactory = mclsUsedCris(i).CheckFactory
            mclsUsedCris(i - 1).CheckProvide = mclsUsedCris(i).CheckProvide
            mclsUsedCris(i - 1).CheckSyobun = mclsUsedCris(i).CheckSyobun
            mclsUsedCris(i - 1).CheckKiki = mclsUsedCris(i).CheckKiki
            mclsUsedCris(i - 1).CheckGenka = mclsUsedCris(i).CheckGenka
            mclsUsedCris(i - 1).CheckGijyutu = mclsUsedCris(i).CheckGijyutu
            mclsUsedCris(i - 1).CheckScrap = mclsUsedCris(i).CheckScrap
            mclsUsedCris(i - 1).CheckKanzai = mclsUsedCris(i).CheckKanzai

            mclsUsedCris(i - 1).NewNowCode = mclsUsedCris(i).NewNowCode
            mclsUsedCris(i - 1).NewCriCode1 = mclsUsedCris(i).NewCriCode1
            mclsUsedCris(i - 1).NewCriCode2 = mclsUsedCris(i).NewCriCode2
        Next i

        ' A position at or beyond the count removes nothing and leaves the count and the array as
        ' they were. Otherwise the count drops by one and ReDim Preserve cuts off the last slot,
        ' whose values now also sit one index lower.
        If lDeletePos < mlUsedCriCount Then
            mlUsedCriCount = mlUsedCriCount - 1
            ' While records remain, the array keeps exactly count elements.
            If mlUsedCriCount > 0 Then
                ReDim Preserve mclsUsedCris(mlUsedCriCount - 1)
            Else
                mlUsedCriCount = 0
                ' When the last record goes, the array is reset to a single new element, like the
                ' one Clear leaves.
                ReDim mclsUsedCris(0)
                mclsUsedCris(0) = New classDataUsedCri
            End If
        End If
    End Sub
	
	'****************************************************************************
	'*  @Property Name    : Replica
	'*
	'*  @Property Type    : Sub
	'*  @Property Access  : WRITE
	'*  @Parameter        : clsReplicaUsedCris(As classDataUsedCris)
	'*  @Return Value     : なし
	'*  @Description      : 現在のインスタンスの内容をcriReplicaの保有
	'*                    : 工種順序定義情報にコピーする
	'*                    : (クラスのコピー)
	'************************************************************************
	Public Sub Replica(ByVal clsReplicaUsedCris As classDataUsedCris)
		' Rebuilds the target from this list: Clear empties it, then for each record the target's
		' Add makes the record with that code current and the target's property setters fill it.
		' Because Add reuses a record whose code already exists, two records here with the same
		' non-empty code end up as one record in the target, holding the later record's values.
		Dim i As Integer
		
		clsReplicaUsedCris.Clear()
		
        ' The loop runs to the count, so the blank element of an empty list is not copied and the
        ' target is left empty.
        For i = 0 To mlUsedCriCount - 1
            ' The target's Add appends unless the code already exists there, and leaves the
            ' target's cursor on the record that the setters below fill.
            clsReplicaUsedCris.Add(mclsUsedCris(i).Code)
            clsReplicaUsedCris.HC = mclsUsedCris(i).HC
            clsReplicaUsedCris.Name = mclsUsedCris(i).Name
            clsReplicaUsedCris.Stand = mclsUsedCris(i).Stand
            clsReplicaUsedCris.Stand2 = mclsUsedCris(i).Stand2
            clsReplicaUsedCris.Unit = mclsUsedCris(i).Unit

            clsReplicaUsedCris.UsedPrice1 = mclsUsedCris(i).UsedPrice1
            clsReplicaUsedCris.UsedPrice2 = mclsUsedCris(i).UsedPrice2
            clsReplicaUsedCris.UsedPrice3 = mclsUsedCris(i).UsedPrice3
            clsReplicaUsedCris.UsedPrice4 = mclsUsedCris(i).UsedPrice4

            clsReplicaUsedCris.FUsedPrice1 = mclsUsedCris(i).FUsedPrice1
            clsReplicaUsedCris.FUsedPrice2 = mclsUsedCris(i).FUsedPrice2
            clsReplicaUsedCris.FUsedPrice3 = mclsUsedCris(i).FUsedPrice3
            clsReplicaUsedCris.FUsedPrice4 = mclsUsedCris(i).FUsedPrice4

            clsReplicaUsedCris.SUsedPrice1 = mclsUsedCris(i).SUsedPrice1
            clsReplicaUsedCris.SUsedPrice2 = mclsUsedCris(i).SUsedPrice2
            clsReplicaUsedCris.SUsedPrice3 = mclsUsedCris(i).SUsedPrice3
            clsReplicaUsedCris.SUsedPrice4 = mclsUsedCris(i).SUsedPrice4

            clsReplicaUsedCris.ZUsedPrice1 = mclsUsedCris(i).ZUsedPrice1
            clsReplicaUsedCris.ZUsedPrice2 = mclsUsedCris(i).ZUsedPrice2
            clsReplicaUsedCris.ZUsedPrice3 = mclsUsedCris(i).ZUsedPrice3
            clsReplicaUsedCris.ZUsedPrice4 = mclsUsedCris(i).ZUsedPrice4

            clsReplicaUsedCris.EntPrice1 = mclsUsedCris(i).EntPrice1
            clsReplicaUsedCris.EntPrice2 = mclsUsedCris(i).EntPrice2
            clsReplicaUsedCris.EntPriceDay = mclsUsedCris(i).EntPriceDay

            clsReplicaUsedCris.KUsedPrice1 = mclsUsedCris(i).KUsedPrice1
            clsReplicaUsedCris.KUsedPrice2 = mclsUsedCris(i).KUsedPrice2
            clsReplicaUsedCris.KUsedPrice3 = mclsUsedCris(i).KUsedPrice3
            clsReplicaUsedCris.KUsedPrice4 = mclsUsedCris(i).KUsedPrice4

            clsReplicaUsedCris.RoumuHosei = mclsUsedCris(i).RoumuHosei

            clsReplicaUsedCris.Outline1 = mclsUsedCris(i).Outline1
            clsReplicaUsedCris.Outline2 = mclsUsedCris(i).Outline2
            clsReplicaUsedCris.Outline3 = mclsUsedCris(i).Outline3
            clsReplicaUsedCris.Outline4 = mclsUsedCris(i).Outline4
            clsReplicaUsedCris.Outline5 = mclsUsedCris(i).Outline5
            clsReplicaUsedCris.Outline6 = mclsUsedCris(i).Outline6
            clsReplicaUsedCris.Outline7 = mclsUsedCris(i).Outline7
            clsReplicaUsedCris.Outline8 = mclsUsedCris(i).Outline8

            clsReplicaUsedCris.ChangeCode = mclsUsedCris(i).ChangeCode

            clsReplicaUsedCris.CriKind = mclsUsedCris(i).CriKind

            clsReplicaUsedCris.AreaName1 = mclsUsedCris(i).AreaName1
            clsReplicaUsedCris.AreaName2 = mclsUsedCris(i).AreaName2
            clsReplicaUsedCris.AreaName3 = mclsUsedCris(i).AreaName3
            clsReplicaUsedCris.AreaName4 = mclsUsedCris(i).AreaName4

            clsReplicaUsedCris.CheckFactory = mclsUsedCris(i).CheckFactory
            clsReplicaUsedCris.CheckProvide = mclsUsedCris(i).CheckProvide
            clsReplicaUsedCris.CheckSyobun = mclsUsedCris(i).CheckSyobun
            clsReplicaUsedCris.CheckKiki = mclsUsedCris(i).CheckKiki
            clsReplicaUsedCris.CheckGenka = mclsUsedCris(i).CheckGenka
            clsReplicaUsedCris.CheckGijyutu = mclsUsedCris(i).CheckGijyutu
            clsReplicaUsedCris.CheckScrap = mclsUsedCris(i).CheckScrap
            clsReplicaUsedCris.CheckKanzai = mclsUsedCris(i).CheckKanzai
        Next i
	End Sub
	
	'****************************************************************************
	'*  @Property Name    : ReplicaCurrent
	'*
	'*  @Property Type    : Sub
	'*  @Property Access  : WRITE
	'*  @Parameter        : clsReplicaUsedCris(As classDataUsedCris)
	'*  @Return Value     : なし
	'*  @Description      : 現在地点のレコードの内容をcriReplicaの保有
	'*                    : 工種順序定義情報の現在のレコードポジション
	'*                    : 資材種別の位置にコピーする
	'*                    : (クラスのコピー)
	'************************************************************************
	Public Sub ReplicaCurrent(ByVal clsReplicaUsedCris As classDataUsedCris)
		' Copies only the record at this object's cursor into the target's current record. An
		' empty target first gets a blank record through Add(), which becomes its current record.
		' Otherwise the target's cursor decides which record is overwritten, and a target cursor
		' off its records makes every assignment a no-op. The source element is indexed directly,
		' without CheckCurrentPosition, so the cursor here must be on a live record.
		If clsReplicaUsedCris.Count = 0 Then
			clsReplicaUsedCris.Add()
		End If
		clsReplicaUsedCris.Code = mclsUsedCris(mlCurrentPos).Code
		clsReplicaUsedCris.HC = mclsUsedCris(mlCurrentPos).HC
		clsReplicaUsedCris.Name = mclsUsedCris(mlCurrentPos).Name
		clsReplicaUsedCris.Stand = mclsUsedCris(mlCurrentPos).Stand
		clsReplicaUsedCris.Stand2 = mclsUsedCris(mlCurrentPos).Stand2
		clsReplicaUsedCris.Unit = mclsUsedCris(mlCurrentPos).Unit
		
		clsReplicaUsedCris.UsedPrice1 = mclsUsedCris(mlCurrentPos).UsedPrice1
		clsReplicaUsedCris.UsedPrice2 = mclsUsedCris(mlCurrentPos).UsedPrice2
		clsReplicaUsedCris.UsedPrice3 = mclsUsedCris(mlCurrentPos).UsedPrice3
		clsReplicaUsedCris.UsedPrice4 = mclsUsedCris(mlCurrentPos).UsedPrice4
		
		clsReplicaUsedCris.FUsedPrice1 = mclsUsedCris(mlCurrentPos).FUsedPrice1
		clsReplicaUsedCris.FUsedPrice2 = mclsUsedCris(mlCurrentPos).FUsedPrice2
		clsReplicaUsedCris.FUsedPrice3 = mclsUsedCris(mlCurrentPos).FUsedPrice3
		clsReplicaUsedCris.FUsedPrice4 = mclsUsedCris(mlCurrentPos).FUsedPrice4
		
		clsReplicaUsedCris.SUsedPrice1 = mclsUsedCris(mlCurrentPos).SUsedPrice1
		clsReplicaUsedCris.SUsedPrice2 = mclsUsedCris(mlCurrentPos).SUsedPrice2
		clsReplicaUsedCris.SUsedPrice3 = mclsUsedCris(mlCurrentPos).SUsedPrice3
		clsReplicaUsedCris.SUsedPrice4 = mclsUsedCris(mlCurrentPos).SUsedPrice4
		
		clsReplicaUsedCris.ZUsedPrice1 = mclsUsedCris(mlCurrentPos).ZUsedPrice1
		clsReplicaUsedCris.ZUsedPrice2 = mclsUsedCris(mlCurrentPos).ZUsedPrice2
		clsReplicaUsedCris.ZUsedPrice3 = mclsUsedCris(mlCurrentPos).ZUsedPrice3
		clsReplicaUsedCris.ZUsedPrice4 = mclsUsedCris(mlCurrentPos).ZUsedPrice4
		
		clsReplicaUsedCris.EntPrice1 = mclsUsedCris(mlCurrentPos).EntPrice1
		clsReplicaUsedCris.EntPrice2 = mclsUsedCris(mlCurrentPos).EntPrice2
		clsReplicaUsedCris.EntPriceDay = mclsUsedCris(mlCurrentPos).EntPriceDay
		
		clsReplicaUsedCris.KUsedPrice1 = mclsUsedCris(mlCurrentPos).KUsedPrice1
		clsReplicaUsedCris.KUsedPrice2 = mclsUsedCris(mlCurrentPos).KUsedPrice2
		clsReplicaUsedCris.KUsedPrice3 = mclsUsedCris(mlCurrentPos).KUsedPrice3
		clsReplicaUsedCris.KUsedPrice4 = mclsUsedCris(mlCurrentPos).KUsedPrice4
		
		clsReplicaUsedCris.RoumuHosei = mclsUsedCris(mlCurrentPos).RoumuHosei
		
		clsReplicaUsedCris.Outline1 = mclsUsedCris(mlCurrentPos).Outline1
		clsReplicaUsedCris.Outline2 = mclsUsedCris(mlCurrentPos).Outline2
		clsReplicaUsedCris.Outline3 = mclsUsedCris(mlCurrentPos).Outline3
		clsReplicaUsedCris.Outline4 = mclsUsedCris(mlCurrentPos).Outline4
		clsReplicaUsedCris.Outline5 = mclsUsedCris(mlCurrentPos).Outline5
		clsReplicaUsedCris.Outline6 = mclsUsedCris(mlCurrentPos).Outline6
		clsReplicaUsedCris.Outline7 = mclsUsedCris(mlCurrentPos).Outline7
		clsReplicaUsedCris.Outline8 = mclsUsedCris(mlCurrentPos).Outline8
		
		clsReplicaUsedCris.ChangeCode = mclsUsedCris(mlCurrentPos).ChangeCode
		
		clsReplicaUsedCris.CriKind = mclsUsedCris(mlCurrentPos).CriKind
		
		clsReplicaUsedCris.AreaName1 = mclsUsedCris(mlCurrentPos).AreaName1
		clsReplicaUsedCris.AreaName2 = mclsUsedCris(mlCurrentPos).AreaName2
		clsReplicaUsedCris.AreaName3 = mclsUsedCris(mlCurrentPos).AreaName3
		clsReplicaUsedCris.AreaName4 = mclsUsedCris(mlCurrentPos).AreaName4
		
		clsReplicaUsedCris.CheckFactory = mclsUsedCris(mlCurrentPos).CheckFactory
		clsReplicaUsedCris.CheckProvide = mclsUsedCris(mlCurrentPos).CheckProvide
		clsReplicaUsedCris.CheckSyobun = mclsUsedCris(mlCurrentPos).CheckSyobun
		clsReplicaUsedCris.CheckKiki = mclsUsedCris(mlCurrentPos).CheckKiki
		clsReplicaUsedCris.CheckGenka = mclsUsedCris(mlCurrentPos).CheckGenka
		clsReplicaUsedCris.CheckGijyutu = mclsUsedCris(mlCurrentPos).CheckGijyutu
		clsReplicaUsedCris.CheckScrap = mclsUsedCris(mlCurrentPos).CheckScrap
		clsReplicaUsedCris.CheckKanzai = mclsUsedCris(mlCurrentPos).CheckKanzai
	End Sub
	
	'****************************************************************************
	'*  @Method Name : RemainPos
	'*  @Parameter   : なし
	'*  @Return      : なし
	'*  @Description :
	'************************************************************************
	Public Sub RemainPos()
		' Saves the cursor in the single bookmark slot so that ResumePos can return to it after
		' searches or moves.
		mlRemainPos = mlCurrentPos
	End Sub
	
	'****************************************************************************
	'*  @Method Name : ResumePos
	'*  @Parameter   : なし
	'*  @Return      : なし
	'*  @Description :
	'************************************************************************
	Public Sub ResumePos()
		' Restores the saved index as is. Records deleted since RemainPos shift later records
		' down, so the restored index can then name a different record or lie past the end, where
		' the properties read defaults.
		mlCurrentPos = mlRemainPos
	End Sub
	
	'****************************************************************************
	'*  @Method Name      : LoadWorkDB
	'*  @Parameter        : clsDb はデータベース操作クラス、
	'*                    : sTableName はテーブル名
	'*  @Return Value     : なし
	'*  @Description      : データベースから収録した一時ワークのレコード集合を
	'*                    : インスタンスに読み込む
	'*  @Remarks          : [ Parameter Name, Description ]
	'************************************************************************
	Friend Sub LoadWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
		' On Error Resume Next covers the whole method. A failed query or a missing column skips
		' only the failing statement, so a row can load with some fields unset, and the DELETE at
		' the end still runs.
		On Error Resume Next
		Dim dt As DataTable
		Dim i As Integer
		
		' The list is emptied first, so the table's rows replace the current records instead of
		' being merged with them.
		Clear()
		
		' The whole table is read at once with SELECT *; only the columns named below are used.
		dt = clsDb.DataTable("SELECT * FROM " & sTableName)
		' A Nothing result or an empty table leaves the list empty after Clear.
		If Not (dt Is Nothing) Then
			If dt.Rows.Count > 0 Then
				For i = 0 To dt.Rows.Count - 1
					' Add makes a record current before the setters run. When a row repeats a
					' non-empty code already loaded, Add returns to that record instead of
					' appending. The later row's values then overwrite the earlier one, and the
					' list ends up shorter than the table.
					Me.Add(ThatsNull(dt.Rows(i).Item("Code")))
					Me.HC = ThatsNullNum(dt.Rows(i).Item("HC"), 0)
					Me.Name = ThatsNull(dt.Rows(i).Item("cName"))
					Me.Stand = ThatsNull(dt.Rows(i).Item("cStand"))
					Me.Stand2 = ""
					Me.Unit = ThatsNull(dt.Rows(i).Item("cUnit"))
					
					Me.UsedPrice1 = ThatsNullNum(dt.Rows(i).Item("UsedPrice1"), 0)
					Me.UsedPrice2 = ThatsNullNum(dt.Rows(i).Item("UsedPrice2"), 0)
					Me.UsedPrice3 = ThatsNullNum(dt.Rows(i).Item("UsedPrice3"), 0)
					Me.UsedPrice4 = ThatsNullNum(dt.Rows(i).Item("UsedPrice4"), 0)
					
					Me.FUsedPrice1 = ThatsNullNum(dt.Rows(i).Item("FUsedPrice1"), 0)
					Me.FUsedPrice2 = ThatsNullNum(dt.Rows(i).Item("FUsedPrice2"), 0)
					Me.FUsedPrice3 = ThatsNullNum(dt.Rows(i).Item("FUsedPrice3"), 0)
					Me.FUsedPrice4 = ThatsNullNum(dt.Rows(i).Item("FUsedPrice4"), 0)
					
					Me.SUsedPrice1 = ThatsNullNum(dt.Rows(i).Item("SUsedPrice1"), 0)
					Me.SUsedPrice2 = ThatsNullNum(dt.Rows(i).Item("SUsedPrice2"), 0)
					Me.SUsedPrice3 = ThatsNullNum(dt.Rows(i).Item("SUsedPrice3"), 0)
					Me.SUsedPrice4 = ThatsNullNum(dt.Rows(i).Item("SUsedPrice4"), 0)
					
					Me.ZUsedPrice1 = ThatsNullNum(dt.Rows(i).Item("ZUsedPrice1"), 0)
					Me.ZUsedPrice2 = ThatsNullNum(dt.Rows(i).Item("ZUsedPrice2"), 0)
					Me.ZUsedPrice3 = ThatsNullNum(dt.Rows(i).Item("ZUsedPrice3"), 0)
					Me.ZUsedPrice4 = ThatsNullNum(dt.Rows(i).Item("ZUsedPrice4"), 0)

					Me.EntPrice1 = ThatsNullNum(dt.Rows(i).Item("EntPrice1"), 0)
					Me.EntPrice2 = ThatsNullNum(dt.Rows(i).Item("EntPrice2"), 0)
					Me.EntPriceDay = ThatsNull(dt.Rows(i).Item("EntPriceDay"))
					
					Me.KUsedPrice1 = ThatsNullNum(dt.Rows(i).Item("KUsedPrice1"), 0)
					Me.KUsedPrice2 = ThatsNullNum(dt.Rows(i).Item("KUsedPrice2"), 0)
					Me.KUsedPrice3 = ThatsNullNum(dt.Rows(i).Item("KUsedPrice3"), 0)
					Me.KUsedPrice4 = ThatsNullNum(dt.Rows(i).Item("KUsedPrice4"), 0)
					
					Me.Outline1 = ThatsNull(dt.Rows(i).Item("Outline1"))
					Me.Outline2 = ThatsNull(dt.Rows(i).Item("Outline2"))
					Me.Outline3 = ThatsNull(dt.Rows(i).Item("Outline3"))
					Me.Outline4 = ThatsNull(dt.Rows(i).Item("Outline4"))
					Me.Outline5 = ThatsNull(dt.Rows(i).Item("Outline5"))
					Me.Outline6 = ThatsNull(dt.Rows(i).Item("Outline6"))
					Me.Outline7 = ThatsNull(dt.Rows(i).Item("Outline7"))
					Me.Outline8 = ThatsNull(dt.Rows(i).Item("Outline8"))
					
					Me.ChangeCode = ThatsNull(dt.Rows(i).Item("ChangeCode"))
                    Me.CriKind = ThatsNullNum(dt.Rows(i).Item("CriKind"), 0)

                    Me.AreaName1 = ThatsNull(dt.Rows(i).Item("地区名1"))
                    Me.AreaName2 = ThatsNull(dt.Rows(i).Item("地区名2"))
                    Me.AreaName3 = ThatsNull(dt.Rows(i).Item("地区名3"))
                    Me.AreaName4 = ThatsNull(dt.Rows(i).Item("地区名4"))

                    ' Flag columns are read as numbers, and only a 1 becomes True; NULL, 0 or any
                    ' other value gives False. The other four flags have no column in this table.
                    Me.CheckFactory = (ThatsNullNum(dt.Rows(i).Item("FactChk"), 0) = 1)
                    Me.CheckProvide = (ThatsNullNum(dt.Rows(i).Item("ProvideChk"), 0) = 1)
                    Me.CheckSyobun = (ThatsNullNum(dt.Rows(i).Item("ZandoChk"), 0) = 1)
                    Me.CheckKiki = (ThatsNullNum(dt.Rows(i).Item("KikiChk"), 0) = 1)

                Next
            End If
        End If
        ' その後、データベースの内容を消去する
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")

        ' By this point the DELETE above has emptied the table, so after a load the rows exist
        ' only in this object until SaveWorkDB writes them back. Any error raised along the way is
        ' cleared here and not passed to the caller.
        If Err.Number <> 0 Then
            Err.Clear() ' 18/10/02 エラー処理追加（テーブル削除時にて）までEdit
        End If

    End Sub
	
	'****************************************************************************
	'*  @Method Name      : SaveWorkDB
	'*  @Parameter        : clsDb はデータベース操作クラス、
	'*                    : sTableName はテーブル名
	'*  @Return           : なし
	'*  @Description      : インスタンスに読み込まれている工種順序定義情報を
	'*                    : データベースの指定したテーブルに保存する
	'*  @Remarks          : [ Parameter Name, Description ]
	'************************************************************************
	Friend Sub SaveWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
		' Replaces the table's rows with the live records. Every row is deleted first, then one
		' row per record is added between AddLoopBegin and AddLoopEnd, each row opened by AddNew,
		' filled by AddData and closed by AddUpdate. Errors are suppressed as in LoadWorkDB and
		' cleared at the end instead of being reported.
		On Error Resume Next
		Dim i As Integer
		
		clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")
		
		clsDb.AddLoopBegin(sTableName)
        ' The loop runs to the count, so an empty list writes no rows and the blank element never
        ' reaches the table.
        For i = 0 To mlUsedCriCount - 1
            clsDb.AddNew(sTableName)
            ' Column names match those LoadWorkDB reads, so a save followed by a load restores the
            ' fields written here.
            clsDb.AddData("Code", mclsUsedCris(i).Code)
            clsDb.AddData("HC", mclsUsedCris(i).HC)
            clsDb.AddData("cName", mclsUsedCris(i).Name)
            clsDb.AddData("cStand", mclsUsedCris(i).Stand)
            clsDb.AddData("cUnit", mclsUsedCris(i).Unit)

            clsDb.AddData("UsedPrice1", mclsUsedCris(i).UsedPrice1)
            clsDb.AddData("UsedPrice2", mclsUsedCris(i).UsedPrice2)
            clsDb.AddData("UsedPrice3", mclsUsedCris(i).UsedPrice3)
            clsDb.AddData("UsedPrice4", mclsUsedCris(i).UsedPrice4)

            clsDb.AddData("FUsedPrice1", mclsUsedCris(i).FUsedPrice1)
            clsDb.AddData("FUsedPrice2", mclsUsedCris(i).FUsedPrice2)
            clsDb.AddData("FUsedPrice3", mclsUsedCris(i).FUsedPrice3)
            clsDb.AddData("FUsedPrice4", mclsUsedCris(i).FUsedPrice4)

            clsDb.AddData("SUsedPrice1", mclsUsedCris(i).SUsedPrice1)
            clsDb.AddData("SUsedPrice2", mclsUsedCris(i).SUsedPrice2)
            clsDb.AddData("SUsedPrice3", mclsUsedCris(i).SUsedPrice3)
            clsDb.AddData("SUsedPrice4", mclsUsedCris(i).SUsedPrice4)

            clsDb.AddData("ZUsedPrice1", mclsUsedCris(i).ZUsedPrice1)
            clsDb.AddData("ZUsedPrice2", mclsUsedCris(i).ZUsedPrice2)
            clsDb.AddData("ZUsedPrice3", mclsUsedCris(i).ZUsedPrice3)
            clsDb.AddData("ZUsedPrice4", mclsUsedCris(i).ZUsedPrice4)

            clsDb.AddData("EntPrice1", mclsUsedCris(i).EntPrice1)
            clsDb.AddData("EntPrice2", mclsUsedCris(i).EntPrice2)
            clsDb.AddData("EntPriceDay", mclsUsedCris(i).EntPriceDay)

            clsDb.AddData("KUsedPrice1", mclsUsedCris(i).KUsedPrice1)
            clsDb.AddData("KUsedPrice2", mclsUsedCris(i).KUsedPrice2)
            clsDb.AddData("KUsedPrice3", mclsUsedCris(i).KUsedPrice3)
            clsDb.AddData("KUsedPrice4", mclsUsedCris(i).KUsedPrice4)

            clsDb.AddData("Outline1", mclsUsedCris(i).Outline1)
            clsDb.AddData("Outline2", mclsUsedCris(i).Outline2)
            clsDb.AddData("Outline3", mclsUsedCris(i).Outline3)
            clsDb.AddData("Outline4", mclsUsedCris(i).Outline4)
            clsDb.AddData("Outline5", mclsUsedCris(i).Outline5)
            clsDb.AddData("Outline6", mclsUsedCris(i).Outline6)
            clsDb.AddData("Outline7", mclsUsedCris(i).Outline7)
            clsDb.AddData("Outline8", mclsUsedCris(i).Outline8)

            clsDb.AddData("ChangeCode", mclsUsedCris(i).ChangeCode)
            clsDb.AddData("CriKind", mclsUsedCris(i).CriKind)

            clsDb.AddData("地区名1", mclsUsedCris(i).AreaName1)
            clsDb.AddData("地区名2", mclsUsedCris(i).AreaName2)
            clsDb.AddData("地区名3", mclsUsedCris(i).AreaName3)
            clsDb.AddData("地区名4", mclsUsedCris(i).AreaName4)

            ' Flags are stored as 1 or 0, matching the "= 1" test in LoadWorkDB.
            clsDb.AddData("FactChk", IIf(mclsUsedCris(i).CheckFactory, 1, 0))
            clsDb.AddData("ProvideChk", IIf(mclsUsedCris(i).CheckProvide, 1, 0))
            clsDb.AddData("ZandoChk", IIf(mclsUsedCris(i).CheckSyobun, 1, 0))
            clsDb.AddData("KikiChk", IIf(mclsUsedCris(i).CheckKiki, 1, 0))

            clsDb.AddUpdate()

        Next
        clsDb.AddLoopEnd()
        If Err.Number <> 0 Then
            Err.Clear() ' 18/10/02 エラー処理追加（テーブル削除時にて）までEdit
        End If

    End Sub
	
	'****************************************************************************
	'*  @Method Name : Sort
	'*  @Parameter   : なし
	'*  @Return      : なし
	'*  @Description : 保有レコードを資材コードの順で並べなおす
	'*               :
	'************************************************************************
	Public Sub Sort()
		Dim i As Integer
		Dim j As Integer
		
		' Bubble sort on Code in ascending string order. Each pass carries the largest remaining
		' code to the end, so pass i stops i places early. Records swap only when strictly
		' smaller, so equal codes keep their relative order. Example: for [C, A, B], pass 0 swaps
		' A and C, then B and C, giving [A, B, C]; the later passes find nothing to swap.
		For i = 0 To mlUsedCriCount - 1
			For j = 1 To mlUsedCriCount - 1 - i
                If mclsUsedCris(j).Code < mclsUsedCris(j - 1).Code Then
                    SortSwap(j, j - 1)
                End If
            Next j
        Next i

        ' Cursor, bookmark and NoMatch are reset because any index saved before the sort may now
        ' point at a different record.
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
    End Sub
	
	'****************************************************************************
	'* @Method name   : SortSwap
	'* @Parameter     : lSwapPos1/入れ替える要素１のインデックス
	'*                 : lSwapPos2/入れ替える要素２のインデックス
	'* @Return        : なし
	'*                :
	'* @Description   : 指定された要素インデックスの
	'*                :  工種順序定義情報を入れ替える(Sort用)
	'*                :
	'****************************************************************************
	Private Sub SortSwap(ByVal lSwapPos1 As Integer, ByVal lSwapPos2 As Integer)
		' Exchanges the two array elements whole, so all fields of both records move together.
		Dim tmpCri As classDataUsedCri
		
		tmpCri = mclsUsedCris(lSwapPos1)
		mclsUsedCris(lSwapPos1) = mclsUsedCris(lSwapPos2)
		mclsUsedCris(lSwapPos2) = tmpCri
	End Sub
	
	'****************************************************************************
	'*  @Method Name : CheckCurrentPosition
	'*  @Parameter   : なし
	'*  @Return      : Boolean
	'*                True  - 現在位置が有効
	'*                False - 現在位置が無効
	'*  @Description : 現在位置の有効性を検査する
	'************************************************************************
	Private Function CheckCurrentPosition() As Boolean
		' A cursor is valid when there is at least one record and 0 <= cursor < count. Example:
		' with 3 records, cursors 0 to 2 pass and -1 or 3 fail. With no records every cursor
		' fails, which keeps the property accessors away from the blank element.
		Dim bValid As Boolean
		
		bValid = True
		
		If mlUsedCriCount = 0 Then
			bValid = False
		ElseIf mlCurrentPos < 0 Or mlCurrentPos >= mlUsedCriCount Then 
			bValid = False
		End If
		
		Return bValid
	End Function
	
	'****************************************************************************
	'*  @Method Name      : SaveFile
	'*  @Parameter        : void
	'*  @Return Value     : なし
	'*  @Since            : 2002.8.7
	'*  @Description      : 保有データをCSV形式のファイルに出
	'*               : 力する(削除する必要ある）
	'************************************************************************
	Public Sub SaveFile()
		' Writes all records to a fixed file name on the desktop and replaces any file already
		' there. Values are joined with commas, text values through CsvField, which quotes one
		' holding a comma, a quote or a line break; every line, the header included, ends with a
		' trailing comma.
		Dim SaveFilePath As String
		Dim buffer As String
		Dim i As Integer
		
        ' The desktop folder is looked up on each call and the file name never changes; AddYenMark
        ' is applied to the folder before the name is appended.
        SaveFilePath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        SaveFilePath = AddYenMark(SaveFilePath) & "clsUsedCri.csv"
        buffer = ""

        ' 項目名
        buffer = ""
        buffer = buffer & "Code" & ","
        buffer = buffer & "HC" & ","
        buffer = buffer & "Name" & ","
        buffer = buffer & "Stand" & ","
        buffer = buffer & "Stand2" & ","
        buffer = buffer & "Unit" & ","
        buffer = buffer & "UsedPrice1" & ","
        buffer = buffer & "UsedPrice2" & ","
        buffer = buffer & "UsedPrice3" & ","
        buffer = buffer & "UsedPrice4" & ","
        buffer = buffer & "FUsedPrice1" & ","
        buffer = buffer & "FUsedPrice2" & ","
        buffer = buffer & "FUsedPrice3" & ","
        buffer = buffer & "FUsedPrice4" & ","
        buffer = buffer & "SUsedPrice1" & ","
        buffer = buffer & "SUsedPrice2" & ","
        buffer = buffer & "SUsedPrice3" & ","
        buffer = buffer & "SUsedPrice4" & ","
        buffer = buffer & "ZUsedPrice1" & ","
        buffer = buffer & "ZUsedPrice2" & ","
        buffer = buffer & "ZUsedPrice3" & ","
        buffer = buffer & "ZUsedPrice4" & ","
        buffer = buffer & "EntPrice1" & ","
        buffer = buffer & "EntPrice2" & ","
        buffer = buffer & "EntPriceDay" & ","
        buffer = buffer & "KUsedPrice1" & ","
        buffer = buffer & "KUsedPrice2" & ","
        buffer = buffer & "KUsedPrice3" & ","
        buffer = buffer & "KUsedPrice4" & ","
        buffer = buffer & "RoumuHosei" & ","
        buffer = buffer & "Outline1" & ","
        buffer = buffer & "Outline2" & ","
        buffer = buffer & "Outline3" & ","
        buffer = buffer & "Outline4" & ","
        buffer = buffer & "Outline5" & ","
        buffer = buffer & "Outline6" & ","
        buffer = buffer & "Outline7" & ","
        buffer = buffer & "Outline8" & ","
        buffer = buffer & "ChangeCode" & ","
        buffer = buffer & "CriKind" & ","
        buffer = buffer & "AreaName1" & ","
        buffer = buffer & "AreaName2" & ","
        buffer = buffer & "AreaName3" & ","
        buffer = buffer & "AreaName4" & ","
        buffer = buffer & "CheckFactory" & ","
        buffer = buffer & "CheckProvide" & ","
        buffer = buffer & "CheckSyobun" & ","
        buffer = buffer & "CheckKiki" & ","
        buffer = buffer & "CheckGenka" & ","
        buffer = buffer & "CheckGijyutu" & ","
        buffer = buffer & "CheckScrap" & ","
        buffer = buffer & "CheckKanzai" & ","
        ' Each line ends with vbCrLf after its trailing comma.
        buffer = buffer & vbCrLf

        ' Append False makes this header the start of the file; each record line below is appended
        ' with a separate write call, one per record.
        My.Computer.FileSystem.WriteAllText(SaveFilePath, buffer, False)

        ' データ部
        For i = 0 To mlUsedCriCount - 1
            ' buffer is reset for each record, so each write appends exactly one line.
            buffer = ""
            buffer = buffer & CsvField(mclsUsedCris(i).Code) & ","
            ' Numbers and flags are joined with & and so use the default string conversion. That
            ' conversion follows the current culture for decimal values and writes flags as True
            ' or False rather than 1 or 0.
            buffer = buffer & mclsUsedCris(i).HC & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Name) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Stand) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Stand2) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Unit) & ","
            buffer = buffer & mclsUsedCris(i).UsedPrice1 & ","
            buffer = buffer & mclsUsedCris(i).UsedPrice2 & ","
            buffer = buffer & mclsUsedCris(i).UsedPrice3 & ","
            buffer = buffer & mclsUsedCris(i).UsedPrice4 & ","
            buffer = buffer & mclsUsedCris(i).FUsedPrice1 & ","
            buffer = buffer & mclsUsedCris(i).FUsedPrice2 & ","
            buffer = buffer & mclsUsedCris(i).FUsedPrice3 & ","
            buffer = buffer & mclsUsedCris(i).FUsedPrice4 & ","
            buffer = buffer & mclsUsedCris(i).SUsedPrice1 & ","
            buffer = buffer & mclsUsedCris(i).SUsedPrice2 & ","
            buffer = buffer & mclsUsedCris(i).SUsedPrice3 & ","
            buffer = buffer & mclsUsedCris(i).SUsedPrice4 & ","
            buffer = buffer & mclsUsedCris(i).ZUsedPrice1 & ","
            buffer = buffer & mclsUsedCris(i).ZUsedPrice2 & ","
            buffer = buffer & mclsUsedCris(i).ZUsedPrice3 & ","
            buffer = buffer & mclsUsedCris(i).ZUsedPrice4 & ","
            buffer = buffer & mclsUsedCris(i).EntPrice1 & ","
            buffer = buffer & mclsUsedCris(i).EntPrice2 & ","
            buffer = buffer & CsvField(mclsUsedCris(i).EntPriceDay) & ","
            buffer = buffer & mclsUsedCris(i).KUsedPrice1 & ","
            buffer = buffer & mclsUsedCris(i).KUsedPrice2 & ","
            buffer = buffer & mclsUsedCris(i).KUsedPrice3 & ","
            buffer = buffer & mclsUsedCris(i).KUsedPrice4 & ","
            buffer = buffer & CsvField(mclsUsedCris(i).RoumuHosei) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Outline1) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Outline2) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Outline3) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Outline4) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Outline5) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Outline6) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Outline7) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).Outline8) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).ChangeCode) & ","
            buffer = buffer & mclsUsedCris(i).CriKind & ","
            buffer = buffer & CsvField(mclsUsedCris(i).AreaName1) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).AreaName2) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).AreaName3) & ","
            buffer = buffer & CsvField(mclsUsedCris(i).AreaName4) & ","
            buffer = buffer & mclsUsedCris(i).CheckFactory & ","
            buffer = buffer & mclsUsedCris(i).CheckProvide & ","
            buffer = buffer & mclsUsedCris(i).CheckSyobun & ","
            buffer = buffer & mclsUsedCris(i).CheckKiki & ","
            buffer = buffer & mclsUsedCris(i).CheckGenka & ","
            buffer = buffer & mclsUsedCris(i).CheckGijyutu & ","
            buffer = buffer & mclsUsedCris(i).CheckScrap & ","
            buffer = buffer & mclsUsedCris(i).CheckKanzai & ","
            buffer = buffer & vbCrLf

            My.Computer.FileSystem.WriteAllText(SaveFilePath, buffer, True)


        Next
    End Sub
	
	'****************************************************************************
	'*  @Method Name  : Init
	'*  @Parameter    : 初期化工種順序定義情報インデックスを表す値
	'*  @Return Value : void
	'*  @Since        : 2002.7.5
	'*  @Description  : インスタンスの現在の値の初期化をする
	'*  @Remarks      : [非公開(Private)]
	'************************************************************************
	Private Sub Init(ByVal nInitIndex As Integer)
		' Resets every field it names on one element to empty text, 0 or False. Clear calls it for
		' the blank element at index 0.
		mclsUsedCris(nInitIndex).Code = ""
		mclsUsedCris(nInitIndex).HC = 0
		mclsUsedCris(nInitIndex).Name = ""
		mclsUsedCris(nInitIndex).Stand = ""
		mclsUsedCris(nInitIndex).Stand2 = ""
		mclsUsedCris(nInitIndex).Unit = ""
		
		mclsUsedCris(nInitIndex).UsedPrice1 = 0
		mclsUsedCris(nInitIndex).UsedPrice2 = 0
		mclsUsedCris(nInitIndex).UsedPrice3 = 0
		mclsUsedCris(nInitIndex).UsedPrice4 = 0
		
		mclsUsedCris(nInitIndex).FUsedPrice1 = 0
		mclsUsedCris(nInitIndex).FUsedPrice2 = 0
		mclsUsedCris(nInitIndex).FUsedPrice3 = 0
		mclsUsedCris(nInitIndex).FUsedPrice4 = 0
		
		mclsUsedCris(nInitIndex).SUsedPrice1 = 0
		mclsUsedCris(nInitIndex).SUsedPrice2 = 0
		mclsUsedCris(nInitIndex).SUsedPrice3 = 0
		mclsUsedCris(nInitIndex).SUsedPrice4 = 0
		
		mclsUsedCris(nInitIndex).ZUsedPrice1 = 0
		mclsUsedCris(nInitIndex).ZUsedPrice2 = 0
		mclsUsedCris(nInitIndex).ZUsedPrice3 = 0
        mclsUsedCris(nInitIndex).ZUsedPrice4 = 0

        mclsUsedCris(nInitIndex).EntPrice1 = 0
        mclsUsedCris(nInitIndex).EntPrice2 = 0
        mclsUsedCris(nInitIndex).EntPriceDay = ""

        mclsUsedCris(nInitIndex).KUsedPrice1 = 0
        mclsUsedCris(nInitIndex).KUsedPrice2 = 0
        mclsUsedCris(nInitIndex).KUsedPrice3 = 0
        mclsUsedCris(nInitIndex).KUsedPrice4 = 0
        mclsUsedCris(nInitIndex).RoumuHosei = ""

        mclsUsedCris(nInitIndex).Outline1 = ""
        mclsUsedCris(nInitIndex).Outline2 = ""
        mclsUsedCris(nInitIndex).Outline3 = ""
        mclsUsedCris(nInitIndex).Outline4 = ""
        mclsUsedCris(nInitIndex).Outline5 = ""
        mclsUsedCris(nInitIndex).Outline6 = ""
        mclsUsedCris(nInitIndex).Outline7 = ""
        mclsUsedCris(nInitIndex).Outline8 = ""

        mclsUsedCris(nInitIndex).ChangeCode = ""

        mclsUsedCris(nInitIndex).CriKind = 0
        mclsUsedCris(nInitIndex).AreaName1 = ""
        mclsUsedCris(nInitIndex).AreaName2 = ""
        mclsUsedCris(nInitIndex).AreaName3 = ""
        mclsUsedCris(nInitIndex).AreaName4 = ""

        mclsUsedCris(nInitIndex).CheckFactory = False
        mclsUsedCris(nInitIndex).CheckProvide = False
        mclsUsedCris(nInitIndex).CheckSyobun = False
        mclsUsedCris(nInitIndex).CheckKiki = False
        mclsUsedCris(nInitIndex).CheckGenka = False
        mclsUsedCris(nInitIndex).CheckGijyutu = False
        mclsUsedCris(nInitIndex).CheckScrap = False
        mclsUsedCris(nInitIndex).CheckKanzai = False

    End Sub

    ''' <summary>
    ''' Copies the field named sSourceField into the field named sTargetField on every element,
    ''' through the record's GetData and SetData, with no error handling here. Like CopyPrice it
    ''' runs over the array length, so on an empty list it also reaches the blank element.
    ''' </summary>
    Public Sub CopyField(ByVal sSourceField As String, ByVal sTargetField As String)
        Dim lIndex As Integer

        For lIndex = 0 To mclsUsedCris.Length - 1
            mclsUsedCris(lIndex).SetData(sTargetField, mclsUsedCris(lIndex).GetData(sSourceField))
        Next lIndex
    End Sub
    ''' <summary>
    ''' Builds a new table with MakeDataTable's schema and adds one row per live record in list
    ''' order. Because Code is the table's primary key, two records with the same Code make Rows.Add
    ''' fail, and a text value longer than its column's MaxLength is rejected when assigned. Stand2,
    ''' NewNowCode, NewCriCode1 and NewCriCode2 have no column and are left out.
    ''' </summary>
    Public Function GetDataTable() As DataTable
        Dim dt As DataTable
        Dim dr As DataRow
        Dim i As Integer

        dt = MakeDataTable()
        ' The loop runs to the count, so an empty list yields an empty table that still has the
        ' full schema.
        For i = 0 To mlUsedCriCount - 1
            dr = dt.NewRow()
            dr("Code") = mclsUsedCris(i).Code
            dr("HC") = mclsUsedCris(i).HC
            dr("cName") = mclsUsedCris(i).Name
            dr("cStand") = mclsUsedCris(i).Stand
            dr("cUnit") = mclsUsedCris(i).Unit

            dr("UsedPrice1") = mclsUsedCris(i).UsedPrice1
            dr("UsedPrice2") = mclsUsedCris(i).UsedPrice2
            dr("UsedPrice3") = mclsUsedCris(i).UsedPrice3
            dr("UsedPrice4") = mclsUsedCris(i).UsedPrice4

            dr("FUsedPrice1") = mclsUsedCris(i).FUsedPrice1
            dr("FUsedPrice2") = mclsUsedCris(i).FUsedPrice2
            dr("FUsedPrice3") = mclsUsedCris(i).FUsedPrice3
            dr("FUsedPrice4") = mclsUsedCris(i).FUsedPrice4

            dr("SUsedPrice1") = mclsUsedCris(i).SUsedPrice1
            dr("SUsedPrice2") = mclsUsedCris(i).SUsedPrice2
            dr("SUsedPrice3") = mclsUsedCris(i).SUsedPrice3
            dr("SUsedPrice4") = mclsUsedCris(i).SUsedPrice4

            dr("ZUsedPrice1") = mclsUsedCris(i).ZUsedPrice1
            dr("ZUsedPrice2") = mclsUsedCris(i).ZUsedPrice2
            dr("ZUsedPrice3") = mclsUsedCris(i).ZUsedPrice3
            dr("ZUsedPrice4") = mclsUsedCris(i).ZUsedPrice4

            dr("EntPrice1") = mclsUsedCris(i).EntPrice1
            dr("EntPrice2") = mclsUsedCris(i).EntPrice2
            dr("EntPriceDay") = mclsUsedCris(i).EntPriceDay

            dr("KUsedPrice1") = mclsUsedCris(i).KUsedPrice1
            dr("KUsedPrice2") = mclsUsedCris(i).KUsedPrice2
            dr("KUsedPrice3") = mclsUsedCris(i).KUsedPrice3
            dr("KUsedPrice4") = mclsUsedCris(i).KUsedPrice4

            dr("RoumuHosei") = mclsUsedCris(i).RoumuHosei

            dr("Outline1") = mclsUsedCris(i).Outline1
            dr("Outline2") = mclsUsedCris(i).Outline2
            dr("Outline3") = mclsUsedCris(i).Outline3
            dr("Outline4") = mclsUsedCris(i).Outline4
            dr("Outline5") = mclsUsedCris(i).Outline5
            dr("Outline6") = mclsUsedCris(i).Outline6
            dr("Outline7") = mclsUsedCris(i).Outline7
            dr("Outline8") = mclsUsedCris(i).Outline8

            dr("ChangeCode") = mclsUsedCris(i).ChangeCode

            dr("CriKind") = mclsUsedCris(i).CriKind

            dr("地区名1") = mclsUsedCris(i).AreaName1
            dr("地区名2") = mclsUsedCris(i).AreaName2
            dr("地区名3") = mclsUsedCris(i).AreaName3
            dr("地区名4") = mclsUsedCris(i).AreaName4

            ' The flags are Boolean but their columns are Int32, so the DataRow converts them on
            ' assignment; LetDataTable reads them back with an "= 1" test.
            dr("FactChk") = mclsUsedCris(i).CheckFactory
            dr("ProvideChk") = mclsUsedCris(i).CheckProvide
            dr("ZandoChk") = mclsUsedCris(i).CheckSyobun
            dr("KikiChk") = mclsUsedCris(i).CheckKiki
            dr("CheckGenka") = mclsUsedCris(i).CheckGenka
            dr("CheckGijyutu") = mclsUsedCris(i).CheckGijyutu
            dr("CheckScrap") = mclsUsedCris(i).CheckScrap
            dr("CheckKanzai") = mclsUsedCris(i).CheckKanzai

            dt.Rows.Add(dr)
        Next
        GetDataTable = dt


    End Function
    Public Sub LetDataTable(ByVal dt As DataTable)
        Dim i As Integer

        ' Makes the list an image of dt: the record count is first brought to dt.Rows.Count, then
        ' row i is written straight into element i. Records are matched by position, not by code.
        ' Example: with 5 records and a 3-row table, the Else branch deletes indexes 4 and 3, and
        ' rows 0 to 2 then overwrite elements 0 to 2.
        If dt.Rows.Count > mlUsedCriCount Then
            For i = 1 To (dt.Rows.Count - mlUsedCriCount)

                ' Add() with no code never searches, so each call appends one blank record and
                ' moves the cursor onto it.
                Me.Add()
            Next i
        Else
            For i = 1 To (mlUsedCriCount - dt.Rows.Count)
                ' Each Delete removes the last record, so the list shrinks to the row count
                ' wherever the current position is.
                Me.Delete(mlUsedCriCount - 1)
            Next i
        End If

        ' With zero rows, the resize above has already removed every record and left only the
        ' blank element, so nothing is copied.
        If Not (dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    ' Values go into the elements directly rather than through the cursor
                    ' properties. The cursor therefore stays where the resize left it, and Code
                    ' values are not checked for duplicates.
                    mclsUsedCris(i).Code = ThatsNull(dt.Rows(i).Item("Code"))
                    mclsUsedCris(i).HC = ThatsNullNum(dt.Rows(i).Item("HC"), 0)
                    mclsUsedCris(i).Name = ThatsNull(dt.Rows(i).Item("cName"))
                    mclsUsedCris(i).Stand = ThatsNull(dt.Rows(i).Item("cStand"))
                    mclsUsedCris(i).Stand2 = ""
                    mclsUsedCris(i).Unit = ThatsNull(dt.Rows(i).Item("cUnit"))

                    mclsUsedCris(i).UsedPrice1 = ThatsNullNum(dt.Rows(i).Item("UsedPrice1"), 0)
                    mclsUsedCris(i).UsedPrice2 = ThatsNullNum(dt.Rows(i).Item("UsedPrice2"), 0)
                    mclsUsedCris(i).UsedPrice3 = ThatsNullNum(dt.Rows(i).Item("UsedPrice3"), 0)
                    mclsUsedCris(i).UsedPrice4 = ThatsNullNum(dt.Rows(i).Item("UsedPrice4"), 0)

                    mclsUsedCris(i).FUsedPrice1 = ThatsNullNum(dt.Rows(i).Item("FUsedPrice1"), 0)
                    mclsUsedCris(i).FUsedPrice2 = ThatsNullNum(dt.Rows(i).Item("FUsedPrice2"), 0)
                    mclsUsedCris(i).FUsedPrice3 = ThatsNullNum(dt.Rows(i).Item("FUsedPrice3"), 0)
                    mclsUsedCris(i).FUsedPrice4 = ThatsNullNum(dt.Rows(i).Item("FUsedPrice4"), 0)

                    mclsUsedCris(i).SUsedPrice1 = ThatsNullNum(dt.Rows(i).Item("SUsedPrice1"), 0)
                    mclsUsedCris(i).SUsedPrice2 = ThatsNullNum(dt.Rows(i).Item("SUsedPrice2"), 0)
                    mclsUsedCris(i).SUsedPrice3 = ThatsNullNum(dt.Rows(i).Item("SUsedPrice3"), 0)
                    mclsUsedCris(i).SUsedPrice4 = ThatsNullNum(dt.Rows(i).Item("SUsedPrice4"), 0)

                    mclsUsedCris(i).ZUsedPrice1 = ThatsNullNum(dt.Rows(i).Item("ZUsedPrice1"), 0)
                    mclsUsedCris(i).ZUsedPrice2 = ThatsNullNum(dt.Rows(i).Item("ZUsedPrice2"), 0)
                    mclsUsedCris(i).ZUsedPrice3 = ThatsNullNum(dt.Rows(i).Item("ZUsedPrice3"), 0)
                    mclsUsedCris(i).ZUsedPrice4 = ThatsNullNum(dt.Rows(i).Item("ZUsedPrice4"), 0)

                    mclsUsedCris(i).EntPrice1 = ThatsNullNum(dt.Rows(i).Item("EntPrice1"), 0)
                    mclsUsedCris(i).EntPrice2 = ThatsNullNum(dt.Rows(i).Item("EntPrice2"), 0)
                    mclsUsedCris(i).EntPriceDay = ThatsNull(dt.Rows(i).Item("EntPriceDay"))

                    mclsUsedCris(i).KUsedPrice1 = ThatsNullNum(dt.Rows(i).Item("KUsedPrice1"), 0)
                    mclsUsedCris(i).KUsedPrice2 = ThatsNullNum(dt.Rows(i).Item("KUsedPrice2"), 0)
                    mclsUsedCris(i).KUsedPrice3 = ThatsNullNum(dt.Rows(i).Item("KUsedPrice3"), 0)
                    mclsUsedCris(i).KUsedPrice4 = ThatsNullNum(dt.Rows(i).Item("KUsedPrice4"), 0)
                    mclsUsedCris(i).RoumuHosei = ThatsNull(dt.Rows(i).Item("RoumuHosei"))

                    mclsUsedCris(i).Outline1 = ThatsNull(dt.Rows(i).Item("Outline1"))
                    mclsUsedCris(i).Outline2 = ThatsNull(dt.Rows(i).Item("Outline2"))
                    mclsUsedCris(i).Outline3 = ThatsNull(dt.Rows(i).Item("Outline3"))
                    mclsUsedCris(i).Outline4 = ThatsNull(dt.Rows(i).Item("Outline4"))
                    mclsUsedCris(i).Outline5 = ThatsNull(dt.Rows(i).Item("Outline5"))
                    mclsUsedCris(i).Outline6 = ThatsNull(dt.Rows(i).Item("Outline6"))
                    mclsUsedCris(i).Outline7 = ThatsNull(dt.Rows(i).Item("Outline7"))
                    mclsUsedCris(i).Outline8 = ThatsNull(dt.Rows(i).Item("Outline8"))

                    mclsUsedCris(i).ChangeCode = ThatsNull(dt.Rows(i).Item("ChangeCode"))
                    mclsUsedCris(i).CriKind = ThatsNullNum(dt.Rows(i).Item("CriKind"), 0)

                    mclsUsedCris(i).AreaName1 = ThatsNull(dt.Rows(i).Item("地区名1"))
                    mclsUsedCris(i).AreaName2 = ThatsNull(dt.Rows(i).Item("地区名2"))
                    mclsUsedCris(i).AreaName3 = ThatsNull(dt.Rows(i).Item("地区名3"))
                    mclsUsedCris(i).AreaName4 = ThatsNull(dt.Rows(i).Item("地区名4"))

                    ' As in LoadWorkDB, only a stored 1 becomes True, but this path reads all
                    ' eight flags, the last four from columns named after their properties.
                    mclsUsedCris(i).CheckFactory = (ThatsNullNum(dt.Rows(i).Item("FactChk"), 0) = 1)
                    mclsUsedCris(i).CheckProvide = (ThatsNullNum(dt.Rows(i).Item("ProvideChk"), 0) = 1)
                    mclsUsedCris(i).CheckSyobun = (ThatsNullNum(dt.Rows(i).Item("ZandoChk"), 0) = 1)
                    mclsUsedCris(i).CheckKiki = (ThatsNullNum(dt.Rows(i).Item("KikiChk"), 0) = 1)
                    mclsUsedCris(i).CheckGenka = (ThatsNullNum(dt.Rows(i).Item("CheckGenka"), 0) = 1)
                    mclsUsedCris(i).CheckGijyutu = (ThatsNullNum(dt.Rows(i).Item("CheckGijyutu"), 0) = 1)
                    mclsUsedCris(i).CheckScrap = (ThatsNullNum(dt.Rows(i).Item("CheckScrap"), 0) = 1)
                    mclsUsedCris(i).CheckKanzai = (ThatsNullNum(dt.Rows(i).Item("CheckKanzai"), 0) = 1)


                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Defines the schema used by GetDataTable: text columns with MaxLength limits, prices and HC
    ''' as Double, and flags and CriKind as Int32. Column names follow the work table (cName,
    ''' cStand, cUnit, 地区名1 to 地区名4, FactChk, ProvideChk, ZandoChk, KikiChk) rather than the
    ''' property names.
    ''' </summary>
    Private Function MakeDataTable() As DataTable
        Dim dt As DataTable
        Dim dc As DataColumn

        dt = New DataTable("UsedEntry")

        ' 必要な１つ目の列
        dc = dt.Columns.Add("Code", Type.GetType("System.String"))
        ' MaxLength is enforced when a value is assigned to a row, so a Code over 200 characters
        ' makes GetDataTable fail.
        dc.MaxLength = 200

        dc = dt.Columns.Add("HC", Type.GetType("System.Double"))

        dc = dt.Columns.Add("cName", Type.GetType("System.String"))
        dc.MaxLength = 255

        dc = dt.Columns.Add("cStand", Type.GetType("System.String"))
        dc.MaxLength = 255

        dc = dt.Columns.Add("cUnit", Type.GetType("System.String"))
        ' cUnit allows only 12 characters, the shortest limit in the table.
        dc.MaxLength = 12


        dc = dt.Columns.Add("UsedPrice1", Type.GetType("System.Double"))
        dc = dt.Columns.Add("UsedPrice2", Type.GetType("System.Double"))
        dc = dt.Columns.Add("UsedPrice3", Type.GetType("System.Double"))
        dc = dt.Columns.Add("UsedPrice4", Type.GetType("System.Double"))

        dc = dt.Columns.Add("FUsedPrice1", Type.GetType("System.Double"))
        dc = dt.Columns.Add("FUsedPrice2", Type.GetType("System.Double"))
        dc = dt.Columns.Add("FUsedPrice3", Type.GetType("System.Double"))
        dc = dt.Columns.Add("FUsedPrice4", Type.GetType("System.Double"))


        dc = dt.Columns.Add("SUsedPrice1", Type.GetType("System.Double"))
        dc = dt.Columns.Add("SUsedPrice2", Type.GetType("System.Double"))
        dc = dt.Columns.Add("SUsedPrice3", Type.GetType("System.Double"))
        dc = dt.Columns.Add("SUsedPrice4", Type.GetType("System.Double"))


        dc = dt.Columns.Add("ZUsedPrice1", Type.GetType("System.Double"))
        dc = dt.Columns.Add("ZUsedPrice2", Type.GetType("System.Double"))
        dc = dt.Columns.Add("ZUsedPrice3", Type.GetType("System.Double"))
        dc = dt.Columns.Add("ZUsedPrice4", Type.GetType("System.Double"))

        dc = dt.Columns.Add("EntPrice1", Type.GetType("System.Double"))
        dc = dt.Columns.Add("EntPrice2", Type.GetType("System.Double"))
        dc = dt.Columns.Add("EntPriceDay", Type.GetType("System.String"))
        dc.MaxLength = 10


        ' These columns are named OutLine1 to OutLine8 with a capital L, while GetDataTable and
        ' LetDataTable address them as Outline1 to Outline8. DataTable looks up column names
        ' case-insensitively when no exact match exists, so both spellings reach the same columns.
        dc = dt.Columns.Add("OutLine1", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("OutLine2", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("OutLine3", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("OutLine4", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("OutLine5", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("OutLine6", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("OutLine7", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("OutLine8", Type.GetType("System.String"))
        dc.MaxLength = 255

        dc = dt.Columns.Add("FactChk", Type.GetType("System.Int32"))
        dc = dt.Columns.Add("ProvideChk", Type.GetType("System.Int32"))
        dc = dt.Columns.Add("ZandoChk", Type.GetType("System.Int32"))

        dc = dt.Columns.Add("ChangeCode", Type.GetType("System.String"))
        dc.MaxLength = 15


        dc = dt.Columns.Add("CriKind", Type.GetType("System.Int32"))
        dc = dt.Columns.Add("地区名1", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("地区名2", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("地区名3", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("地区名4", Type.GetType("System.String"))
        dc.MaxLength = 255
        dc = dt.Columns.Add("KUsedPrice1", Type.GetType("System.Double"))
        dc = dt.Columns.Add("KUsedPrice2", Type.GetType("System.Double"))
        dc = dt.Columns.Add("KUsedPrice3", Type.GetType("System.Double"))
        dc = dt.Columns.Add("KUsedPrice4", Type.GetType("System.Double"))
        dc = dt.Columns.Add("KikiChk", Type.GetType("System.Int32"))
        dc = dt.Columns.Add("RoumuHosei", Type.GetType("System.String"))
        dc.MaxLength = 255

        dc = dt.Columns.Add("CheckGenka", Type.GetType("System.Int32"))
        dc = dt.Columns.Add("CheckGijyutu", Type.GetType("System.Int32"))
        dc = dt.Columns.Add("CheckScrap", Type.GetType("System.Int32"))
        dc = dt.Columns.Add("CheckKanzai", Type.GetType("System.Int32"))

        ' キーは資材とする
        Dim keys(1) As DataColumn
        ' Only the first slot of keys is assigned, with the Code column. DataTable stops reading a
        ' primary-key array at its first empty slot, so the key is Code alone and the table
        ' rejects duplicate codes.
        keys(0) = dt.Columns("Code")
        dt.PrimaryKey = keys


        MakeDataTable = dt
    End Function
End Class
