''' <summary>
''' オプションボタンのグループ。項目ごとにラジオボタンを縦に並べ、選択位置(ListIndex)と項目データ(ItemData)を持つ。
''' ButtonClick は利用者がボタンを押した時だけ発生する(ListIndex の設定では発生しない)。
''' </summary>
Public Class userOptionBox
    Inherits System.Windows.Forms.UserControl

    Public Event ButtonClick(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' mlstButtons and mlstItemData are parallel lists. AddItem appends to both and Clear empties
    ''' both, so index n refers to the same item in each.
    ''' </summary>
    Private ReadOnly mlstButtons As New List(Of RadioButton)
    Private ReadOnly mlstItemData As New List(Of Integer)
    ''' <summary>
    ''' This flag is set while ListIndex is being assigned, so Option_Click ignores any click that
    ''' arrives during that time.
    ''' </summary>
    Private mbSetting As Boolean
    Private Const mnITEM_HEIGHT As Integer = 20

    Public ReadOnly Property ListCount As Integer
        Get
            Return mlstButtons.Count
        End Get
    End Property

    Public Property ListIndex As Integer
        Get
            For i As Integer = 0 To mlstButtons.Count - 1
                If mlstButtons(i).Checked Then Return i
            Next
            Return -1
        End Get
        Set(ByVal value As Integer)
            mbSetting = True
            For i As Integer = 0 To mlstButtons.Count - 1
                ' Exactly one button ends up checked when value is in range. Any value out of
                ' range, such as -1, unchecks every button, and the getter then returns -1.
                mlstButtons(i).Checked = (i = value)
            Next
            mbSetting = False
        End Set
    End Property

    Public ReadOnly Property ItemText(ByVal nIndex As Integer) As String
        Get
            If nIndex < 0 OrElse nIndex >= mlstButtons.Count Then Return ""
            Return mlstButtons(nIndex).Text
        End Get
    End Property

    Public Property ItemData(ByVal nIndex As Integer) As Integer
        Get
            If nIndex < 0 OrElse nIndex >= mlstItemData.Count Then Return 0
            Return mlstItemData(nIndex)
        End Get
        Set(ByVal value As Integer)
            ' The index must already exist. AddItem creates each entry with a value of 0.
            mlstItemData(nIndex) = value
        End Set
    End Property

    ''' <summary>項目データ(ItemData と同じ)</summary>
    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As Integer
        Get
            Return ItemData(nIndex)
        End Get
    End Property

    Public Property ItemEnabled(ByVal nIndex As Integer) As Boolean
        Get
            Return mlstButtons(nIndex).Enabled
        End Get
        Set(ByVal value As Boolean)
            mlstButtons(nIndex).Enabled = value
        End Set
    End Property

    Public Sub AddItem(ByVal sText As String)
        Dim opt As New RadioButton
        ' With AutoCheck off, a click does not check the button by itself. Option_Click sets
        ' ListIndex, which checks only the clicked button.
        opt.AutoCheck = False
        opt.Text = sText
        ' Items stack in 20-pixel rows, so the second item sits at y = 20 and spans the current
        ' width.
        opt.SetBounds(0, mlstButtons.Count * mnITEM_HEIGHT, Width, mnITEM_HEIGHT)
        opt.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        AddHandler opt.Click, AddressOf Option_Click
        mlstButtons.Add(opt)
        mlstItemData.Add(0)
        Controls.Add(opt)
        Height = mlstButtons.Count * mnITEM_HEIGHT
    End Sub

    Public Sub Clear()
        For Each opt As RadioButton In mlstButtons
            Controls.Remove(opt)
            opt.Dispose()
        Next
        mlstButtons.Clear()
        mlstItemData.Clear()
        ' After Clear the control keeps the height of one row even though it has no items.
        Height = mnITEM_HEIGHT
    End Sub

    Private Sub Option_Click(ByVal sender As Object, ByVal e As EventArgs)
        If mbSetting Then Exit Sub
        ' ListIndex is set before the event is raised, so a ButtonClick handler already reads the
        ' new selection.
        ListIndex = mlstButtons.IndexOf(DirectCast(sender, RadioButton))
        RaiseEvent ButtonClick(Me, EventArgs.Empty)
    End Sub

End Class
