''' <summary>
''' Holds a display name with an integer value for one combo box entry, and shows the name through
''' ToString.
''' </summary>
Public Class ClassComboBoxItem
    Private msName As String = ""
    Private mnItemData As Integer

    ' コンストラクタ
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Sets both values at once; the empty constructor leaves the name empty and the data zero.
    ''' </summary>
    Public Sub New(sName As String, nItemData As Integer)
        MyBase.New()
        Me.msName = sName
        Me.mnItemData = nItemData
    End Sub
    ''' <summary>
    ''' アイテム名
    ''' </summary>
    Public Property Name As String
        Get
            Return msName
        End Get
        Set(value As String)
            msName = value
        End Set
    End Property
    ''' <summary>
    ''' アイテムデータ(一般にID)
    ''' </summary>
    Public Property ItemData As Integer
        Get
            Return mnItemData
        End Get
        Set(value As Integer)
            mnItemData = value
        End Set
    End Property
    ' 表示はオブジェクトの文字列化なのでそのために追加
    Public Overrides Function ToString() As String
        ' Controls that display an item as its string show this name.
        Return msName
    End Function
End Class
