''' <summary>
''' Pairs a display name with an integer ID for list controls; ToString returns the name, so a combo
''' box shows the text while ItemData carries the ID.
''' </summary>
Public Class ClassComboBoxItem
	Private sName As String = ""
	Private nID As Integer = 0
	Public Sub New()
	End Sub
	Public Sub New(ByVal Name As String, ByVal ID As Integer)
		sName = Name
		nID = ID
	End Sub
	Public Property Name As String
		Get
			Return sName
		End Get
		Set(ByVal Value As String)
			sName = Value
		End Set
	End Property
	Public Property ItemData As Integer
		Get
			Return nID
		End Get
		Set(ByVal Value As Integer)
			nID = Value
		End Set
	End Property
	Public Overrides Function ToString() As String
		Return sName
	End Function
End Class
