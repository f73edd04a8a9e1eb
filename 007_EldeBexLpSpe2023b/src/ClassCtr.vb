' Keeps four parallel arrays that share indices 0 to Count: display values, display conditions,
' real values and boolean flags marking which real values apply. The Count setter resizes all four
' together, and a negative count resets the object. TrueValue reads or writes the highest-indexed
' flagged real value. TrueValueList collects every flagged value in index order.
Option Strict Off
Option Explicit On

Friend Class ClassCtr
	Private mnCount As Integer
	Private msFancyValue() As String
	Private msFancyCondition() As String
	Private mvRealValue() As Object
	Private mbRealCondition() As Boolean
	Private msLink As String
	
	Private Sub InitializeClass()
		On Error Resume Next
		
		mnCount = 0
		msLink = ""
		ReDim msFancyValue(0)
		ReDim msFancyCondition(0)
		ReDim mvRealValue(0)
		ReDim mbRealCondition(0)
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Public Sub New()
		InitializeClass()
	End Sub
	Private Sub TerminateClass()
		InitializeClass()
	End Sub
	Public Sub Clear()
		InitializeClass()
	End Sub
	
	Public Property Link As String
		Get
			Link = msLink
		End Get
		Set(ByVal Value As String)
			msLink = Value
		End Set
	End Property
	
	Public Property Count As Integer
		Get
			Count = mnCount
		End Get
		Set(ByVal Value As Integer)
			' A negative count resets everything, Link included, through InitializeClass.
			If Value < 0 Then
				InitializeClass()
				Exit Property
			End If
			
			mnCount = Value
			' Each array holds Count + 1 slots, so Count = 3 gives indices 0 to 3; Preserve keeps
			' the existing entries when resizing.
			ReDim Preserve msFancyValue(mnCount)
			ReDim Preserve msFancyCondition(mnCount)
			ReDim Preserve mvRealValue(mnCount)
			ReDim Preserve mbRealCondition(mnCount)
		End Set
	End Property
	
	Default Public Property FancyValue(ByVal Index As Integer) As String
		Get
			FancyValue = msFancyValue(Index)
		End Get
		Set(ByVal Value As String)
			msFancyValue(Index) = Value
		End Set
	End Property
	
	''' <summary>
	''' Forwards to the default FancyValue property, so both names reach the same array.
	''' </summary>
	Public Property Item(ByVal Index As Integer) As String
		Get
			Return FancyValue(Index)
		End Get
		Set(ByVal Value As String)
			FancyValue(Index) = Value
		End Set
	End Property

	Public Property FancyCondition(ByVal Index As Integer) As String
		Get
			FancyCondition = msFancyCondition(Index)
		End Get
		Set(ByVal Value As String)
			msFancyCondition(Index) = Value
		End Set
	End Property
	
	Public Property TrueValue() As Object
		Get
			Dim i As Integer
			
			' If no flag is set, the loop ends with i = -1 and slot 0 is returned. With flags at 1
			' and 3, value 3 is returned.
			For i = mnCount To 0 Step -1
				If mbRealCondition(i) Then Exit For
			Next 
			
			If i >= 0 Then
				TrueValue = mvRealValue(i)
			Else
				TrueValue = mvRealValue(0)
			End If
		End Get
		Set(ByVal Value As Object)
			' If no flag is set, nothing is stored.
			For i As Integer = mnCount To 0 Step -1
				If mbRealCondition(i) Then
					mvRealValue(i) = Value
					Exit For
				End If
			Next 
		End Set
	End Property
	
	Public ReadOnly Property TrueValueList() As Object
		Get
			Dim i, j As Integer
			Dim v() As Object
			
			' Starting at -1, j ends as the flagged count minus one, so flags at 0 and 2 size v to
			' two slots. With no flags, v is one empty slot.
			j = -1
            For i = 0 To mnCount
                If mbRealCondition(i) Then j = j + 1
            Next
			
			If j < 0 Then j = 0
			ReDim v(j)
			j = 0
			For i = 0 To mnCount
				If mbRealCondition(i) Then
					v(j) = mvRealValue(i)
					j = j + 1
				End If
			Next 
			
			TrueValueList = v.Clone
		End Get
	End Property
	
	Public Property RealValue(ByVal Index As Integer) As Object
		Get
			RealValue = mvRealValue(Index)
		End Get
		Set(ByVal Value As Object)
			mvRealValue(Index) = Value
		End Set
	End Property
	
	Public Property RealCondition(ByVal Index As Integer) As Boolean
		Get
			RealCondition = mbRealCondition(Index)
		End Get
		Set(ByVal Value As Boolean)
			mbRealCondition(Index) = Value
		End Set
	End Property
End Class
