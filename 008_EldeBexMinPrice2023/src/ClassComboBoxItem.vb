''' <summary>
''' Holds a display name paired with an integer value, and its text form is just the name.
''' </summary>
Public Class ClassComboBoxItem

    Private msName As String
    Private mnItemData As Integer

    ''' <summary>
    ''' Starts with an empty name rather than Nothing, so ToString returns a string until Name is
    ''' set otherwise.
    ''' </summary>
    Public Sub New()
        msName = ""
        mnItemData = 0
    End Sub

    Public Sub New(sName As String, nItemData As Integer)
        msName = sName
        mnItemData = nItemData
    End Sub

    Public Property Name As String
        Get
            Return msName
        End Get
        Set(value As String)
            msName = value
        End Set
    End Property

    Public Property ItemData As Integer
        Get
            Return mnItemData
        End Get
        Set(value As Integer)
            mnItemData = value
        End Set
    End Property

    ''' <summary>
    ''' A ComboBox shows an item's ToString text, so the list displays Name while ItemData stays
    ''' available for code.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return msName
    End Function


End Class
