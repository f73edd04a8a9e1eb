' Stand-in for ComponentOne C1.C1Pdf.C1PdfDocument: the members the parts use (text measuring in points and the
' designer's settings).

Namespace C1.C1Pdf

    Public Class PdfDocumentInfo
        Public Property Author As String = ""
        Public Property CreationDate As DateTime = DateTime.Now
        Public Property Creator As String = ""
        Public Property Keywords As String = ""
        Public Property Producer As String = ""
        Public Property Subject As String = ""
        Public Property Title As String = ""
    End Class

    Public Enum RotateAngleEnum
        Zero = 0
    End Enum

    Public Class C1PdfDocument
        Inherits Component

        Private ReadOnly _info As New PdfDocumentInfo()
        Private Shared _measureBitmap As Bitmap
        Private Shared ReadOnly _lock As New Object()

        Public Sub New()
        End Sub

        Public ReadOnly Property DocumentInfo As PdfDocumentInfo
            Get
                Return _info
            End Get
        End Property

        Public Property MaxHeaderBookmarkLevel As Integer
        Public Property PdfVersion As String = "1.3"
        Public Property RefDC As Object
        Public Property RotateAngle As RotateAngleEnum
        Public Property UseFastTextOut As Boolean = True
        Public Property UseFontShaping As Boolean = True

        ''' <summary>Size of a one-line text in the font, in points.</summary>
        Public Function MeasureString(text As String, font As Font) As SizeF
            Return MeasureString(text, font, Single.MaxValue)
        End Function

        ''' <summary>Size of text wrapped to a width (points), in points.</summary>
        Public Function MeasureString(text As String, font As Font, width As Single) As SizeF
            SyncLock _lock
                If _measureBitmap Is Nothing Then _measureBitmap = New Bitmap(1, 1)
                ' Measured in pixels and turned into points (libgdiplus measures in pixels whatever the page unit).
                Using g As Graphics = Graphics.FromImage(_measureBitmap)
                    g.PageUnit = GraphicsUnit.Pixel
                    Dim k As Single = g.DpiX / 72.0F
                    Using sf As New StringFormat(StringFormat.GenericTypographic)
                        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
                        If width >= Single.MaxValue / 2 Then sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
                        Dim s As SizeF = g.MeasureString(If(text, ""), font, New SizeF(Math.Min(width * k, 1000000.0F), 1000000.0F), sf)
                        Return New SizeF(s.Width / k, Math.Max(s.Height, font.GetHeight(g)) / k)
                    End Using
                End Using
            End SyncLock
        End Function
    End Class

End Namespace
