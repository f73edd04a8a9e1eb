' Stand-in for ComponentOne C1.C1Preview: units, styles, line definitions, page settings and the enumerations.

Namespace C1.C1Preview

    Public Enum UnitTypeEnum
        Document = 0
        Pixel = 1
        Point = 2
        Inch = 3
        Mm = 4
        Cm = 5
        Pica = 6
        Twip = 7
        Himetric = 8
        Display = 9
    End Enum

    Public Enum AlignHorzEnum
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Enum AlignVertEnum
        Top = 0
        Center = 1
        Bottom = 2
    End Enum

    Public Enum SplitBehaviorEnum
        Never = 0
        SplitIfNeeded = 1
        SplitIfLarge = 2
    End Enum

    Public Enum TableSizingModeEnum
        [Default] = 0
        Fixed = 1
        Auto = 2
    End Enum

    ''' <summary>Paper of the page layout; the values are those of System.Drawing.Printing.PaperKind.</summary>
    Public Enum PageLayoutKindEnum
        Custom = 0
        Letter = 1
        Legal = 5
        A3 = 8
        A4 = 9
        A5 = 11
        B4 = 12
        B5 = 13
    End Enum

    Public Enum ImageAlignHorzEnum
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Enum ImageAlignVertEnum
        Top = 0
        Center = 1
        Bottom = 2
    End Enum

    ''' <summary>A length with its unit ("10mm", "15pt", "12pix", or a number in the document's unit).</summary>
    Public Structure Unit
        Private ReadOnly _value As Double
        Private ReadOnly _units As UnitTypeEnum
        Private ReadOnly _kind As Integer ' 0 value, 1 auto, 2 percent

        Public Sub New(value As Double, units As UnitTypeEnum)
            _value = value : _units = units : _kind = 0
        End Sub

        Private Sub New(value As Double, units As UnitTypeEnum, kind As Integer)
            _value = value : _units = units : _kind = kind
        End Sub

        Public Shared ReadOnly Auto As New Unit(0, UnitTypeEnum.Document, 1)
        Public Shared ReadOnly Empty As New Unit(0, UnitTypeEnum.Document, 0)

        Public ReadOnly Property Value As Double
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property Units As UnitTypeEnum
            Get
                Return _units
            End Get
        End Property

        Public ReadOnly Property IsAuto As Boolean
            Get
                Return _kind = 1
            End Get
        End Property

        ''' <summary>Document units default to inches (C1PrintDocument.DefaultUnit).</summary>
        <ThreadStatic> Friend Shared DocumentUnit As UnitTypeEnum?

        Friend Shared Function PointsPer(u As UnitTypeEnum) As Double
            Select Case u
                Case UnitTypeEnum.Document : Return PointsPer(If(DocumentUnit, UnitTypeEnum.Inch))
                Case UnitTypeEnum.Pixel, UnitTypeEnum.Display : Return 72.0 / 96.0
                Case UnitTypeEnum.Point : Return 1.0
                Case UnitTypeEnum.Inch : Return 72.0
                Case UnitTypeEnum.Mm : Return 72.0 / 25.4
                Case UnitTypeEnum.Cm : Return 72.0 / 2.54
                Case UnitTypeEnum.Pica : Return 12.0
                Case UnitTypeEnum.Twip : Return 1.0 / 20.0
                Case UnitTypeEnum.Himetric : Return 72.0 / 2540.0
            End Select
            Return 72.0
        End Function

        ''' <summary>The length in points (0 for Auto).</summary>
        Friend ReadOnly Property Points As Double
            Get
                If _kind <> 0 Then Return 0
                Return _value * PointsPer(_units)
            End Get
        End Property

        Friend Function PointsOf(parentPoints As Double) As Double
            If _kind = 2 Then Return parentPoints * _value / 100.0
            Return Points
        End Function

        Public Function ConvertUnit(units As UnitTypeEnum) As Double
            Return Points / PointsPer(units)
        End Function

        Public Shared Function Parse(text As String) As Unit
            If text Is Nothing Then Return Empty
            Dim s As String = text.Trim().ToLowerInvariant()
            If s = "" Then Return Empty
            If s = "auto" Then Return Auto
            Dim i As Integer = 0
            While i < s.Length AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c OrElse s(i) = "-"c OrElse s(i) = "+"c OrElse s(i) = ","c OrElse s(i) = "e"c AndAlso i > 0 AndAlso i + 1 < s.Length AndAlso (Char.IsDigit(s(i + 1)) OrElse s(i + 1) = "-"c))
                i += 1
            End While
            Dim num As Double
            Dim numText As String = s.Substring(0, i).Replace(",", ".")
            If Not Double.TryParse(numText, NumberStyles.Float, CultureInfo.InvariantCulture, num) Then
                Throw New FormatException("Invalid unit: " & text)
            End If
            Dim suffix As String = s.Substring(i).Trim()
            Select Case suffix
                Case "" : Return New Unit(num, UnitTypeEnum.Document)
                Case "%" : Return New Unit(num, UnitTypeEnum.Document, 2)
                Case "mm" : Return New Unit(num, UnitTypeEnum.Mm)
                Case "cm" : Return New Unit(num, UnitTypeEnum.Cm)
                Case "in", "inch" : Return New Unit(num, UnitTypeEnum.Inch)
                Case "pt" : Return New Unit(num, UnitTypeEnum.Point)
                Case "pc", "pica" : Return New Unit(num, UnitTypeEnum.Pica)
                Case "tw", "twip", "twips" : Return New Unit(num, UnitTypeEnum.Twip)
                Case "pix", "px" : Return New Unit(num, UnitTypeEnum.Pixel)
                Case "doc" : Return New Unit(num, UnitTypeEnum.Document)
                Case "hm" : Return New Unit(num, UnitTypeEnum.Himetric)
                Case "disp" : Return New Unit(num, UnitTypeEnum.Display)
            End Select
            Throw New FormatException("Invalid unit: " & text)
        End Function

        Public Shared Widening Operator CType(value As Double) As Unit
            Return New Unit(value, UnitTypeEnum.Document)
        End Operator

        Public Shared Widening Operator CType(text As String) As Unit
            Return Parse(text)
        End Operator

        Public Shared Narrowing Operator CType(u As Unit) As Double
            Return u.Value
        End Operator

        Public Shared Operator =(a As Unit, b As Unit) As Boolean
            Return a._kind = b._kind AndAlso Math.Abs(a.Points - b.Points) < 0.000001
        End Operator

        Public Shared Operator <>(a As Unit, b As Unit) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Unit AndAlso CType(obj, Unit) = Me
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Points.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            If _kind = 1 Then Return "auto"
            Dim v As String = _value.ToString(CultureInfo.InvariantCulture)
            If _kind = 2 Then Return v & "%"
            Select Case _units
                Case UnitTypeEnum.Mm : Return v & "mm"
                Case UnitTypeEnum.Cm : Return v & "cm"
                Case UnitTypeEnum.Inch : Return v & "in"
                Case UnitTypeEnum.Point : Return v & "pt"
                Case UnitTypeEnum.Pica : Return v & "pc"
                Case UnitTypeEnum.Twip : Return v & "tw"
                Case UnitTypeEnum.Pixel : Return v & "pix"
                Case UnitTypeEnum.Himetric : Return v & "hm"
                Case UnitTypeEnum.Display : Return v & "disp"
            End Select
            Return v
        End Function
    End Structure

    ''' <summary>A line: width, colour and dash style.</summary>
    Public Class LineDef
        Private _width As Unit
        Private _color As Color
        Private _dashStyle As DashStyle

        Public Sub New()
            Me.New(CType("1pt", Unit), Color.Black, DashStyle.Solid)
        End Sub

        Public Sub New(width As Unit, color As Color)
            Me.New(width, color, DashStyle.Solid)
        End Sub

        Public Sub New(color As Color)
            Me.New(CType("1pt", Unit), color, DashStyle.Solid)
        End Sub

        Public Sub New(width As Unit, color As Color, dashStyle As DashStyle)
            _width = width : _color = color : _dashStyle = dashStyle
        End Sub

        Public Shared ReadOnly Property [Default] As LineDef
            Get
                Return New LineDef()
            End Get
        End Property

        Public ReadOnly Property Width As Unit
            Get
                Return _width
            End Get
        End Property

        Public ReadOnly Property Color As Color
            Get
                Return _color
            End Get
        End Property

        Public ReadOnly Property DashStyle As DashStyle
            Get
                Return _dashStyle
            End Get
        End Property

        Friend ReadOnly Property IsVisible As Boolean
            Get
                Return _color.A > 0 AndAlso _width.Points > 0
            End Get
        End Property
    End Class

    ''' <summary>How an image sits in its rectangle.</summary>
    Public Class ImageAlign
        Public AlignHorz As ImageAlignHorzEnum
        Public AlignVert As ImageAlignVertEnum
        Public BestFit As Boolean
        Public KeepAspectRatio As Boolean
        Public StretchHorz As Boolean
        Public StretchVert As Boolean
        Public TileHorz As Boolean
        Public TileVert As Boolean

        Public Sub New()
            KeepAspectRatio = True
        End Sub

        Public Sub New(alignHorz As ImageAlignHorzEnum, alignVert As ImageAlignVertEnum, bestFit As Boolean, keepAspectRatio As Boolean, stretchHorz As Boolean, stretchVert As Boolean, tile As Boolean)
            Me.AlignHorz = alignHorz : Me.AlignVert = alignVert : Me.BestFit = bestFit
            Me.KeepAspectRatio = keepAspectRatio : Me.StretchHorz = stretchHorz : Me.StretchVert = stretchVert
            TileHorz = tile : TileVert = tile
        End Sub

        Public Shared ReadOnly Property [Default] As ImageAlign
            Get
                Return New ImageAlign(ImageAlignHorzEnum.Left, ImageAlignVertEnum.Top, True, True, False, False, False)
            End Get
        End Property
    End Class

    ''' <summary>Pages to print, 1-based and inclusive.</summary>
    Public Class OutputRange
        Public ReadOnly FromPage As Integer
        Public ReadOnly ToPage As Integer

        Public Sub New(fromPage As Integer, toPage As Integer)
            Me.FromPage = fromPage : Me.ToPage = toPage
        End Sub

        Friend Function Contains(pageNo As Integer) As Boolean
            Return pageNo >= FromPage AndAlso (ToPage <= 0 OrElse pageNo <= ToPage)
        End Function
    End Class

    ''' <summary>Grid lines of a table or borders of an object.</summary>
    Public Class GridLines
        Private ReadOnly _owner As Style
        Friend _top, _bottom, _left, _right, _horz, _vert As LineDef

        Friend Sub New(owner As Style)
            _owner = owner
        End Sub

        Public WriteOnly Property All As LineDef
            Set(value As LineDef)
                _top = value : _bottom = value : _left = value : _right = value : _horz = value : _vert = value
            End Set
        End Property

        Public Property Top As LineDef
            Get
                Return _top
            End Get
            Set(value As LineDef)
                _top = value
            End Set
        End Property
        Public Property Bottom As LineDef
            Get
                Return _bottom
            End Get
            Set(value As LineDef)
                _bottom = value
            End Set
        End Property
        Public Property Left As LineDef
            Get
                Return _left
            End Get
            Set(value As LineDef)
                _left = value
            End Set
        End Property
        Public Property Right As LineDef
            Get
                Return _right
            End Get
            Set(value As LineDef)
                _right = value
            End Set
        End Property
        Public Property Horz As LineDef
            Get
                Return _horz
            End Get
            Set(value As LineDef)
                _horz = value
            End Set
        End Property
        Public Property Vert As LineDef
            Get
                Return _vert
            End Get
            Set(value As LineDef)
                _vert = value
            End Set
        End Property
    End Class

    ''' <summary>Padding or spacing of an object.</summary>
    Public Class Spacing
        Friend _left, _top, _right, _bottom As Unit?

        Public WriteOnly Property All As Unit
            Set(value As Unit)
                _left = value : _top = value : _right = value : _bottom = value
            End Set
        End Property
        Public Property Left As Unit
            Get
                Return If(_left, New Unit(0, UnitTypeEnum.Point))
            End Get
            Set(value As Unit)
                _left = value
            End Set
        End Property
        Public Property Top As Unit
            Get
                Return If(_top, New Unit(0, UnitTypeEnum.Point))
            End Get
            Set(value As Unit)
                _top = value
            End Set
        End Property
        Public Property Right As Unit
            Get
                Return If(_right, New Unit(0, UnitTypeEnum.Point))
            End Get
            Set(value As Unit)
                _right = value
            End Set
        End Property
        Public Property Bottom As Unit
            Get
                Return If(_bottom, New Unit(0, UnitTypeEnum.Point))
            End Get
            Set(value As Unit)
                _bottom = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Style of a document, render object or table part. Elements not set here come from the parent
    ''' (font, text colour, alignment and word wrap are inherited; back colour is not).
    ''' </summary>
    Public Class Style
        Friend Parent As Style
        Private _font As Font
        Private _textColor As Color?
        Private _backColor As Color?
        Private _alignHorz As AlignHorzEnum?
        Private _alignVert As AlignVertEnum?
        Private _wordWrap As Boolean?
        Private _measureTrailingSpaces As Boolean?
        Private _shapeLine As LineDef
        Private ReadOnly _gridLines As GridLines
        Private ReadOnly _padding As New Spacing()

        Public Sub New()
            _gridLines = New GridLines(Me)
        End Sub

        Friend Sub New(parent As Style)
            Me.New()
            Me.Parent = parent
        End Sub

        Public Property Font As Font
            Get
                If _font IsNot Nothing Then Return _font
                If Parent IsNot Nothing Then Return Parent.Font
                Return DefaultFont
            End Get
            Set(value As Font)
                _font = value
            End Set
        End Property

        Friend Shared ReadOnly Property DefaultFont As Font
            Get
                Static f As Font = New Font(FontFamily.GenericSansSerif, 10.0F)
                Return f
            End Get
        End Property

        Public Property FontName As String
            Get
                Return Font.Name
            End Get
            Set(value As String)
                Dim f As Font = Font
                _font = New Font(value, f.SizeInPoints, f.Style, GraphicsUnit.Point, f.GdiCharSet)
            End Set
        End Property

        Public Property FontSize As Single
            Get
                Return Font.SizeInPoints
            End Get
            Set(value As Single)
                Dim f As Font = Font
                _font = New Font(f.FontFamily, value, f.Style, GraphicsUnit.Point, f.GdiCharSet)
            End Set
        End Property

        Private Sub SetFontStyle(flag As FontStyle, isOn As Boolean)
            Dim f As Font = Font
            Dim st As FontStyle = If(isOn, f.Style Or flag, f.Style And Not flag)
            _font = New Font(f.FontFamily, f.SizeInPoints, st, GraphicsUnit.Point, f.GdiCharSet)
        End Sub

        Public Property FontBold As Boolean
            Get
                Return Font.Bold
            End Get
            Set(value As Boolean)
                SetFontStyle(FontStyle.Bold, value)
            End Set
        End Property

        Public Property FontItalic As Boolean
            Get
                Return Font.Italic
            End Get
            Set(value As Boolean)
                SetFontStyle(FontStyle.Italic, value)
            End Set
        End Property

        Public Property TextColor As Color
            Get
                If _textColor.HasValue Then Return _textColor.Value
                If Parent IsNot Nothing Then Return Parent.TextColor
                Return Color.Black
            End Get
            Set(value As Color)
                _textColor = value
            End Set
        End Property

        ''' <summary>Background of this object only (not inherited).</summary>
        Public Property BackColor As Color
            Get
                Return If(_backColor, Color.Empty)
            End Get
            Set(value As Color)
                _backColor = value
            End Set
        End Property

        Friend ReadOnly Property HasBackColor As Boolean
            Get
                Return _backColor.HasValue AndAlso _backColor.Value.A > 0
            End Get
        End Property

        Public Property TextAlignHorz As AlignHorzEnum
            Get
                If _alignHorz.HasValue Then Return _alignHorz.Value
                If Parent IsNot Nothing Then Return Parent.TextAlignHorz
                Return AlignHorzEnum.Left
            End Get
            Set(value As AlignHorzEnum)
                _alignHorz = value
            End Set
        End Property

        Public Property TextAlignVert As AlignVertEnum
            Get
                If _alignVert.HasValue Then Return _alignVert.Value
                If Parent IsNot Nothing Then Return Parent.TextAlignVert
                Return AlignVertEnum.Top
            End Get
            Set(value As AlignVertEnum)
                _alignVert = value
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                If _wordWrap.HasValue Then Return _wordWrap.Value
                If Parent IsNot Nothing Then Return Parent.WordWrap
                Return True
            End Get
            Set(value As Boolean)
                _wordWrap = value
            End Set
        End Property

        Public Property MeasureTrailingSpaces As Boolean
            Get
                If _measureTrailingSpaces.HasValue Then Return _measureTrailingSpaces.Value
                If Parent IsNot Nothing Then Return Parent.MeasureTrailingSpaces
                Return False
            End Get
            Set(value As Boolean)
                _measureTrailingSpaces = value
            End Set
        End Property

        Public Property ShapeLine As LineDef
            Get
                If _shapeLine IsNot Nothing Then Return _shapeLine
                If Parent IsNot Nothing Then Return Parent.ShapeLine
                Return LineDef.Default
            End Get
            Set(value As LineDef)
                _shapeLine = value
            End Set
        End Property

        Public ReadOnly Property GridLines As GridLines
            Get
                Return _gridLines
            End Get
        End Property

        Public ReadOnly Property Padding As Spacing
            Get
                Return _padding
            End Get
        End Property

        ''' <summary>Copies the elements set on another style onto this one (stronger ones last).</summary>
        Friend Sub Overlay(s As Style)
            If s Is Nothing Then Return
            If s._font IsNot Nothing Then _font = s._font
            If s._textColor.HasValue Then _textColor = s._textColor
            If s._backColor.HasValue Then _backColor = s._backColor
            If s._alignHorz.HasValue Then _alignHorz = s._alignHorz
            If s._alignVert.HasValue Then _alignVert = s._alignVert
            If s._wordWrap.HasValue Then _wordWrap = s._wordWrap
            If s._padding._left.HasValue Then _padding._left = s._padding._left
            If s._padding._top.HasValue Then _padding._top = s._padding._top
            If s._padding._right.HasValue Then _padding._right = s._padding._right
            If s._padding._bottom.HasValue Then _padding._bottom = s._padding._bottom
        End Sub
    End Class

    Public Class DocumentInfo
        Public Property Title As String = ""
        Public Property Subject As String = ""
        Public Property Author As String = ""
        Public Property Creator As String = ""
        Public Property Producer As String = ""
        Public Property Keywords As String = ""
        Public Property Company As String = ""
        Public Property Comment As String = ""
        Public Property CreationDate As DateTime = DateTime.Now
    End Class

    ''' <summary>Paper, orientation and margins of the pages.</summary>
    Public Class C1PageSettings
        Private _paperKind As PaperKind = PaperKind.A4
        Private _landscape As Boolean
        Private _width As Unit?
        Private _height As Unit?

        Public Property Color As Boolean = True
        Public Property LeftMargin As Unit = CType("1in", Unit)
        Public Property TopMargin As Unit = CType("1in", Unit)
        Public Property RightMargin As Unit = CType("1in", Unit)
        Public Property BottomMargin As Unit = CType("1in", Unit)

        Public Property PaperKind As PaperKind
            Get
                Return _paperKind
            End Get
            Set(value As PaperKind)
                _paperKind = value : _width = Nothing : _height = Nothing
            End Set
        End Property

        Public Property Landscape As Boolean
            Get
                Return _landscape
            End Get
            Set(value As Boolean)
                _landscape = value
            End Set
        End Property

        ''' <summary>Paper width as laid out (landscape swaps width and height).</summary>
        Public Property Width As Unit
            Get
                Dim s As SizeF = PaperSizeMm()
                Return If(_width, New Unit(If(_landscape, s.Height, s.Width), UnitTypeEnum.Mm))
            End Get
            Set(value As Unit)
                _width = value
            End Set
        End Property

        Public Property Height As Unit
            Get
                Dim s As SizeF = PaperSizeMm()
                Return If(_height, New Unit(If(_landscape, s.Width, s.Height), UnitTypeEnum.Mm))
            End Get
            Set(value As Unit)
                _height = value
            End Set
        End Property

        ''' <summary>Portrait paper size in millimetres.</summary>
        Private Function PaperSizeMm() As SizeF
            Select Case _paperKind
                Case PaperKind.A3 : Return New SizeF(297, 420)
                Case PaperKind.A5 : Return New SizeF(148, 210)
                Case PaperKind.B4 : Return New SizeF(257, 364)
                Case PaperKind.B5 : Return New SizeF(182, 257)
                Case PaperKind.Letter : Return New SizeF(215.9F, 279.4F)
                Case PaperKind.Legal : Return New SizeF(215.9F, 355.6F)
                Case PaperKind.A3Rotated : Return New SizeF(420, 297)
                Case PaperKind.A4Rotated : Return New SizeF(297, 210)
            End Select
            Return New SizeF(210, 297)
        End Function

        ''' <summary>Takes paper, orientation and margins from printer page settings.</summary>
        Public Sub FromPageSettings(ps As PageSettings)
            Try
                If ps.PaperSize IsNot Nothing Then
                    If ps.PaperSize.Kind <> PaperKind.Custom Then
                        PaperKind = ps.PaperSize.Kind
                    Else
                        _width = New Unit(ps.PaperSize.Width / 100.0, UnitTypeEnum.Inch)
                        _height = New Unit(ps.PaperSize.Height / 100.0, UnitTypeEnum.Inch)
                    End If
                End If
                _landscape = ps.Landscape
            Catch
            End Try
        End Sub
    End Class

    Public Class PageLayout
        Private ReadOnly _pageSettings As New C1PageSettings()

        Public ReadOnly Property PageSettings As C1PageSettings
            Get
                Return _pageSettings
            End Get
        End Property

        Public Property PageHeader As RenderObject
        Public Property PageFooter As RenderObject

        ''' <summary>The paper of the layout.</summary>
        Public ReadOnly Property Kind As PageLayoutKindEnum
            Get
                Return CType(CInt(_pageSettings.PaperKind), PageLayoutKindEnum)
            End Get
        End Property
    End Class

End Namespace
