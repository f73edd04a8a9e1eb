''' <summary>
''' オプションボタンのグループ。項目ごとにラジオボタンを縦に並べ、選択位置(ListIndex)と項目データ(ItemData)を持つ。
''' ButtonClick は利用者がボタンを押した時だけ発生する(ListIndex の設定では発生しない)。
''' </summary>
Public Class userOptionBox
    Inherits System.Windows.Forms.UserControl

    Public Event ButtonClick(ByVal sender As Object, ByVal e As EventArgs)

    Private ReadOnly mButtons As New List(Of RadioButton)
    Private ReadOnly mItemData As New List(Of Integer)
    Private mbSetting As Boolean
    Private Const ITEM_HEIGHT As Integer = 20

    Public ReadOnly Property ListCount As Integer
        Get
            Return mButtons.Count
        End Get
    End Property

    Public Property ListIndex As Integer
        Get
            For i As Integer = 0 To mButtons.Count - 1
                If mButtons(i).Checked Then Return i
            Next
            Return -1
        End Get
        Set(ByVal value As Integer)
            mbSetting = True
            For i As Integer = 0 To mButtons.Count - 1
                mButtons(i).Checked = (i = value)
            Next
            mbSetting = False
        End Set
    End Property

    Public ReadOnly Property ItemText(ByVal nIndex As Integer) As String
        Get
            If nIndex < 0 OrElse nIndex >= mButtons.Count Then Return ""
            Return mButtons(nIndex).Text
        End Get
    End Property

    Public Property ItemData(ByVal nIndex As Integer) As Integer
        Get
            If nIndex < 0 OrElse nIndex >= mItemData.Count Then Return 0
            Return mItemData(nIndex)
        End Get
        Set(ByVal value As Integer)
            mItemData(nIndex) = value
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
            Return mButtons(nIndex).Enabled
        End Get
        Set(ByVal value As Boolean)
            mButtons(nIndex).Enabled = value
        End Set
    End Property

    Public Sub AddItem(ByVal sText As String)
        Dim opt As New RadioButton
        opt.AutoCheck = False
        opt.Text = sText
        opt.SetBounds(0, mButtons.Count * ITEM_HEIGHT, Width, ITEM_HEIGHT)
        opt.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        AddHandler opt.Click, AddressOf Option_Click
        mButtons.Add(opt)
        mItemData.Add(0)
        Controls.Add(opt)
        Height = mButtons.Count * ITEM_HEIGHT
    End Sub

    Public Sub Clear()
        For Each opt As RadioButton In mButtons
            Controls.Remove(opt)
            opt.Dispose()
        Next
        mButtons.Clear()
        mItemData.Clear()
        Height = ITEM_HEIGHT
    End Sub

    Private Sub Option_Click(ByVal sender As Object, ByVal e As EventArgs)
        If mbSetting Then Exit Sub
        ListIndex = mButtons.IndexOf(DirectCast(sender, RadioButton))
        RaiseEvent ButtonClick(Me, EventArgs.Empty)
    End Sub

End Class
