' Stand-in for ComponentOne C1.Win.C1FlexGrid: CellStyle, CellBorder and the grid's CellStyleCollection.
' A style holds only the elements set on it; the rest come from its parent (Normal, or Fixed for fixed cells).
Namespace C1.Win.C1FlexGrid

    Public Class CellBorder
        Private ReadOnly _owner As CellStyle
        Friend _style As BorderStyleEnum?
        Friend _color As Color?
        Friend _width As Integer?
        Friend _direction As BorderDirEnum?

        Friend Sub New(owner As CellStyle)
            _owner = owner
        End Sub

        Public Property Style As BorderStyleEnum
            Get
                If _style.HasValue Then Return _style.Value
                If _owner.Parent IsNot Nothing Then Return _owner.Parent.Border.Style
                Return BorderStyleEnum.Flat
            End Get
            Set(value As BorderStyleEnum)
                _style = value : _owner.Changed()
            End Set
        End Property

        Public Property Color As Color
            Get
                If _color.HasValue Then Return _color.Value
                If _owner.Parent IsNot Nothing Then Return _owner.Parent.Border.Color
                Return SystemColors.ControlDark
            End Get
            Set(value As Color)
                _color = value : _owner.Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                If _width.HasValue Then Return _width.Value
                If _owner.Parent IsNot Nothing Then Return _owner.Parent.Border.Width
                Return 1
            End Get
            Set(value As Integer)
                _width = value : _owner.Changed()
            End Set
        End Property

        Public Property Direction As BorderDirEnum
            Get
                If _direction.HasValue Then Return _direction.Value
                If _owner.Parent IsNot Nothing Then Return _owner.Parent.Border.Direction
                Return BorderDirEnum.Both
            End Get
            Set(value As BorderDirEnum)
                _direction = value : _owner.Changed()
            End Set
        End Property
    End Class

    Public Class CellStyle
        Friend Grid As C1FlexGrid
        Friend Parent As CellStyle
        Friend _name As String
        Friend _backColor As Color?
        Friend _foreColor As Color?
        Friend _font As Font
        Friend _textAlign As TextAlignEnum?
        Friend _imageAlign As ImageAlignEnum?
        Friend _textEffect As TextEffectEnum?
        Friend _wordWrap As Boolean?
        Friend _dataType As Type
        Friend _format As String
        Friend _comboList As String
        Private ReadOnly _border As CellBorder

        Friend Sub New(grid As C1FlexGrid, name As String, parent As CellStyle)
            Me.Grid = grid
            _name = name
            Me.Parent = parent
            _border = New CellBorder(Me)
        End Sub

        Friend Sub Changed()
            If Grid IsNot Nothing Then Grid.Invalidate()
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Property BackColor As Color
            Get
                If _backColor.HasValue Then Return _backColor.Value
                If Parent IsNot Nothing Then Return Parent.BackColor
                Return SystemColors.Window
            End Get
            Set(value As Color)
                _backColor = value : Changed()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                If _foreColor.HasValue Then Return _foreColor.Value
                If Parent IsNot Nothing Then Return Parent.ForeColor
                Return SystemColors.WindowText
            End Get
            Set(value As Color)
                _foreColor = value : Changed()
            End Set
        End Property

        Public Property Font As Font
            Get
                If _font IsNot Nothing Then Return _font
                If Parent IsNot Nothing Then Return Parent.Font
                If Grid IsNot Nothing Then Return Grid.Font
                Return Control.DefaultFont
            End Get
            Set(value As Font)
                _font = value : Changed()
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                If _textAlign.HasValue Then Return _textAlign.Value
                If Parent IsNot Nothing Then Return Parent.TextAlign
                Return TextAlignEnum.GeneralCenter
            End Get
            Set(value As TextAlignEnum)
                _textAlign = value : Changed()
            End Set
        End Property

        Public Property ImageAlign As ImageAlignEnum
            Get
                If _imageAlign.HasValue Then Return _imageAlign.Value
                If Parent IsNot Nothing Then Return Parent.ImageAlign
                Return ImageAlignEnum.LeftCenter
            End Get
            Set(value As ImageAlignEnum)
                _imageAlign = value : Changed()
            End Set
        End Property

        Public Property TextEffect As TextEffectEnum
            Get
                If _textEffect.HasValue Then Return _textEffect.Value
                If Parent IsNot Nothing Then Return Parent.TextEffect
                Return TextEffectEnum.Flat
            End Get
            Set(value As TextEffectEnum)
                _textEffect = value : Changed()
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                If _wordWrap.HasValue Then Return _wordWrap.Value
                If Parent IsNot Nothing Then Return Parent.WordWrap
                Return False
            End Get
            Set(value As Boolean)
                _wordWrap = value : Changed()
            End Set
        End Property

        Public Property DataType As Type
            Get
                If _dataType IsNot Nothing Then Return _dataType
                If Parent IsNot Nothing Then Return Parent.DataType
                Return Nothing
            End Get
            Set(value As Type)
                _dataType = value : Changed()
            End Set
        End Property

        Public Property Format As String
            Get
                If _format IsNot Nothing Then Return _format
                If Parent IsNot Nothing Then Return Parent.Format
                Return ""
            End Get
            Set(value As String)
                _format = value : Changed()
            End Set
        End Property

        Public Property ComboList As String
            Get
                If _comboList IsNot Nothing Then Return _comboList
                If Parent IsNot Nothing Then Return Parent.ComboList
                Return ""
            End Get
            Set(value As String)
                _comboList = value : Changed()
            End Set
        End Property

        Public ReadOnly Property Border As CellBorder
            Get
                Return _border
            End Get
        End Property

        ''' <summary>Removes every element set on this style.</summary>
        Public Sub Clear()
            Clear(StyleElementFlags.All)
        End Sub

        Public Sub Clear(flags As StyleElementFlags)
            If (flags And StyleElementFlags.Font) <> 0 Then _font = Nothing
            If (flags And StyleElementFlags.BackColor) <> 0 Then _backColor = Nothing
            If (flags And StyleElementFlags.ForeColor) <> 0 Then _foreColor = Nothing
            If (flags And StyleElementFlags.Border) <> 0 Then _border._style = Nothing : _border._color = Nothing : _border._width = Nothing : _border._direction = Nothing
            If (flags And StyleElementFlags.TextAlign) <> 0 Then _textAlign = Nothing
            If (flags And StyleElementFlags.TextEffect) <> 0 Then _textEffect = Nothing
            If (flags And StyleElementFlags.ImageAlign) <> 0 Then _imageAlign = Nothing
            If (flags And StyleElementFlags.WordWrap) <> 0 Then _wordWrap = Nothing
            If (flags And StyleElementFlags.Format) <> 0 Then _format = Nothing
            If (flags And StyleElementFlags.DataType) <> 0 Then _dataType = Nothing
            If (flags And StyleElementFlags.ComboList) <> 0 Then _comboList = Nothing
            Changed()
        End Sub

        ''' <summary>Copies the elements set on another style onto this one.</summary>
        Public Sub MergeWith(source As CellStyle)
            If source Is Nothing Then Return
            If source._backColor.HasValue Then _backColor = source._backColor
            If source._foreColor.HasValue Then _foreColor = source._foreColor
            If source._font IsNot Nothing Then _font = source._font
            If source._textAlign.HasValue Then _textAlign = source._textAlign
            If source._imageAlign.HasValue Then _imageAlign = source._imageAlign
            If source._textEffect.HasValue Then _textEffect = source._textEffect
            If source._wordWrap.HasValue Then _wordWrap = source._wordWrap
            If source._dataType IsNot Nothing Then _dataType = source._dataType
            If source._format IsNot Nothing Then _format = source._format
            If source._comboList IsNot Nothing Then _comboList = source._comboList
            If source.Border._style.HasValue Then Border._style = source.Border._style
            If source.Border._color.HasValue Then Border._color = source.Border._color
            If source.Border._width.HasValue Then Border._width = source.Border._width
            If source.Border._direction.HasValue Then Border._direction = source.Border._direction
        End Sub

        ''' <summary>Reads the "Key:Value;" list the designer writes (StyleInfo).</summary>
        Public Sub ParseString(text As String)
            If text Is Nothing Then Return
            For Each part As String In text.Split(";"c)
                Dim i As Integer = part.IndexOf(":"c)
                If i <= 0 Then Continue For
                Dim key As String = part.Substring(0, i).Trim()
                Dim value As String = part.Substring(i + 1).Trim()
                Try
                    ' Only the keys listed here are read, and any other key, such as Margins or
                    ' Trimming, is skipped. In C1FlexGrid, CellStyle has those elements and reads
                    ' them from the designer's StyleInfo string.
                    Select Case key.ToLowerInvariant()
                        Case "backcolor" : _backColor = ParseColor(value)
                        Case "forecolor" : _foreColor = ParseColor(value)
                        Case "font" : _font = CType(New FontConverter().ConvertFromInvariantString(value), Font)
                        Case "textalign" : _textAlign = CType([Enum].Parse(GetType(TextAlignEnum), value, True), TextAlignEnum)
                        Case "imagealign" : _imageAlign = CType([Enum].Parse(GetType(ImageAlignEnum), value, True), ImageAlignEnum)
                        Case "texteffect" : _textEffect = CType([Enum].Parse(GetType(TextEffectEnum), value, True), TextEffectEnum)
                        Case "wordwrap" : _wordWrap = CBool(value)
                        Case "format" : _format = value
                        Case "border"
                            ' Border:Flat,1,Color,Both
                            Dim b As String() = value.Split(","c)
                            If b.Length > 0 Then _border._style = CType([Enum].Parse(GetType(BorderStyleEnum), b(0).Trim(), True), BorderStyleEnum)
                            If b.Length > 1 Then _border._width = CInt(b(1).Trim())
                            If b.Length > 2 Then _border._color = ParseColor(b(2).Trim())
                            If b.Length > 3 Then _border._direction = CType([Enum].Parse(GetType(BorderDirEnum), b(3).Trim(), True), BorderDirEnum)
                    End Select
                Catch
                End Try
            Next
        End Sub

        Friend Shared Function ParseColor(value As String) As Color
            Dim parts As String() = value.Split(","c)
            If parts.Length >= 3 Then
                Dim n(parts.Length - 1) As Integer
                For k As Integer = 0 To parts.Length - 1
                    n(k) = CInt(parts(k).Trim())
                Next
                If n.Length = 4 Then Return Color.FromArgb(n(0), n(1), n(2), n(3))
                Return Color.FromArgb(n(0), n(1), n(2))
            End If
            Return ColorTranslator.FromHtml(value)
        End Function

        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    Public Class CellStyleCollection
        Implements IEnumerable

        Private ReadOnly _grid As C1FlexGrid
        Private ReadOnly _list As New List(Of CellStyle)

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
            Dim normal As New CellStyle(grid, "Normal", Nothing)
            _list.Add(normal)
            For Each n As String In New String() {"Alternate", "Fixed", "Highlight", "Focus", "Editor", "Search", "Frozen", "NewRow", "EmptyArea", "SelectedColumnHeader", "SelectedRowHeader", "GrandTotal", "Subtotal0", "Subtotal1", "Subtotal2", "Subtotal3", "Subtotal4", "Subtotal5"}
                _list.Add(New CellStyle(grid, n, normal))
            Next
            Fixed.BackColor = SystemColors.Control
            Fixed.ForeColor = SystemColors.ControlText
            Fixed.Border.Color = SystemColors.ControlDark
            Fixed.TextAlign = TextAlignEnum.LeftCenter
            Highlight.BackColor = SystemColors.Highlight
            Highlight.ForeColor = SystemColors.HighlightText
            Focus.BackColor = SystemColors.Window
            EmptyArea.BackColor = SystemColors.AppWorkspace
            EmptyArea.Border.Color = SystemColors.ControlDarkDark
            Frozen.BackColor = Color.Beige
            Search.BackColor = SystemColors.Highlight
            Search.ForeColor = SystemColors.HighlightText
        End Sub

        Default Public ReadOnly Property Item(name As String) As CellStyle
            Get
                For Each s As CellStyle In _list
                    If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
                Next
                Return Nothing
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As CellStyle
            Get
                Return _list(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Function Add(name As String) As CellStyle
            Return Add(name, Normal)
        End Function

        ''' <summary>Adds a style based on another one (its parent); an existing style of that name is returned as it is.</summary>
        Public Function Add(name As String, basedOn As CellStyle) As CellStyle
            Dim s As CellStyle = Item(name)
            If s IsNot Nothing Then Return s
            s = New CellStyle(_grid, name, If(basedOn, Normal))
            _list.Add(s)
            Return s
        End Function

        Public Function Add(name As String, basedOn As String) As CellStyle
            Return Add(name, Item(basedOn))
        End Function

        Public Sub Remove(index As Integer)
            _list.RemoveAt(index)
            _grid.Invalidate()
        End Sub

        Public ReadOnly Property Normal As CellStyle
            Get
                Return Item("Normal")
            End Get
        End Property
        Public ReadOnly Property Alternate As CellStyle
            Get
                Return Item("Alternate")
            End Get
        End Property
        Public ReadOnly Property Fixed As CellStyle
            Get
                Return Item("Fixed")
            End Get
        End Property
        Public ReadOnly Property Highlight As CellStyle
            Get
                Return Item("Highlight")
            End Get
        End Property
        Public ReadOnly Property Focus As CellStyle
            Get
                Return Item("Focus")
            End Get
        End Property
        Public ReadOnly Property Editor As CellStyle
            Get
                Return Item("Editor")
            End Get
        End Property
        Public ReadOnly Property Frozen As CellStyle
            Get
                Return Item("Frozen")
            End Get
        End Property
        Public ReadOnly Property EmptyArea As CellStyle
            Get
                Return Item("EmptyArea")
            End Get
        End Property
        Public ReadOnly Property Search As CellStyle
            Get
                Return Item("Search")
            End Get
        End Property

        ''' <summary>Reads the designer's StyleInfo string: Name{Key:Value;...} blocks.</summary>
        Friend Sub Parse(text As String)
            If String.IsNullOrEmpty(text) Then Return
            Dim pos As Integer = 0
            Do
                Dim open As Integer = text.IndexOf("{"c, pos)
                If open < 0 Then Exit Do
                Dim close As Integer = text.IndexOf("}"c, open)
                If close < 0 Then Exit Do
                Dim name As String = text.Substring(pos, open - pos).Trim(ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, " "c)
                Dim body As String = text.Substring(open + 1, close - open - 1)
                If name.Length > 0 Then
                    Dim s As CellStyle = Item(name)
                    If s Is Nothing Then s = Add(name)
                    s.ParseString(body)
                End If
                pos = close + 1
            Loop
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

End Namespace
