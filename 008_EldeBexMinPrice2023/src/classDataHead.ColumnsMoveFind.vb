' Exposes the row at the shared cursor mlCurrentPos in the DataTable dtHead as typed properties,
' and supplies the cursor movement, search, append and clear operations that set that cursor.
' Every column property checks CheckCurrentPosition before touching the row and falls back to a
' default when it returns False, as GetData also does; SetData writes without that check. Add,
' MoveFirst, MoveLast and the FindFirst searches that start at position 0 cooperate through
' bNeedSort: Add sets it, and the others call Sort when it is set, before they use row positions.
' Each Find method moves the cursor only on a hit and records the outcome in mbNoMatch, and each
' FindNext variant resumes one row past the current cursor. Option Strict Off lets the numeric and
' Boolean accessors and the HeadNo and ID comparisons convert values implicitly.
Option Strict Off
Option Explicit On

Partial Public Class classDataHead

	'レコード追加、移動用
	'保存用配列
	'一致フラグ

    Public Property FPrice4() As String
		Get
			' Getter pattern shared by the String column properties: the result starts as "0" and
			' is replaced by the column value passed through ThatsNull only when
			' CheckCurrentPosition returns True.
			FPrice4 = "0"
			If CheckCurrentPosition() Then FPrice4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("FPrice4"))
		End Get
		Set(ByVal Value As String)
			' Setter pattern: when CheckCurrentPosition returns False the value is discarded
			' without any signal to the caller, so the write is simply lost.
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("FPrice4") = ThatsNull(Value)
		End Set
	End Property


	Public Property FTotal4() As String
		Get
			FTotal4 = "0"
			If CheckCurrentPosition() Then FTotal4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("FTotal4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("FTotal4") = ThatsNull(Value)
		End Set
	End Property


	''' <summary>
	''' The S, Z, K, UK and UG price and total columns below use the same guarded pattern; only the
	''' column name given to Item differs, and it must name a column of dtHead, otherwise the
	''' DataRow lookup throws.
	''' </summary>
	Public Property SPrice1() As String
		Get
			SPrice1 = "0"
			If CheckCurrentPosition() Then SPrice1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("SPrice1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("SPrice1") = ThatsNull(Value)
		End Set
	End Property


	Public Property STotal1() As String
		Get
			STotal1 = "0"
			If CheckCurrentPosition() Then STotal1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("STotal1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("STotal1") = ThatsNull(Value)
		End Set
	End Property


	Public Property SPrice2() As String
		Get
			SPrice2 = "0"
			If CheckCurrentPosition() Then SPrice2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("SPrice2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("SPrice2") = ThatsNull(Value)
		End Set
	End Property


	Public Property STotal2() As String
		Get
			STotal2 = "0"
			If CheckCurrentPosition() Then STotal2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("STotal2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("STotal2") = ThatsNull(Value)
		End Set
	End Property


	Public Property SPrice3() As String
		Get
			SPrice3 = "0"
			If CheckCurrentPosition() Then SPrice3 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("SPrice3"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("SPrice3") = ThatsNull(Value)
		End Set
	End Property


	Public Property STotal3() As String
		Get
			STotal3 = "0"
			If CheckCurrentPosition() Then STotal3 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("STotal3"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("STotal3") = ThatsNull(Value)
		End Set
	End Property


	Public Property SPrice4() As String
		Get
			SPrice4 = "0"
			If CheckCurrentPosition() Then SPrice4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("SPrice4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("SPrice4") = ThatsNull(Value)
		End Set
	End Property


	Public Property STotal4() As String
		Get
			STotal4 = "0"
			If CheckCurrentPosition() Then STotal4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("STotal4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("STotal4") = ThatsNull(Value)
		End Set
	End Property


	Public Property ZPrice1() As String
		Get
			ZPrice1 = "0"
			If CheckCurrentPosition() Then ZPrice1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("ZPrice1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("ZPrice1") = ThatsNull(Value)
		End Set
	End Property


	Public Property ZTotal1() As String
		Get
			ZTotal1 = "0"
			If CheckCurrentPosition() Then ZTotal1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("ZTotal1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("ZTotal1") = ThatsNull(Value)
		End Set
	End Property


	Public Property ZPrice2() As String
		Get
			ZPrice2 = "0"
			If CheckCurrentPosition() Then ZPrice2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("ZPrice2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("ZPrice2") = ThatsNull(Value)
		End Set
	End Property


	Public Property ZTotal2() As String
		Get
			ZTotal2 = "0"
			If CheckCurrentPosition() Then ZTotal2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("ZTotal2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("ZTotal2") = ThatsNull(Value)
		End Set
	End Property


	Public Property ZPrice3() As String
		Get
			ZPrice3 = "0"
			If CheckCurrentPosition() Then ZPrice3 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("ZPrice3"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("ZPrice3") = ThatsNull(Value)
		End Set
	End Property


	Public Property ZTotal3() As String
		Get
			ZTotal3 = "0"
			If CheckCurrentPosition() Then ZTotal3 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("ZTotal3"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("ZTotal3") = ThatsNull(Value)
		End Set
	End Property


	Public Property ZPrice4() As String
		Get
			ZPrice4 = "0"
			If CheckCurrentPosition() Then ZPrice4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("ZPrice4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("ZPrice4") = ThatsNull(Value)
		End Set
	End Property


	Public Property ZTotal4() As String
		Get
			ZTotal4 = "0"
			If CheckCurrentPosition() Then ZTotal4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("ZTotal4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("ZTotal4") = ThatsNull(Value)
		End Set
	End Property


	''' <summary>
	''' Outline1 to Outline8 also default to "0" although no numeric conversion is done; the value
	''' travels as a String in both directions.
	''' </summary>
	Public Property Outline1() As String
		Get
			Outline1 = "0"
			If CheckCurrentPosition() Then Outline1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Outline1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Outline1") = ThatsNull(Value)
		End Set
	End Property


	Public Property Outline2() As String
		Get
			Outline2 = "0"
			If CheckCurrentPosition() Then Outline2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Outline2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Outline2") = ThatsNull(Value)
		End Set
	End Property


	Public Property Outline3() As String
		Get
			Outline3 = "0"
			If CheckCurrentPosition() Then Outline3 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Outline3"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Outline3") = ThatsNull(Value)
		End Set
	End Property


	Public Property Outline4() As String
		Get
			Outline4 = "0"
			If CheckCurrentPosition() Then Outline4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Outline4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Outline4") = ThatsNull(Value)
		End Set
	End Property


	Public Property Outline5() As String
		Get
			Outline5 = "0"
			If CheckCurrentPosition() Then Outline5 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Outline5"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Outline5") = ThatsNull(Value)
		End Set
	End Property


	Public Property Outline6() As String
		Get
			Outline6 = "0"
			If CheckCurrentPosition() Then Outline6 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Outline6"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Outline6") = ThatsNull(Value)
		End Set
	End Property


	Public Property Outline7() As String
		Get
			Outline7 = "0"
			If CheckCurrentPosition() Then Outline7 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Outline7"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Outline7") = ThatsNull(Value)
		End Set
	End Property


	Public Property Outline8() As String
		Get
			Outline8 = "0"
			If CheckCurrentPosition() Then Outline8 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Outline8"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Outline8") = ThatsNull(Value)
		End Set
	End Property


	Public Property hStand1() As String
		Get
			hStand1 = "0"
			If CheckCurrentPosition() Then hStand1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("hStand1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("hStand1") = ThatsNull(Value)
		End Set
	End Property


	Public Property hStand2() As String
		Get
			hStand2 = "0"
			If CheckCurrentPosition() Then hStand2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("hStand2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("hStand2") = ThatsNull(Value)
		End Set
	End Property


	''' <summary>
	''' Text columns such as UserCode, Reference and Makeday default to "0" too, so a caller cannot
	''' tell a rejected cursor from a stored "0" by the returned value alone.
	''' </summary>
	Public Property UserCode() As String
		Get
			UserCode = "0"
			If CheckCurrentPosition() Then UserCode = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("UserCode"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("UserCode") = ThatsNull(Value)
		End Set
	End Property


	Public Property Reference() As String
		Get
			Reference = "0"
			If CheckCurrentPosition() Then Reference = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Reference"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Reference") = ThatsNull(Value)
		End Set
	End Property


	Public Property Makeday() As String
		Get
			Makeday = "0"
			If CheckCurrentPosition() Then Makeday = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("Makeday"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("Makeday") = ThatsNull(Value)
		End Set
	End Property


	Public Property NewReCode() As String
		Get
			NewReCode = "0"
			If CheckCurrentPosition() Then NewReCode = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("NewReCode"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("NewReCode") = ThatsNull(Value)
		End Set
	End Property


	Public Property NewNowCode() As String
		Get
			NewNowCode = "0"
			If CheckCurrentPosition() Then NewNowCode = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("NewNowCode"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("NewNowCode") = ThatsNull(Value)
		End Set
	End Property


	Public Property ChangeFlg() As Integer
		Get
			ChangeFlg = 0
			' Both directions go through ThatsNullNum with fallback 0, and Option Strict Off lets
			' its result be assigned to the Integer property implicitly; when CheckCurrentPosition
			' returns False the getter yields 0.
			If CheckCurrentPosition() Then ChangeFlg = ThatsNullNum(dtHead.Rows(CInt(mlCurrentPos)).Item("ChangeFlg"), 0)
		End Get
		Set(ByVal Value As Integer)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("ChangeFlg") = ThatsNullNum(Value, 0)
		End Set
	End Property


	Public Property 表示() As Boolean
		Get
			表示 = False
			' The stored value passes through ThatsNullNum with fallback 0 and is converted
			' implicitly to Boolean, so a numeric 0 reads as False and any other number as True.
			If CheckCurrentPosition() Then 表示 = ThatsNullNum(dtHead.Rows(CInt(mlCurrentPos)).Item("表示"), 0)
		End Get
		Set(ByVal Value As Boolean)
			' Unlike the getter, the setter stores the Boolean directly without ThatsNullNum, so
			' the column receives True or False rather than a number.
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("表示") = Value
		End Set
	End Property


	Public Property UKPrice1() As String
		Get
			UKPrice1 = "0"
			If CheckCurrentPosition() Then UKPrice1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("UKPrice1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("UKPrice1") = ThatsNull(Value)
		End Set
	End Property


	Public Property UGPrice1() As String
		Get
			UGPrice1 = "0"
			If CheckCurrentPosition() Then UGPrice1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("UGPrice1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("UGPrice1") = ThatsNull(Value)
		End Set
	End Property


	Public Property UKPrice2() As String
		Get
			UKPrice2 = "0"
			If CheckCurrentPosition() Then UKPrice2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("UKPrice2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("UKPrice2") = ThatsNull(Value)
		End Set
	End Property


	Public Property UGPrice2() As String
		Get
			UGPrice2 = "0"
			If CheckCurrentPosition() Then UGPrice2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("UGPrice2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("UGPrice2") = ThatsNull(Value)
		End Set
	End Property


	Public Property UKPrice3() As String
		Get
			UKPrice3 = "0"
			If CheckCurrentPosition() Then UKPrice3 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("UKPrice3"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("UKPrice3") = ThatsNull(Value)
		End Set
	End Property


	Public Property UGPrice3() As String
		Get
			UGPrice3 = "0"
			If CheckCurrentPosition() Then UGPrice3 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("UGPrice3"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("UGPrice3") = ThatsNull(Value)
		End Set
	End Property


	Public Property UKPrice4() As String
		Get
			UKPrice4 = "0"
			If CheckCurrentPosition() Then UKPrice4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("UKPrice4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("UKPrice4") = ThatsNull(Value)
		End Set
	End Property


	Public Property UGPrice4() As String
		Get
			UGPrice4 = "0"
			If CheckCurrentPosition() Then UGPrice4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("UGPrice4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("UGPrice4") = ThatsNull(Value)
		End Set
	End Property


	Public Property KPrice1() As String
		Get
			KPrice1 = "0"
			If CheckCurrentPosition() Then KPrice1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("KPrice1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("KPrice1") = ThatsNull(Value)
		End Set
	End Property


	Public Property KTotal1() As String
		Get
			KTotal1 = "0"
			If CheckCurrentPosition() Then KTotal1 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("KTotal1"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("KTotal1") = ThatsNull(Value)
		End Set
	End Property


	Public Property KPrice2() As String
		Get
			KPrice2 = "0"
			If CheckCurrentPosition() Then KPrice2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("KPrice2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("KPrice2") = ThatsNull(Value)
		End Set
	End Property


	Public Property KTotal2() As String
		Get
			KTotal2 = "0"
			If CheckCurrentPosition() Then KTotal2 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("KTotal2"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("KTotal2") = ThatsNull(Value)
		End Set
	End Property


	Public Property KPrice3() As String
		Get
			KPrice3 = "0"
			If CheckCurrentPosition() Then KPrice3 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("KPrice3"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("KPrice3") = ThatsNull(Value)
		End Set
	End Property


	Public Property KTotal3() As String
		Get
			KTotal3 = "0"
			If CheckCurrentPosition() Then KTotal3 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("KTotal3"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("KTotal3") = ThatsNull(Value)
		End Set
	End Property


	Public Property KPrice4() As String
		Get
			KPrice4 = "0"
			If CheckCurrentPosition() Then KPrice4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("KPrice4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("KPrice4") = ThatsNull(Value)
		End Set
	End Property


	Public Property KTotal4() As String
		Get
			KTotal4 = "0"
			If CheckCurrentPosition() Then KTotal4 = ThatsNull(dtHead.Rows(CInt(mlCurrentPos)).Item("KTotal4"))
		End Get
		Set(ByVal Value As String)
			If CheckCurrentPosition() Then dtHead.Rows(CInt(mlCurrentPos)).Item("KTotal4") = ThatsNull(Value)
		End Set
	End Property

	''' <summary>
	''' Returns the raw column value with no ThatsNull conversion, so a database null comes back as
	''' DBNull.Value rather than as a string; callers must handle the Object themselves.
	''' </summary>
	Public Function GetData(sFieldName As String) As Object
		' The default here is an empty string, not "0" as in the typed properties; it is what
		' callers get when CheckCurrentPosition returns False or the lookup throws.
		GetData = ""
		Try
			If CheckCurrentPosition() Then
				GetData = dtHead.Rows(CInt(mlCurrentPos)).Item(sFieldName)
			End If

		Catch
			' Any exception, such as an unknown field name, is discarded here, and because the
			' assignment above never completed the "" default remains the result.
			Err.Clear()
		End Try
	End Function

	Public Sub SetData(sFieldName As String, oValue As Object)
		Try
			' No CheckCurrentPosition call precedes this write, unlike the properties; an
			' out-of-range cursor, an unknown field name or an incompatible value raises an
			' exception that the Catch discards, so the write does not happen and the caller is
			' not told.
			dtHead.Rows(CInt(mlCurrentPos)).Item(sFieldName) = oValue
		Catch
			Err.Clear()
		End Try

	End Sub

	''' <summary>
	''' Appends an empty row at the end of dtHead, makes it current and hands its index to Init.
	''' </summary>
	Public Function Add() As Boolean
		Add = False

		Dim newRow As DataRow
		' NewRow builds a row with the table's schema but does not attach it; Rows.Add on the next
		' step appends it at the end.
		newRow = dtHead.NewRow

		dtHead.Rows.Add(newRow)
		' The appended row is the last one, so its index is Count - 1; for example with 3 rows
		' before the call, the new row and the cursor land at index 3.
		mlCurrentPos = dtHead.Rows.Count - 1
		' Init is called after the cursor is set, with the index of the row just added.
		Init(CInt(mlCurrentPos))
		' Add still holds False at this point, so mbNoMatch becomes True and the function returns
		' False.
		mbNoMatch = Not (Add)
		' Setting this flag makes the next MoveFirst, MoveLast or FindFirst search from position 0
		' call Sort before it uses row positions.
		bNeedSort = True
	End Function

	Public Sub MoveFirst()
		' The cursor is placed only after any pending Sort has run, so position 0 refers to the
		' first row after sorting.
		If bNeedSort Then Sort()
		mlCurrentPos = 0
	End Sub

	Public Sub MoveNext()
		' No bounds check and no sort: repeated calls can move past the last row, and the
		' accessors' CheckCurrentPosition call is what decides whether the new position is used.
		mlCurrentPos = mlCurrentPos + 1
	End Sub

	Public Sub MoveLast()
		If bNeedSort Then Sort()
		' On an empty table this sets the cursor to -1.
		mlCurrentPos = dtHead.Rows.Count - 1
	End Sub

	Public Sub MovePrevious()
		' From position 0 this gives -1; nothing here stops the cursor going below zero.
		mlCurrentPos = mlCurrentPos - 1
	End Sub

	''' <summary>
	''' Scans from lStartPos to the last row for the first row whose Code (through ThatsNull) equals
	''' sCode and, when nID is not the sentinel -999999, whose ID (through ThatsNullNum, fallback 0)
	''' also equals nID. For example with rows A/ID 1 then A/ID 2, FindFirstCode("A") stops at index
	''' 0 and FindFirstCode("A", 2) at index 1.
	''' </summary>
	Public Function FindFirstCode(sCode As String, Optional nID As Integer = -999999, Optional lStartPos As Long = 0) As Boolean
		Dim l As Long
		Dim bFind As Boolean
		Dim bMatch As Boolean
		bFind = False
		' Sort is called only for a search that starts at row 0; FindNextCode passes a later
		' start, so no Sort call happens between a first hit and the following ones.
		If bNeedSort And lStartPos = 0 Then Sort()
		For l = lStartPos To dtHead.Rows.Count - 1
			bMatch = (ThatsNull(dtHead.Rows(CInt(l)).Item("Code")) = sCode)
			If bMatch Then
				' Reset before the ID test so that a Code match with a different ID counts as a
				' miss.
				bMatch = False
				' -999999 is the value that means no ID filter, so a row whose ID really is
				' -999999 cannot be singled out by ID.
				If nID <> -999999 Then
					If ThatsNullNum(dtHead.Rows(CInt(l)).Item("ID"), 0) = nID Then
						bMatch = True
					End If
				Else
					bMatch = True
				End If
			End If
			If bMatch Then
				' The cursor moves only on a hit; after a miss it keeps its previous position.
				mlCurrentPos = l
				bFind = True
				Exit For
			End If
		Next l
		' mbNoMatch always mirrors the result of the latest search, True when nothing matched.
		mbNoMatch = Not (bFind)
		FindFirstCode = bFind
	End Function

	Public Function FindNextCode(sCode As String, Optional nID As Integer = -999999) As Boolean
		' Resumes one row after the current position; if the cursor is on the last row the start
		' is past the end, the loop body never runs, and the result is False.
		FindNextCode = FindFirstCode(sCode, nID, mlCurrentPos + 1)
	End Function

	''' <summary>
	''' Same scan as FindFirstCode but on the NowCode column with no ID filter; the first row from
	''' lStartPos whose NowCode, through ThatsNull, equals sNowCode becomes current.
	''' </summary>
	Public Function FindFirstNowCode(sNowCode As String, Optional lStartPos As Long = 0) As Boolean
		Dim l As Long

		Dim bFind As Boolean
		bFind = False
		If bNeedSort And lStartPos = 0 Then Sort()
		For l = lStartPos To dtHead.Rows.Count - 1
			If ThatsNull(dtHead.Rows(CInt(l)).Item("NowCode")) = sNowCode Then
				mlCurrentPos = l
				bFind = True
				Exit For
			End If
		Next l
		mbNoMatch = Not (bFind)
		FindFirstNowCode = bFind
	End Function

	Public Function FindNextNowCode(sNowCode As String) As Boolean
		' Continues the NowCode search one row past the current cursor without sorting.
		FindNextNowCode = FindFirstNowCode(sNowCode, mlCurrentPos + 1)
	End Function

	''' <summary>
	''' Like FindFirstCode but on HeadNo and ID, which are compared as stored without ThatsNullNum;
	''' with Option Strict Off the Object-to-Integer comparison is resolved at run time.
	''' </summary>
	Public Function FindFirstHeadNo(nHeadNo As Integer, Optional nID As Integer = -999999, Optional lStartPos As Long = 0) As Boolean

		Dim l As Long
		Dim bFind As Boolean
		Dim bMatch As Boolean ' HeadNo,ID-Fieldを検索する
		bFind = False
		bMatch = False
		If bNeedSort And lStartPos = 0 Then Sort()
		For l = lStartPos To dtHead.Rows.Count - 1
			bMatch = (dtHead.Rows(CInt(l)).Item("HeadNo") = nHeadNo)
			If bMatch = True Then
				If nID <> -999999 Then
					' The ID test overwrites bMatch directly, so a HeadNo hit with a different ID
					' leaves bMatch False and the scan moves on to the next row.
					bMatch = (dtHead.Rows(CInt(l)).Item("ID") = nID)
				Else
					bMatch = True
				End If
			End If
			If bMatch Then
				mlCurrentPos = l
				bFind = True
				Exit For
			End If
		Next l
		mbNoMatch = Not (bFind)
		FindFirstHeadNo = bFind
	End Function

	Public Function FindNextHeadNo(nHeadNo As Integer, Optional nID As Integer = -999999) As Boolean
		' Resumes the HeadNo search one row past the current cursor, keeping the same optional ID
		' filter.
		FindNextHeadNo = FindFirstHeadNo(nHeadNo, nID, mlCurrentPos + 1)
	End Function

	''' <summary>
	''' Finds the first row from lStartPos whose ID equals nID, comparing the stored value at run
	''' time as FindFirstHeadNo does.
	''' </summary>
	Public Function FindFirstID(nID As Integer, Optional lStartPos As Long = 0) As Boolean
		Dim l As Long
		Dim bFind As Boolean

		bFind = False
		If bNeedSort And lStartPos = 0 Then Sort()
		For l = lStartPos To dtHead.Rows.Count - 1
			If dtHead.Rows(CInt(l)).Item("ID") = nID Then
				mlCurrentPos = l
				bFind = True
				Exit For
			End If
		Next l
		mbNoMatch = Not (bFind)
		FindFirstID = bFind
	End Function

	Public Function FindNextID(nID As Integer) As Boolean
		FindNextID = FindFirstID(nID, mlCurrentPos + 1)
	End Function

	''' <summary>
	''' Returns the first DataRow whose Code, through ThatsNull, equals sCode, or Nothing when none
	''' does. It does not sort, move mlCurrentPos or change mbNoMatch, so it can test for a code
	''' without disturbing a cursor walk; the returned row belongs to dtHead, so changes made to it
	''' change the table.
	''' </summary>
	Public Function IsExist(sCode As String) As DataRow
		Dim l As Long
		Dim bFind As Boolean
		Dim rowHead As DataRow
		bFind = False
		rowHead = Nothing
		For l = 0 To dtHead.Rows.Count - 1
			If ThatsNull(dtHead.Rows(CInt(l)).Item("Code")) = sCode Then
				bFind = True
				rowHead = dtHead.Rows(CInt(l))
				Exit For
			End If
		Next l
		Return rowHead
	End Function

	''' <summary>
	''' Empties dtHead and resets the cursor to 0, the saved-position array mlRemainPos to a single
	''' 0 entry with mlRemainPosCount 0, and mbNoMatch to True; bNeedSort is left as it was.
	''' </summary>
	Public Sub Clear()
		dtHead.Rows.Clear()
		mlCurrentPos = 0
		ReDim mlRemainPos(0)
		mlRemainPos(0) = 0
		mlRemainPosCount = 0
		mbNoMatch = True
	End Sub

	''' <summary>
	''' Number of rows in dtHead, widened to Long; it does not depend on the cursor.
	''' </summary>
	Public ReadOnly Property Count As Long
		Get
			Return dtHead.Rows.Count
		End Get
	End Property

End Class
