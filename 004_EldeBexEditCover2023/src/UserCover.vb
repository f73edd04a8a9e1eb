Friend Class UserCover

    Friend Event MouseUp(Sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Friend Event MouseDown(Sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Friend Event MouseMove(Sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Friend Event KeyDown(Sender As Object, e As System.Windows.Forms.KeyEventArgs)
    Friend Event DblClick(Sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' Gate for painting: the Paint handler draws nothing while it is False, ZoomPer clears it
    ''' while it changes sizes, and the eAutoHeightMode branch of Value forces it True around its
    ''' reset of Y2.
    ''' </summary>
    Private mbRedraw As Boolean
    Private msDefaultFont As String
    Private msPrintText As String
    Private msTableColText As String
    Private msTableColWidth As String
    Private msSyubetu99Text As String
    Private msBmpFile As String
    ''' <summary>
    ''' Direction of a single line, copied from the Align value when the kind is eLine; ShowLine
    ''' uses it to pick which diagonal the line runs along, and ZoomPer checks it before a large
    ''' zoom-out.
    ''' </summary>
    Private mnLineMuki As Integer
    Private mlCtrID As Integer
    ''' <summary>
    ''' Display scale applied to unzoomed pixel values, where 1 means 100%, so a 100-pixel width
    ''' shows as 150 at 1.5. It is also the divisor when ShowPos and Height values are turned back
    ''' into unzoomed pixels and twips, so it has to stay non-zero.
    ''' </summary>
    Private mcZoomPer As Decimal
    ''' <summary>
    ''' Paper limits in the same scale as the ShowPos values, read only by CheckCtrPos, which clamps
    ''' positions only when both width and height are above zero.
    ''' </summary>
    Private mlPaperWidth As Integer
    Private mlPaperHeight As Integer
    Private mlBorderStyle As Integer
    Private mlCtrBorderStyle As Integer
    Private mbCheckedCtrSize As Boolean
    ''' <summary>
    ''' Drawing cursor shared by ShowText, PrintTextAvg and PrintUnderLine: ShowText resets Y to 0,
    ''' each printed line and each underline moves it down, so within one paint these routines must
    ''' run in that order for lines to stack correctly.
    ''' </summary>
    Private mwCurrentX As Single
    Private mwCurrentY As Single
    Private mnBackColor As Integer
    Private mnBorderColor As Color
    Private mnBorderStyle As Drawing2D.DashStyle
    ''' <summary>
    ''' Re-entry guard for ShowText: set while a text paint is running, so a nested paint triggered
    ''' by a Width or Height change inside ShowText returns at once instead of drawing twice.
    ''' </summary>
    Private mbNotPaint As Boolean
    ''''' 追加
    Private mnPtn1 As Integer
    Private mnPtn2 As Integer
    Private msPtn_Nm As String  'パターン名称
    Private mnPtn3 As Integer
    Private mnFlg As Integer
    Private mnKind As mdlMain.genumCoverItemKind
    Private msData As String
    Private msFont As String
    Private mwFontSize As Single
    Private mbFontBold As Boolean
    Private mcX1 As Decimal     'X1座標　ピクセル値
    Private mcY1 As Decimal     'Y1座標　ピクセル値
    Private mcX2 As Decimal     'X2座標  ピクセル値
    Private mcY2 As Decimal     'Y2座標　ピクセル値
    Private mnLines As Integer  '行数
    Private mnAlign As Integer  '配置
    Private mnLineStyle As Integer  '線の種類
    Private msSData1 As String
    Private msSData2 As String
    Private msSData3 As String
    Private msSData4 As String
    Private mnS_Data5 As Integer
    Private mnUnderLine As Integer  'アンダーライン
    Private mbFontItalic As Boolean
    Private mnForeColor As Integer
    Private mbProtect As Boolean
    Private mnLogo As Integer
    Private mnItemZOrder As Integer
    ''' <summary>
    ''' Millimetre copies of the coordinates, recomputed from twips and rounded to one decimal each
    ''' time the twip value changes, so reading them back can differ slightly from what was written.
    ''' </summary>
    Private mcX1mm As Decimal
    Private mcY1mm As Decimal
    Private mcX2mm As Decimal
    Private mcY2mm As Decimal
    Private mcX1Pixel As Decimal
    Private mcY1Pixel As Decimal
    Private mcX2Pixel As Decimal
    Private mcY2Pixel As Decimal
    ''' <summary>
    ''' Twip coordinates are the master values: every coordinate setter ends by storing a twip
    ''' value, and the mm, pixel and ShowPos copies are all recomputed from it in the third pass of
    ''' the Value setter.
    ''' </summary>
    Private mcX1Twip As Decimal
    Private mcY1Twip As Decimal
    Private mcX2Twip As Decimal
    Private mcY2Twip As Decimal
    ''' <summary>
    ''' Zoomed on-screen values equal to the unzoomed pixel value times mcZoomPer, rounded by CInt;
    ''' X2 and Y2 act as width and height here, since Width and Height are set from X2ShowPos and
    ''' Y2ShowPos.
    ''' </summary>
    Private mcX1ShowPos As Integer
    Private mcY1ShowPos As Integer
    Private mcX2ShowPos As Integer
    Private mcY2ShowPos As Integer
    ''' <summary>
    ''' Unzoomed height taken from the control's real size, needed because mcY2 stays zero for
    ''' auto-height items; the twip version is what eAutoHeightMode writes back as a fixed Y2 when
    ''' automatic height is switched off.
    ''' </summary>
    Private mcY2ShowPosReal As Integer
    Private mcY2ShowPosRealTwip As Decimal
    ''' <summary>
    ''' When 1, eTextDB items show their title in corner brackets instead of their data, both when
    ''' painted by ShowText and when measured by GetHeigthAutoCalc, so size and drawing agree.
    ''' </summary>
    Private mnShowTextMode As Integer
    Private msItemTitle As String
    ''' <summary>
    ''' True when the height follows the text; besides being set through Value, ShowText re-derives
    ''' it on every paint from whether mcY2 is zero.
    ''' </summary>
    Private mbAutoHeightMode As Boolean
    Private mnGridCols As Integer
    Private mnGridRows As Integer
    Private mnGridFixedRows As Integer
    Private mnGridMerge As Integer
    Private mnGridDataMode As Integer
    Private mnGridProp As Integer

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
        ' Defaults are applied after InitializeComponent because UserControl_Initialize sets a
        ' tooltip on imgNone, which has to exist by then.
        UserControl_Initialize()
    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　初期設定および終端処理
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub UserControl_Terminate()
        On Error Resume Next

        ' Releases the reference to the displayed bitmap; any error is cleared so teardown does
        ' not throw.
        img.Image = Nothing

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　プロパティ
    '■■■■■■■■■■■■■■■■■■■■
    ' mulitiLineプロパティ(Long)
    '　機能：mulitiLine
    Friend ReadOnly Property MulitiLine(Optional ByVal sData As String = "") As Boolean

        Get
            On Error Resume Next

            ' Only items whose class, as returned by mdlProc.ClassifyKind, is eTextDB or eText
            ' report True; ShowText and GetHeigthAutoCalc wrap text only when this is True, so
            ' lines, tables and pictures are drawn without wrapping.
            Select Case mdlProc.ClassifyKind(mnKind)        '***UPD ADD 2021/04/01

                Case mdlMain.genumCoverItemKind.eLine       'A
                    MulitiLine = False

                Case mdlMain.genumCoverItemKind.eTextDB, mdlMain.genumCoverItemKind.eText       'T★
                    MulitiLine = True

                Case mdlMain.genumCoverItemKind.eGridT      'G
                    MulitiLine = False

                Case mdlMain.genumCoverItemKind.ePicture    'P
                    MulitiLine = False

                Case Else
                    MulitiLine = False

            End Select

            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Get


    End Property
    ' MousePointerプロパティ(Long)
    '　機能：マウスポインター
    Friend Property MousePointer() As Cursor

        Get
            On Error Resume Next
            MousePointer = Me.Cursor

            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Get


        Set(ByVal Value As Cursor)
            On Error Resume Next
            Me.Cursor = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' IDプロパティ(Long)
    '　機能：ＩＤ(Long)
    Friend Property ID() As Integer

        Get
            On Error Resume Next
            ' Caller-assigned identifier; this class only stores and returns it and never reads it
            ' itself.
            ID = mlCtrID

            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Get


        Set(ByVal Value As Integer)
            On Error Resume Next
            mlCtrID = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' X1プロパティ( Decimal)
    '　機能：X1
    Friend ReadOnly Property X1() As Decimal

        Get
            ' Unzoomed pixel values with no setter of their own; writing goes through Value(eX1)
            ' and the like, which converts to twips and refreshes every other unit and the control
            ' size.
            X1 = mcX1

        End Get

    End Property
    ' Y1プロパティ(Decimal)
    '　機能：Y1
    Friend ReadOnly Property Y1() As Decimal

        Get
            Y1 = mcY1

        End Get

    End Property
    ' X2プロパティ(Decimal)
    '　機能：X2
    Friend ReadOnly Property X2() As Decimal

        Get
            X2 = mcX2

        End Get

    End Property
    ' Y2プロパティ(Decimal)
    '　機能：Y2
    Friend ReadOnly Property Y2() As Decimal

        Get
            Y2 = mcY2

        End Get

    End Property
    ' X1mmプロパティ(Decimal)
    '　機能：X1mm
    Friend Property X1mm() As Decimal

        Get

            X1mm = mcX1mm

        End Get

        Set(ByVal Value As Decimal)

            ' Routed through Value so the millimetre value is converted to twips, after which the
            ' twip setter recomputes pixels, ShowPos and the rounded mm copy that this getter then
            ' returns.
            Me.Value(mdlMain.genumCovProp.eX1mm) = Value

        End Set

    End Property
    ' Y1mmプロパティ(Decimal)
    '　機能：Y1mm
    Friend Property Y1mm() As Decimal

        Get

            Y1mm = mcY1mm

        End Get

        Set(ByVal Value As Decimal)

            ' Same route as X1mm: the value becomes twips and Y1, Y1ShowPos and a rounded Y1mm
            ' follow from them.
            Me.Value(mdlMain.genumCovProp.eY1mm) = Value

        End Set

    End Property
    ' X2mmプロパティ(Decimal)
    '　機能：X2mm
    Friend Property X2mm() As Decimal

        Get

            X2mm = mcX2mm

        End Get

        Set(ByVal Value As Decimal)

            ' Goes through the X2 twip path, so protect-mode size limits and the control Width
            ' update apply to it as well.
            Me.Value(mdlMain.genumCovProp.eX2mm) = Value

        End Set

    End Property
    ' Y2mmプロパティ(Decimal)
    '　機能：Y2mm
    Friend Property Y2mm() As Decimal

        Get

            Y2mm = mcY2mm

        End Get

        Set(ByVal Value As Decimal)

            ' Goes through the Y2 twip path; zero asks for automatic height on text and picture
            ' items, and protect mode may override the value.
            Me.Value(mdlMain.genumCovProp.eY2mm) = Value

        End Set

    End Property
    ' X1Inchプロパティ(Double)
    '　機能：X1Inch
    Friend ReadOnly Property X1Inch() As Double

        Get

            ' Derived from the rounded mm copy at 25.4 mm per inch, so 50.8 mm gives 2.0 and the
            ' result carries the 0.1 mm rounding.
            X1Inch = mcX1mm / 25.4

        End Get


    End Property

    ' Y1Inchプロパティ(Double)
    '　機能：Y1Inch
    Friend ReadOnly Property Y1Inch() As Double

        Get

            Y1Inch = mcY1mm / 25.4

        End Get


    End Property

    ' X2Inchプロパティ(Double)
    '　機能：X2Inch
    Friend ReadOnly Property X2Inch() As Double

        Get

            X2Inch = mcX2mm / 25.4

        End Get


    End Property
    ' Y2Inchプロパティ(Double)
    '　機能：Y2Inch
    Friend ReadOnly Property Y2Inch() As Double

        Get

            Y2Inch = mcY2mm / 25.4


        End Get


    End Property
    ' X1Twipプロパティ(Decimal)
    '　機能：X1Twip
    Friend Property X1Twip() As Decimal


        Get

            X1Twip = mcX1Twip

        End Get

        Set(ByVal Value As Decimal)

            ' Setting twips directly is the shortest path: Value stores the number and at once
            ' recomputes the mm, pixel and ShowPos copies without any unit chaining.
            Me.Value(mdlMain.genumCovProp.eX1Twip) = Value

        End Set

    End Property
    ' Y1Twipプロパティ(Decimal)
    '　機能：Y1Twip
    Friend Property Y1Twip() As Decimal


        Get

            Y1Twip = mcY1Twip


        End Get

        Set(ByVal Value As Decimal)

            Me.Value(mdlMain.genumCovProp.eY1Twip) = Value

        End Set

    End Property
    ' X2Twipプロパティ(Decimal)
    '　機能：X2Twip
    Friend Property X2Twip() As Decimal

        Get

            X2Twip = mcX2Twip

        End Get

        Set(ByVal Value As Decimal)

            Me.Value(mdlMain.genumCovProp.eX2Twip) = Value

        End Set

    End Property
    ' Y2Twipプロパティ(Decimal)
    '　機能：Y2Twip
    Friend Property Y2Twip() As Decimal

        Get

            Y2Twip = mcY2Twip

        End Get

        Set(ByVal Value As Decimal)

            ' Zero asks for automatic height on non-line items; in protect mode
            ' CheckProtectCtrSize may replace the value first, for text always with zero.
            Me.Value(mdlMain.genumCovProp.eY2Twip) = Value

        End Set

    End Property
    ' X1ShowPosプロパティ(Long)
    '　機能：X1ShowPos
    Friend Property X1ShowPos() As Integer

        Get

            X1ShowPos = mcX1ShowPos

        End Get

        Set(ByVal Value As Integer)

            ' A zoomed screen value is divided by mcZoomPer before conversion: at zoom 2 a ShowPos
            ' of 300 becomes 150 pixels and then twips, and X1ShowPos is recomputed from those
            ' twips, which can differ by CInt rounding.
            Me.Value(mdlMain.genumCovProp.eX1ShowPos) = Value

        End Set

    End Property
    ' Y1ShowPosプロパティ(Long)
    '　機能：Y1ShowPos
    Friend Property Y1ShowPos() As Integer

        Get

            Y1ShowPos = mcY1ShowPos

        End Get

        Set(ByVal Value As Integer)

            Me.Value(mdlMain.genumCovProp.eY1ShowPos) = Value

        End Set

    End Property
    ' X2ShowPosプロパティ(Long)
    '　機能：X2ShowPos
    Friend Property X2ShowPos() As Integer

        Get

            X2ShowPos = mcX2ShowPos

        End Get

        Set(ByVal Value As Integer)

            Me.Value(mdlMain.genumCovProp.eX2ShowPos) = Value

        End Set

    End Property
    ' Y2ShowPosプロパティ(Long)
    '　機能：Y2ShowPos
    Friend Property Y2ShowPos() As Integer

        Get

            Y2ShowPos = mcY2ShowPos

        End Get

        Set(ByVal Value As Integer)

            Me.Value(mdlMain.genumCovProp.eY2ShowPos) = Value

        End Set

    End Property
    ' Y2ShowPosRealTwipプロパティ(Long)
    '　機能：Y2ShowPosRealTwip
    Friend ReadOnly Property Y2ShowPosRealTwip() As Decimal

        Get

            ' Unzoomed height in twips as measured from the control's real Height, kept up to date
            ' by ZoomPer, the Y2 twip setter and GetHeigthAutoCalc.
            Y2ShowPosRealTwip = mcY2ShowPosRealTwip

        End Get

    End Property
    ' Kindプロパティ(eCoverItemKindType)
    '　機能：設定
    Friend Property Kind() As mdlMain.genumCoverItemKind

        Get

            Kind = mnKind

        End Get

        Set(ByVal Value As mdlMain.genumCoverItemKind)

            ' Changing the kind hides both picture boxes; imgNone becomes visible again only
            ' through ShowPictureNone, which BmpFile and SetImage call.
            Me.Value(mdlMain.genumCovProp.eKind) = Value

        End Set

    End Property
    ' Flgプロパティ(Long)
    '　機能：設定
    Friend Property Flg() As Integer

        Get

            Flg = mnFlg

        End Get

        Set(ByVal Value As Integer)

            ' For eLine items the flag decides between a single line (eplLines) and a box; IsLine
            ' and ShowLine both branch on it.
            Me.Value(mdlMain.genumCovProp.eFlg) = Value

        End Set

    End Property
    ' Dataプロパティ(String)
    '　機能：設定
    Friend Property Data() As String

        Get

            Data = msData

        End Get

        Set(ByVal Value As String)

            ' Ignored with a beep while Protect is on; for picture items Value keeps only the file
            ' name part of what is written.
            Me.Value(mdlMain.genumCovProp.eData) = Value

        End Set

    End Property
    ' Alignプロパティ(String)
    '　機能：設定
    Friend Property Align() As Integer

        Get

            Align = mnAlign

        End Get

        Set(ByVal Value As Integer)

            ' For eLine items the same number also becomes the line direction mnLineMuki, so
            ' alignment and direction share one stored value.
            Me.Value(mdlMain.genumCovProp.eAlign) = Value

        End Set

    End Property
    ' FontNameプロパティ(String)
    '　機能：設定
    Friend Property FontName() As String

        Get

            FontName = msFont

        End Get

        Set(ByVal Value As String)

            Me.Value(mdlMain.genumCovProp.eFont) = Value

        End Set

    End Property
    ' FontSizeプロパティ(Long)
    '　機能：設定
    Friend Property FontSize() As Single

        Get

            FontSize = mwFontSize

        End Get

        Set(ByVal Value As Single)

            ' In protect mode sizes below 8 are raised to 8, the box widens to fit the text in the
            ' new font, and the height is recalculated.
            Me.Value(mdlMain.genumCovProp.eFontSize) = Value

        End Set

    End Property
    ' FontBoldプロパティ(Boolean)
    '　機能：設定
    Friend Property FontBold() As Boolean

        Get

            FontBold = mbFontBold

        End Get

        Set(ByVal Value As Boolean)

            Me.Value(mdlMain.genumCovProp.eFontBold) = Value

        End Set

    End Property
    ' FontItalicプロパティ(Boolean)
    '　機能：設定
    Friend Property FontItalic() As Boolean

        Get

            FontItalic = mbFontItalic

        End Get

        Set(ByVal Value As Boolean)

            Me.Value(mdlMain.genumCovProp.eFontItalic) = Value

        End Set

    End Property
    ' Protectプロパティ(Long)
    '　機能：設定
    Friend Property Protect() As Boolean

        Get

            Protect = mbProtect

        End Get

        Set(ByVal Value As Boolean)

            ' Setting Protect is the one Value call that does not reach ShowDoc, though the other
            ' closing steps still run.
            Me.Value(mdlMain.genumCovProp.eProtect) = Value

        End Set

    End Property
    ' ItemZOrderプロパティ(Long)
    '　機能：設定
    Friend Property ItemZOrder() As Integer

        Get

            ItemZOrder = mnItemZOrder

        End Get

        Set(ByVal Value As Integer)

            Me.Value(mdlMain.genumCovProp.eItemZOrder) = Value

        End Set

    End Property
    ' S_Data5プロパティ(Long)
    '　機能：設定
    Friend Property SData5() As Integer
        Get
            SData5 = mnS_Data5

        End Get

        Set(ByVal Value As Integer)

            ' A value of 2 makes ShowPicture return before drawing anything.
            Me.Value(mdlMain.genumCovProp.eSData5) = Value

        End Set

    End Property
    ' Valueプロパティ(Long)
    '　機能：設定
    Friend Property Value(ByVal eProperty As mdlMain.genumCovProp) As Object

        Get
            On Error Resume Next
            ' Returns the stored field for the given property; properties not listed fall through
            ' and return Nothing, and the ShowPos and Real entries return their cached values
            ' without recomputing them.
            Select Case eProperty

                Case mdlMain.genumCovProp.ePtn1
                    Value = mnPtn1

                Case mdlMain.genumCovProp.ePtn2
                    Value = mnPtn2

                Case mdlMain.genumCovProp.ePtn_Nm
                    Value = msPtn_Nm

                Case mdlMain.genumCovProp.ePtn3
                    Value = mnPtn3

                Case mdlMain.genumCovProp.eFlg
                    Value = mnFlg

                Case mdlMain.genumCovProp.eKind
                    Value = mnKind

                Case mdlMain.genumCovProp.eData 'ソースデータ
                    Value = msData


                Case mdlMain.genumCovProp.eFont
                    Value = msFont

                Case mdlMain.genumCovProp.eFontSize
                    Value = mwFontSize


                Case mdlMain.genumCovProp.eFontBold
                    Value = mbFontBold

                Case mdlMain.genumCovProp.eX1
                    Value = mcX1

                Case mdlMain.genumCovProp.eY1
                    Value = mcY1

                Case mdlMain.genumCovProp.eX2
                    Value = mcX2

                Case mdlMain.genumCovProp.eY2
                    Value = mcY2

                Case mdlMain.genumCovProp.eLines
                    Value = mnLines

                Case mdlMain.genumCovProp.eAlign
                    Value = mnAlign

                Case mdlMain.genumCovProp.eLineStyle
                    Value = mnLineStyle

                Case mdlMain.genumCovProp.eSData1
                    Value = msSData1

                Case mdlMain.genumCovProp.eSData2
                    Value = msSData2

                Case mdlMain.genumCovProp.eSData3
                    Value = msSData3

                Case mdlMain.genumCovProp.eSData4
                    Value = msSData4

                Case mdlMain.genumCovProp.eSData5
                    Value = mnS_Data5

                Case mdlMain.genumCovProp.eUnderLine
                    Value = mnUnderLine

                Case mdlMain.genumCovProp.eFontItalic
                    Value = mbFontItalic

                Case mdlMain.genumCovProp.eForeColor
                    Value = mnForeColor

                Case mdlMain.genumCovProp.eProtect
                    Value = mbProtect

                Case mdlMain.genumCovProp.eLogo
                    Value = mnLogo

                Case mdlMain.genumCovProp.eItemZOrder
                    Value = mnItemZOrder

                Case mdlMain.genumCovProp.eX1mm
                    Value = mcX1mm

                Case mdlMain.genumCovProp.eY1mm
                    Value = mcY1mm

                Case mdlMain.genumCovProp.eX2mm
                    Value = mcX2mm

                Case mdlMain.genumCovProp.eY2mm
                    Value = mcY2mm

                Case mdlMain.genumCovProp.eX1Twip
                    Value = mcX1Twip

                Case mdlMain.genumCovProp.eY1Twip
                    Value = mcY1Twip

                Case mdlMain.genumCovProp.eX2Twip
                    Value = mcX2Twip

                Case mdlMain.genumCovProp.eY2Twip
                    Value = mcY2Twip

                Case mdlMain.genumCovProp.eX1ShowPos
                    Value = mcX1ShowPos

                Case mdlMain.genumCovProp.eY1ShowPos
                    Value = mcY1ShowPos

                Case mdlMain.genumCovProp.eX2ShowPos
                    Value = mcX2ShowPos

                Case mdlMain.genumCovProp.eY2ShowPos
                    Value = mcY2ShowPos
                Case mdlMain.genumCovProp.eY2ShowPosReal
                    Value = mcY2ShowPosReal

                Case mdlMain.genumCovProp.eY2ShowPosRealTwip
                    Value = mcY2ShowPosRealTwip
                Case mdlMain.genumCovProp.eShowTextMode
                    Value = mnShowTextMode

                Case mdlMain.genumCovProp.eItemTitle
                    Value = msItemTitle

                Case mdlMain.genumCovProp.eAutoHeightMode
                    Value = mbAutoHeightMode

                Case mdlMain.genumCovProp.eGridCols
                    Value = mnGridCols

                Case mdlMain.genumCovProp.eGridRows
                    Value = mnGridRows

                Case mdlMain.genumCovProp.eGridFixedRows
                    Value = mnGridFixedRows

                Case mdlMain.genumCovProp.eGridMerge
                    Value = mnGridMerge

                Case mdlMain.genumCovProp.eGridDataMode
                    Value = mnGridDataMode


            End Select


            If Err.Number <> 0 Then

                Err.Clear()

            End If
        End Get

        Set(ByVal Value As Object)

            Dim twData As Decimal


            On Error Resume Next
            ' The setter runs in four passes: store the converted input, apply corrections or
            ' chain into a twip setter, derive the other units and the control size from twips,
            ' then rebuild the font; the unit setters leave after the second pass because the
            ' chained twip call has already run the rest.
            Select Case eProperty

                Case mdlMain.genumCovProp.ePtn1
                    ' Each input is passed through the mdlProc helper that matches the field's
                    ' type before it is stored.
                    mnPtn1 = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.ePtn2
                    mnPtn2 = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.ePtn_Nm
                    msPtn_Nm = mdlProc.ThatsNull(Value)

                Case mdlMain.genumCovProp.ePtn3
                    mnPtn3 = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eFlg
                    mnFlg = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eKind
                    mnKind = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eData 'ソースデータ
                    ' A protected item's data cannot change: the beep and Exit Property skip every
                    ' later pass, including the auto-height, redraw and CheckCtrPos steps.
                    If mbProtect Then Beep() : Exit Property
                    msData = mdlProc.ThatsNull(Value)


                Case mdlMain.genumCovProp.eFont
                    msFont = mdlProc.ThatsNull(Value)


                Case mdlMain.genumCovProp.eFontSize
                    ' 文字サイズセット（汎用）
                    mwFontSize = mdlProc.ThatsNullNumSingle(Value)

                Case mdlMain.genumCovProp.eFontBold
                    mbFontBold = mdlProc.ThatsNullBln(Value, False)
                Case mdlMain.genumCovProp.eX1
                    mcX1 = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eY1
                    mcY1 = mdlProc.ThatsNullNum(Value)


                Case mdlMain.genumCovProp.eX2
                    mcX2 = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eY2
                    mcY2 = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eLines
                    mnLines = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eAlign
                    mnAlign = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eLineStyle
                    mnLineStyle = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eSData1
                    msSData1 = mdlProc.ThatsNull(Value)

                Case mdlMain.genumCovProp.eSData2
                    msSData2 = mdlProc.ThatsNull(Value)

                Case mdlMain.genumCovProp.eSData3
                    msSData3 = mdlProc.ThatsNull(Value)

                Case mdlMain.genumCovProp.eSData4
                    msSData4 = mdlProc.ThatsNull(Value)

                Case mdlMain.genumCovProp.eSData5
                    mnS_Data5 = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eUnderLine
                    mnUnderLine = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eFontItalic
                    mbFontItalic = mdlProc.ThatsNullBln(Value, False)

                Case mdlMain.genumCovProp.eForeColor
                    mnForeColor = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eProtect
                    mbProtect = mdlProc.ThatsNullBln(Value, False)

                Case mdlMain.genumCovProp.eLogo
                    mnLogo = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eItemZOrder
                    mnItemZOrder = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eX1mm
                    mcX1mm = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eY1mm
                    mcY1mm = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eX2mm
                    mcX2mm = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eY2mm
                    mcY2mm = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eX1Twip
                    mcX1Twip = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eY1Twip
                    mcY1Twip = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eX2Twip
                    mcX2Twip = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eY2Twip
                    mcY2Twip = mdlProc.ThatsNullNum(Value)

                Case mdlMain.genumCovProp.eX1ShowPos
                    mcX1ShowPos = mdlProc.ThatsNullInt(Value)


                Case mdlMain.genumCovProp.eY1ShowPos
                    mcY1ShowPos = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eX2ShowPos
                    mcX2ShowPos = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eY2ShowPos
                    mcY2ShowPos = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eShowTextMode
                    mnShowTextMode = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eItemTitle
                    msItemTitle = mdlProc.ThatsNull(Value)

                Case mdlMain.genumCovProp.eAutoHeightMode
                    mbAutoHeightMode = mdlProc.ThatsNullBln(Value, False)

                Case mdlMain.genumCovProp.eGridCols
                    mnGridCols = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eGridRows
                    mnGridRows = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eGridFixedRows
                    mnGridFixedRows = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eGridMerge
                    mnGridMerge = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eGridDataMode
                    mnGridDataMode = mdlProc.ThatsNullInt(Value)

            End Select


            ' Second pass: corrections and unit chaining that depend on the value just stored.
            Select Case eProperty

                Case mdlMain.genumCovProp.eFontSize '文字サイズセット（汎用）
                    ' Protected text may not shrink below 8 points; for example 6 becomes 8 with a
                    ' beep.
                    If mbProtect Then
                        If mwFontSize < 8 Then
                            mwFontSize = 8
                            Beep()
                        End If
                    End If

                Case mdlMain.genumCovProp.eX1Twip, mdlMain.genumCovProp.eY1Twip
                    ' The first pass already stored this value; here it is taken again through
                    ' CDec and the numeric helper and written back to the same field.
                    twData = CDec(Value)

                    If eProperty = mdlMain.genumCovProp.eX1Twip Then
                        mcX1Twip = mdlProc.ThatsNullNum(twData)
                    Else
                        mcY1Twip = mdlProc.ThatsNullNum(twData)
                    End If

                Case mdlMain.genumCovProp.eX2Twip, mdlMain.genumCovProp.eY2Twip
                    twData = mdlProc.ThatsNullNum(Value)


                    ' Protect mode may adjust the size; a result of -1 skips the write-back below
                    ' and leaves the value from the first pass in place.
                    If mbProtect Then

                        ' CInt makes the checked size a whole number of twips before the limits
                        ' are applied.
                        twData = CheckProtectCtrSize(eProperty, CInt(twData))

                    End If


                    If twData <> -1 Then

                        If eProperty = mdlMain.genumCovProp.eX2Twip Then
                            mcX2Twip = mdlProc.ThatsNullNum(twData)
                        Else
                            mcY2Twip = mdlProc.ThatsNullNum(twData)
                            ' A zero height on a text or picture item means automatic height: the
                            ' pixel height is reset from the zero twips and GetHeigthAutoCalc,
                            ' which only acts while mcY2Twip is zero, sizes the control to its
                            ' text.
                            If mcY2Twip = 0 AndAlso IsLine() = mdlMain.genumCoverItemLineFlg.eNone Then
                                mcY2 = mdlProc.GetScaleTwipsToPixels(mcY2Twip)
                                GetHeigthAutoCalc()
                            End If
                        End If
                    End If

                Case mdlMain.genumCovProp.eData 'データ
                    'ソースデータ
                    If mnKind = mdlMain.genumCoverItemKind.ePicture Then
                        ' Pictures keep only the file name: a value such as dir\sub\pic.bmp is cut
                        ' after the last backslash to pic.bmp, while a value without a backslash
                        ' stays as it is.
                        If InStr(msData, "\") > 0 Then
                            msData = Mid(msData, InStrRev(msData, "\") + 1)
                        End If
                    End If

                Case mdlMain.genumCovProp.eUnderLine
                    ' An underline change alters the needed height, so items with no fixed height
                    ' are measured again.
                    If mcY2 = 0 Then

                        GetHeigthAutoCalc()

                    End If

                Case mdlMain.genumCovProp.eX1mm
                    ' Chains into the twip setter, which runs the remaining passes; Return ends
                    ' this outer call so those passes, ShowDoc and CheckCtrPos do not run a second
                    ' time.
                    Me.Value(mdlMain.genumCovProp.eX1Twip) = mdlProc.GetScaleMmToTwips(mcX1mm)
                    Return

                Case mdlMain.genumCovProp.eY1mm
                    Me.Value(mdlMain.genumCovProp.eY1Twip) = mdlProc.GetScaleMmToTwips(mcY1mm)
                    Return

                Case mdlMain.genumCovProp.eX2mm
                    Me.Value(mdlMain.genumCovProp.eX2Twip) = mdlProc.GetScaleMmToTwips(mcX2mm)
                    Return

                Case mdlMain.genumCovProp.eY2mm
                    Me.Value(mdlMain.genumCovProp.eY2Twip) = mdlProc.GetScaleMmToTwips(mcY2mm)
                    Return

                Case mdlMain.genumCovProp.eX1
                    ' Pixel input is unzoomed, so 100 pixels become GetScalePixelsToTwips(100)
                    ' whatever the current zoom; the twip setter then rebuilds X1ShowPos from it.
                    Me.Value(mdlMain.genumCovProp.eX1Twip) = mdlProc.GetScalePixelsToTwips(mcX1)
                    Return

                Case mdlMain.genumCovProp.eY1
                    Me.Value(mdlMain.genumCovProp.eY1Twip) = mdlProc.GetScalePixelsToTwips(mcY1)
                    Return

                Case mdlMain.genumCovProp.eX2
                    Me.Value(mdlMain.genumCovProp.eX2Twip) = mdlProc.GetScalePixelsToTwips(mcX2)
                    Return

                Case mdlMain.genumCovProp.eY2
                    Me.Value(mdlMain.genumCovProp.eY2Twip) = mdlProc.GetScalePixelsToTwips(mcY2)
                    Return

                Case mdlMain.genumCovProp.eX1ShowPos
                    ' Zoomed screen input is unzoomed first: at zoom 1.5 a ShowPos of 150 becomes
                    ' 100 pixels and then twips.
                    Me.Value(mdlMain.genumCovProp.eX1Twip) = mdlProc.GetScalePixelsToTwips(mcX1ShowPos / mcZoomPer)
                    Return

                Case mdlMain.genumCovProp.eY1ShowPos
                    Me.Value(mdlMain.genumCovProp.eY1Twip) = mdlProc.GetScalePixelsToTwips(mcY1ShowPos / mcZoomPer)
                    Return


                Case mdlMain.genumCovProp.eX2ShowPos
                    Me.Value(mdlMain.genumCovProp.eX2Twip) = mdlProc.GetScalePixelsToTwips(mcX2ShowPos / mcZoomPer)
                    'Y2未設定
                    Return

                Case mdlMain.genumCovProp.eY2ShowPos
                    Me.Value(mdlMain.genumCovProp.eY2Twip) = mdlProc.GetScalePixelsToTwips(mcY2ShowPos / mcZoomPer)
                    Return
                Case mdlMain.genumCovProp.eY2ShowPosReal
                    ' The Real height values are only derived inside this class, so writing them
                    ' through Value stores nothing and returns at once.
                    Return

                Case mdlMain.genumCovProp.eY2ShowPosRealTwip
                    Return

                Case mdlMain.genumCovProp.eAutoHeightMode
                    ' Only the text classes switch height mode here; for other kinds the call just
                    ' stores the flag and returns.
                    Select Case mdlProc.ClassifyKind(mnKind)

                        Case mdlMain.genumCoverItemKind.eTextDB, mdlMain.genumCoverItemKind.eText
                            If mbAutoHeightMode = False Then
                                ' Turning automatic height off freezes the last measured real
                                ' height as a fixed Y2, so the box keeps its current size.
                                Me.Value(mdlMain.genumCovProp.eY2Twip) = mcY2ShowPosRealTwip
                            Else
                                Dim b As Boolean

                                b = mbRedraw
                                ' mbRedraw is forced on while Y2 is reset to zero so the nested
                                ' setter's ShowDoc call is not suppressed; the caller's setting is
                                ' restored afterwards.
                                mbRedraw = True

                                Me.Value(mdlMain.genumCovProp.eY2Twip) = 0

                                mbRedraw = b
                            End If
                    End Select
                    Return

                Case mdlMain.genumCovProp.eForeColor
                    ' Protected items have their text colour passed through CheckProtectColor,
                    ' which scales light colours down.
                    If mbProtect Then mnForeColor = CheckProtectColor(mnForeColor)

            End Select

            ' AARの反映したいプロパティ

            Select Case eProperty


                ' Third pass: from the twip master value derive mm rounded to 0.1, unzoomed pixels
                ' and the zoomed ShowPos; for example 120 pixels at zoom 0.75 give a ShowPos of
                ' 90.
                Case mdlMain.genumCovProp.eX1Twip
                    mcX1mm = Math.Round(mdlProc.GetScaleTwipsToMm(mcX1Twip), 1)
                    mcX1 = mdlProc.GetScaleTwipsToPixels(mcX1Twip)
                    mcX1ShowPos = CInt(mcX1 * mcZoomPer)

                Case mdlMain.genumCovProp.eY1Twip
                    mcY1mm = Math.Round(mdlProc.GetScaleTwipsToMm(mcY1Twip), 1)
                    mcY1 = mdlProc.GetScaleTwipsToPixels(mcY1Twip)
                    mcY1ShowPos = CInt(mcY1 * mcZoomPer)

                Case mdlMain.genumCovProp.eX2Twip
                    mcX2mm = Math.Round(mdlProc.GetScaleTwipsToMm(mcX2Twip), 1)
                    mcX2 = mdlProc.GetScaleTwipsToPixels(mcX2Twip)
                    mcX2ShowPos = CInt(mcX2 * mcZoomPer)

                    ' コントロールのサイズがピクセル単位で丸め誤差が生じ、次の座標と重なったりするため１ピクセル減らす
                    ' 但し、ボックスはコントロール境界線描画の都合上-1してはいけない
                    If IsLine() = mdlMain.genumCoverItemLineFlg.eNone Then
                        Width = mcX2ShowPos
                    Else
                        ' 1.0→0.05 mm単位のボックスも描画するため、0は書き込まない 2006/1/16
                        If mcX2ShowPos = 0 Then mcX2ShowPos = 1
                        Width = mcX2ShowPos + 1
                    End If

                Case mdlMain.genumCovProp.eY2Twip
                    mcY2mm = Math.Round(mdlProc.GetScaleTwipsToMm(mcY2Twip), 1)
                    mcY2 = mdlProc.GetScaleTwipsToPixels(mcY2Twip)
                    mcY2ShowPos = CInt(mcY2 * mcZoomPer)

                    ' mcY2は連動して更新されないため、リサイズ時に参照するには暫定的に必要 2011/09/14
                    If mcY2 > 0 Then
                        ' The unzoomed height is rounded by CInt, and its twip form is rebuilt
                        ' from the pixel value rather than copied from the input twips.
                        mcY2ShowPosReal = CInt(mcY2)
                        mcY2ShowPosRealTwip = mdlProc.GetScalePixelsToTwips(mcY2)
                        ' コントロールのサイズがピクセル単位で丸め誤差が生じ、次の座標と重なったりするため１ピクセル減らす
                        ' 但し、ボックスはコントロール境界線描画の都合上-1してはいけない
                        If IsLine() = mdlMain.genumCoverItemLineFlg.eNone Then
                            Height = mcY2ShowPos
                        Else
                            Height = mcY2ShowPos + 1
                        End If
                    Else
                        ' 旧仕様書のセル高がマイナスの場合は、0に初期化する
                        ' 線（横線）の幅を高さプロパティに代入する

                        If IsLine() <> mdlMain.genumCoverItemLineFlg.eNone Then
                            ' A zero or negative height on a line or box becomes a one-pixel-high
                            ' control with zero real height, so a horizontal line still shows.
                            mcY2ShowPos = 1
                            mcY2ShowPosReal = 0
                            mcY2ShowPosRealTwip = 0
                            Height = 1
                        End If
                    End If
                Case mdlMain.genumCovProp.eKind
                    ' Both picture boxes are hidden on any kind change; the picture routines
                    ' decide later whether the no-image mark should show.
                    img.Visible = False
                    imgNone.Visible = False

                Case mdlMain.genumCovProp.eAlign
                    ' For lines the alignment value is reused as the direction ShowLine reads.
                    If mnKind = mdlMain.genumCoverItemKind.eLine Then mnLineMuki = mdlProc.ThatsNullInt(Value)

                Case mdlMain.genumCovProp.eLines

                Case mdlMain.genumCovProp.eFontSize

                    ' Clearing it makes the closing step of the setter take the height from the
                    ' control again.
                    mcY2ShowPos = 0     'フォントサイズ変更時、印刷高さプロパティをクリア

                    ' 文字サイズセット（汎用）【フォントBOX入力】
                    ' 100→60に変更時、文字がBOXに入りきらないため、不具合 
                    If mbProtect Then
                        ' 文字の描画 フォントスタイル指定
                        Dim fstyle As Drawing.FontStyle

                        fstyle = Drawing.FontStyle.Regular

                        If mbFontBold Then fstyle = fstyle Or FontStyle.Bold
                        If mbFontItalic Then fstyle = fstyle Or FontStyle.Italic

                        ' With protect on, the box is widened to the text width measured with the
                        ' new font so the text fits horizontally, and Y2 is set to zero so the
                        ' height is recalculated.
                        Using fontData = New Font(msFont, mwFontSize, fstyle)

                            If mcX2 < mdlMeasureText.GetTextWidth(mdlProc.ThatsNull(msData), fontData) Then
                                Me.Value(mdlMain.genumCovProp.eX2) = mdlMeasureText.GetTextWidth(mdlProc.ThatsNull(msData), fontData)
                            End If
                        End Using

                        If mcY2 <> 0 Then
                            Me.Value(mdlMain.genumCovProp.eY2) = 0
                        End If
                    End If

            End Select

            Select Case eProperty

                ' Fourth pass: the control's Font is rebuilt after any change that affects text,
                ' but only once a font name and a non-zero size are both known; this Font is
                ' unzoomed, and ShowText makes its own zoomed copy.
                Case mdlMain.genumCovProp.eData, mdlMain.genumCovProp.eFont, mdlMain.genumCovProp.eFontBold, mdlMain.genumCovProp.eFontItalic, mdlMain.genumCovProp.eFontSize

                    If mdlProc.ThatsNull(msFont).Length > 0 AndAlso mwFontSize <> 0 Then


                        Dim fstyle As System.Drawing.FontStyle


                        fstyle = Drawing.FontStyle.Regular


                        If mbFontBold Then fstyle = fstyle Or Drawing.FontStyle.Bold
                        If mbFontItalic Then fstyle = fstyle Or Drawing.FontStyle.Italic


                        Font = New Font(msFont, mwFontSize, fstyle)

                    End If

            End Select


            ' Items with automatic height are measured again after every change, since most
            ' properties can alter the space their text needs.
            If mbAutoHeightMode Then

                GetHeigthAutoCalc()

            End If

            ' Every property except Protect triggers ShowDoc.
            If eProperty <> mdlMain.genumCovProp.eProtect Then ShowDoc()


            ' If no pass produced a height, it is taken from the control: Height for text and
            ' pictures, Height minus 1 for lines and boxes, which were sized one pixel larger; a
            ' box with Height 31 at zoom 1 gets a Y2ShowPos of 30.
            If mcY2ShowPos = 0 Then
                ' コントロールのサイズがピクセル単位で丸め誤差が生じ、次の座標と重なったりするため１ピクセル減らす
                ' 但し、ボックスはコントロール境界線描画の都合上-1してはいけない
                If IsLine() = mdlMain.genumCoverItemLineFlg.eNone Then
                    mcY2ShowPos = Height
                    mcY2ShowPosReal = mcY2ShowPos / mcZoomPer
                    mcY2ShowPosRealTwip = mdlProc.GetScalePixelsToTwips(mcY2ShowPos / mcZoomPer)
                Else
                    mcY2ShowPos = Height - 1
                    mcY2ShowPosReal = mcY2ShowPos / mcZoomPer
                    mcY2ShowPosRealTwip = mdlProc.GetScalePixelsToTwips(mcY2ShowPos / mcZoomPer)
                End If
            End If

            ' Last step: pull the position back inside the paper limits; only the ShowPos values
            ' move, the twip values stay as they were.
            CheckCtrPos()


            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' Enabledプロパティ(Long)
    '　機能：Enabled
    Friend Property Enabled() As Boolean


        Get

            On Error Resume Next
            Enabled = MyBase.Enabled


            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Get


        Set(ByVal Value As Boolean)


            On Error Resume Next
            MyBase.Enabled = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' Redrawプロパティ(Long)
    '　機能：Redraw
    Friend WriteOnly Property Redraw() As Boolean

        Set(ByVal Value As Boolean)

            On Error Resume Next
            ' Turning redraw back on calls ShowDoc; turning it off only stops the Paint handler
            ' from drawing.
            mbRedraw = Value
            If mbRedraw Then ShowDoc()

            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Set

    End Property

    ' ZoomPer(Double)

    Friend Property ZoomPer() As Decimal


        Get

            On Error Resume Next
            ZoomPer = mcZoomPer

            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Get

        Set(ByVal vNewValue As Decimal)

            Dim twWidth As Integer
            Dim twHeigth As Integer

            On Error Resume Next


            ' Work is done only on a real change, so setting the same zoom again does not resize
            ' or redraw.
            If mcZoomPer <> vNewValue Then

                ' When the zoom falls to half or less, for example from 2 to 1, an up-down line
                ' first has its clip region cut to one pixel; ShowLine builds the proper region
                ' again on its next paint.
                If (mcZoomPer / vNewValue) >= 2 Then

                    If IsLine() = mdlMain.genumCoverItemLineFlg.eLine AndAlso mnLineMuki = eLineMuki.eUpDown Then

                        ' 点線が大幅に縮小される場合で且つ上下の場合

                        Dim gPath As System.Drawing.Drawing2D.GraphicsPath

                        gPath = New System.Drawing.Drawing2D.GraphicsPath()

                        gPath.AddRectangle(New Rectangle(0, 0, 1, 1))

                        Me.Region = New Region(gPath)

                    End If

                End If


                mcZoomPer = vNewValue

                ' ShowPos values are rebuilt from the unzoomed pixels rather than scaled from the
                ' old ShowPos values, so zooming back and forth does not pile up rounding.
                mcX1ShowPos = CInt(mcX1 * mcZoomPer)
                mcY1ShowPos = CInt(mcY1 * mcZoomPer)
                mcX2ShowPos = CInt(mcX2 * mcZoomPer)

                ' A height that rounds to zero stays 0 for text and pictures, which triggers
                ' automatic height below, and becomes 1 for lines and boxes so they stay visible.
                If CInt(mcY2 * mcZoomPer) > 0 Then

                    mcY2ShowPos = CInt(mcY2 * mcZoomPer)


                Else

                    If IsLine() = mdlMain.genumCoverItemLineFlg.eNone Then  ' ボックスの場合はコントロール境界線が表示される（１ピクセル）ため
                        mcY2ShowPos = 0
                    Else
                        mcY2ShowPos = 1
                    End If

                End If


                ' Painting is held off while Width and Height change and switched back on just
                ' before ShowDoc.
                mbRedraw = False

                If mnKind <> mdlMain.genumCoverItemKind.eLine Then

                    Width = mcX2ShowPos

                    ' A negative mcY2 leaves the current height untouched.
                    If mcY2 >= 0 Then Height = mcY2ShowPos

                    '高さの自動計算（改行の入ったデータを縮小する場合への対応 2012/09/05
                    If mcY2ShowPos = 0 Then
                        GetHeigthAutoCalc()
                    End If


                Else
                    ' Single lines get one extra pixel in each direction, matching how the Value
                    ' setter sizes them.
                    If mnFlg = mdlMain.genumCoverItemLineFlg.eLine Then
                        Width = mcX2ShowPos + 1

                        If mcY2 >= 0 Then Height = mcY2ShowPos + 1


                    Else

                        ' Boxes: the width is requested, and while the control reports less than
                        ' asked, the request grows by one until the reported width reaches it; the
                        ' height is handled the same way.
                        twWidth = mcX2ShowPos

                        Width = twWidth

                        Do While Width < twWidth

                            twWidth = twWidth + 1

                            Width = twWidth

                        Loop


                        If mcY2 >= 0 Then

                            twHeigth = mcY2ShowPos
                            Height = twHeigth

                            Do While Height < twHeigth

                                twHeigth = twHeigth + 1

                                Height = twHeigth
                            Loop
                        End If
                    End If

                End If


                ' The real height is recovered from the actual Height: 150 at zoom 1.5 gives 100
                ' pixels and the matching twips.
                mcY2ShowPosReal = CInt(Height / mcZoomPer)
                mcY2ShowPosRealTwip = mdlProc.GetScalePixelsToTwips(Height / mcZoomPer)


                mbRedraw = True

                ShowDoc()

            End If


            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Set

    End Property

    ' PaperWidthプロパティ(Long)
    '　機能：PaperWidth
    Friend WriteOnly Property PaperWidth() As Integer

        Set(ByVal Value As Integer)

            On Error Resume Next
            ' Stored for CheckCtrPos, which compares it with X1ShowPos plus X2ShowPos.
            mlPaperWidth = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' PaperHeightプロパティ(Long)
    '　機能：PaperHeight
    Friend WriteOnly Property PaperHeight() As Integer

        Set(ByVal Value As Integer)

            On Error Resume Next
            mlPaperHeight = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' BmpFileプロパティ( String)
    '　機能：BmpFile
    Friend Property BmpFile() As String


        Get

            On Error Resume Next
            BmpFile = msBmpFile

            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Get


        Set(ByVal Value As String)

            On Error Resume Next
            ' Only a path to an existing file is loaded; an empty or missing path clears both the
            ' name and the displayed image.
            If Len(Value) > 0 AndAlso IO.File.Exists(Value) Then

                msBmpFile = Value

                ' The file is opened for reading only, and a file of two bytes or less is not
                ' decoded, so img.Image keeps whatever it held before while the new name is
                ' already stored.
                Using stm As New System.IO.FileStream(msBmpFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                    If stm.Length > 2 Then

                        Using srcImg As Drawing.Image = Drawing.Image.FromStream(stm)
                            ' The decoded image is copied into a new Bitmap so it stays usable
                            ' after the Using blocks dispose the source image and close the
                            ' stream.
                            img.Image = New Bitmap(srcImg)
                        End Using

                    End If
                End Using

            Else

                '■No Picture.bmpでなければ消去

                msBmpFile = ""

                ' The image is cleared only if one is set.
                If img.Image IsNot Nothing Then

                    img.Image = Nothing

                End If

            End If


            ' 画像なしマーク
            ShowPictureNone()


            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' TableColTextプロパティ( String)
    '　機能：TableColText
    Friend Property TableColText() As String


        Get

            On Error Resume Next
            TableColText = msTableColText

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Get


        Set(ByVal Value As String)

            On Error Resume Next

            ' Seven header texts separated by |, split up by SetTableCol when the table is drawn.
            msTableColText = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' TableColWidthプロパティ( String)
    '　機能：TableColWidth
    Friend Property TableColWidth() As String


        Get

            On Error Resume Next
            TableColWidth = msTableColWidth

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Get


        Set(ByVal Value As String)

            On Error Resume Next
            ' Seven column widths as percentages of the control width, separated by |; for example
            ' 10|20|10|20|10|20|10 splits the width into those shares.
            msTableColWidth = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' PrintTextプロパティ( String)
    '　機能：PrintText
    Friend Property PrintText() As String


        Get

            On Error Resume Next
            PrintText = msPrintText

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Get


        Set(ByVal Value As String)

            On Error Resume Next
            ' Stored and returned only; nothing in this class reads it.
            msPrintText = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' Syubetu99Textプロパティ( String)
    '　機能：Syubetu99Text
    Friend Property Syubetu99Text() As String


        Get

            On Error Resume Next
            Syubetu99Text = msSyubetu99Text

            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Get


        Set(ByVal Value As String)

            On Error Resume Next
            msSyubetu99Text = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    '■■■■■■■■■■■■■■■■■■■■
    '■　プロパティ（デフォルト）
    '■■■■■■■■■■■■■■■■■■■■
    ' DefaultFontプロパティ( String)
    '　機能：DefaultFont
    Friend Property DefaultFont() As String


        Get

            On Error Resume Next
            DefaultFont = msDefaultFont

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Get


        Set(ByVal Value As String)


            On Error Resume Next
            ' Font name used for the table header and as the last fallback in GetTextWidthA.
            msDefaultFont = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' BorderStyleプロパティ(Long)
    '　機能：BorderStyle
    Friend Property BorderStyle() As Integer

        Get

            On Error Resume Next
            BorderStyle = mlCtrBorderStyle

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Get


        Set(ByVal Value As Integer)


            On Error Resume Next
            ' Any non-zero value makes ShowPicture and ShowText draw a one-pixel black frame
            ' around the item.
            mlCtrBorderStyle = Value


            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property

    '■■■■■■■■■■■■■■■■■■■■
    '■　プロパティに見せかけた汎用メソッド
    '■■■■■■■■■■■■■■■■■■■■
    ' 【BackColor】OLE色コンバート済み背景色
    Friend Property BackColorBaseOle() As Integer

        Get

            On Error Resume Next
            ' Reads and writes the base control colour as an OLE integer through ColorTranslator;
            ' this differs from the BackColor property below, which only holds an integer for the
            ' drawing routines.
            BackColorBaseOle = System.Drawing.ColorTranslator.ToOle(MyBase.BackColor)

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Get


        Set(ByVal Value As Integer)


            On Error Resume Next
            MyBase.BackColor = System.Drawing.ColorTranslator.FromOle(Value)

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' 【BackColor】の代用
    Friend Property BackColorBase() As Color

        Get

            On Error Resume Next
            BackColorBase = MyBase.BackColor

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Get


        Set(ByVal Value As Color)


            On Error Resume Next
            MyBase.BackColor = Value

            If Err.Number <> 0 Then

                Err.Clear()

            End If


        End Set

    End Property
    ' ■　BackColor
    Friend Property BackColor() As Integer

        Get

            On Error Resume Next
            ' Shadows the base BackColor with a stored OLE colour that ShowText and ShowTable use
            ' to fill their background; the control's own colour is left unchanged.
            BackColor = mnBackColor

            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Get

        Set(ByVal Value As Integer)

            On Error Resume Next
            mnBackColor = Value
            ' A new colour calls ShowDoc.
            ShowDoc()

            If Err.Number <> 0 Then

                Err.Clear()

            End If

        End Set

    End Property

    Private Sub img_DoubleClick(sender As Object, e As EventArgs) Handles img.DoubleClick

        On Error Resume Next
        ' Double-clicks on the child picture box go to the control's own handler, so DblClick
        ' fires whether the user clicks the image or the control.
        Call userCovCtr_DoubleClick(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub

    Private Sub img_MouseDown(sender As Object, e As MouseEventArgs) Handles img.MouseDown
        On Error Resume Next
        ' Mouse events from the child box are forwarded with their original arguments, so the
        ' coordinates stay relative to the child box, which the Resize handler keeps at the
        ' control's top-left corner while it is visible.
        Call userCovCtr_MouseDown(Me, e)
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub img_MouseMove(sender As Object, e As MouseEventArgs) Handles img.MouseMove

        On Error Resume Next
        Call userCovCtr_MouseMove(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub

    Private Sub img_MouseUp(sender As Object, e As MouseEventArgs) Handles img.MouseUp
        On Error Resume Next
        Call userCovCtr_MouseUp(Me, e)


        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub

    Private Sub imgNone_DoubleClick(sender As Object, e As EventArgs) Handles imgNone.DoubleClick

        On Error Resume Next
        ' The no-image mark forwards its double-clicks the same way, so an empty picture item can
        ' still be opened.
        Call userCovCtr_DoubleClick(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub

    Private Sub imgNone_MouseDown(sender As Object, e As MouseEventArgs) Handles imgNone.MouseDown

        On Error Resume Next
        ' Forwarded unchanged, so coordinates are relative to the mark's own position within the
        ' control.
        Call userCovCtr_MouseDown(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If
    End Sub

    Private Sub imgNone_MouseMove(sender As Object, e As MouseEventArgs) Handles imgNone.MouseMove
        On Error Resume Next
        Call userCovCtr_MouseMove(Me, e)
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    Private Sub imgNone_MouseUp(sender As Object, e As MouseEventArgs) Handles imgNone.MouseUp

        On Error Resume Next
        Call userCovCtr_MouseUp(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If
    End Sub
    '■■■■■■■■■■■■■■■■■■■■
    '■　イベント
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub userCovCtr_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick

        On Error Resume Next

        ' Re-raised with the control as sender, whichever child box received the click.
        RaiseEvent DblClick(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If
    End Sub
    Private Sub userCovCtr_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        On Error Resume Next

        ' Arrow keys arrive here because IsInputKey claims them.
        RaiseEvent KeyDown(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub
    Private Sub userCovCtr_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown

        On Error Resume Next

        ' The child box handlers also end up here, so listeners get one MouseDown event whichever
        ' part was pressed.
        RaiseEvent MouseDown(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub
    Private Sub userCovCtr_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove

        On Error Resume Next

        RaiseEvent MouseMove(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub
    Private Sub userCovCtr_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp

        On Error Resume Next


        RaiseEvent MouseUp(Me, e)

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　内部関数
    '■■■■■■■■■■■■■■■■■■■■
    '------------------------------------------------------------------------------------------------------------
    '　機能：プロテクトモードCtrのサイズチェック
    '　返値：チェック後のサイズ
    '　備考：
    '------------------------------------------------------------------------------------------------------------
    Private Function CheckProtectCtrSize(ByVal eProperty As mdlMain.genumCovProp, ByVal lValue As Integer) As Integer
        Dim wMm As Decimal

        On Error Resume Next

        ' Limits depend on the kind class: lines and tables are unrestricted, pictures need at
        ' least 5 mm per side, and text may not be narrower than its content and always gets
        ' automatic height.
        Select Case mdlProc.ClassifyKind(mnKind)


            Case mdlMain.genumCoverItemKind.eLine

                ' 罫線の変更に制限なし

            Case mdlMain.genumCoverItemKind.eGridT
                ' 表の制限は全くない
            Case mdlMain.genumCoverItemKind.ePicture
                ' A picture side under 5 mm is raised to the twip value of 5 mm with a beep; for
                ' example 3 mm becomes 5 mm.
                wMm = mdlProc.GetScaleTwipsToMm(lValue)

                If wMm < 5 Then
                    lValue = mdlProc.GetScaleMmToTwips(5)
                    Beep()
                End If
                If eProperty = mdlMain.genumCovProp.eX2Twip Then

                    If mdlProc.GetScaleTwipsToMm(lValue) < 5 Then
                        lValue = mdlProc.GetScaleMmToTwips(5)
                        Beep()
                    End If
                Else

                    If eProperty = mdlMain.genumCovProp.eY2Twip Then

                        If mdlProc.GetScaleTwipsToMm(lValue) < 5 Then
                            lValue = mdlProc.GetScaleMmToTwips(5)
                            Beep()
                        End If
                    End If
                End If
            Case Else
                If eProperty = mdlMain.genumCovProp.eX2Twip Then

                    ' The text width is measured in pixels with the current control Font and
                    ' converted to twips; a narrower request is raised to that width with a beep.
                    If lValue < mdlProc.GetScalePixelsToTwips(mdlMeasureText.GetTextWidth(mdlProc.ThatsNull(msData), Font)) Then

                        lValue = mdlProc.GetScalePixelsToTwips(mdlMeasureText.GetTextWidth(mdlProc.ThatsNull(msData), Font))
                        Beep()

                    End If

                Else

                    If eProperty = mdlMain.genumCovProp.eY2Twip Then

                        ' A fixed height is replaced by 0, which means automatic height.
                        If lValue <> 0 Then
                            lValue = 0
                            Beep()
                        End If

                    End If

                End If

        End Select

        ' Returns the checked twip size, or the input unchanged when no limit applied.
        CheckProtectCtrSize = lValue

        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Function
    '------------------------------------------------------------------------------------------------------------
    '　機能：CtrのSetBounds前に座標をチェックする
    '　返値：無し
    '　備考：
    '------------------------------------------------------------------------------------------------------------
    Friend Sub CheckCtrPos()
        On Error Resume Next

        ' Tables are left where they are.
        If mnKind = mdlMain.genumCoverItemKind.eGridT Then Exit Sub

        ' Without known paper limits only the clamps below are skipped; nothing else is checked.
        If mlPaperWidth > 0 And mlPaperHeight > 0 Then

            ' コントロールがとなりに行くのを防ぐ
            ' コントロール移動できるのは印刷範囲を１個ＣtrでいうＳＥＴ幅メイドまで

            If mcX1ShowPos < 0 Then mcX1ShowPos = 0
            ' Negative positions are pulled back to the top and left edge.
            If mcY1ShowPos < 0 Then mcY1ShowPos = 0

            ' mcX2ShowPos、mcY2ShowPos は移動で変化しないはず

            If mcX1ShowPos + mcX2ShowPos > mlPaperWidth + 20 Then

                ' With a paper width of 800, X1 700 and width 200 overflow because 900 is more
                ' than 820; since 200 is not above 780, the item moves to 700 - (900 - 800) = 600.
                ' A width of 790 is above 780, so the item is put at 0 instead.
                If mcX2ShowPos > mlPaperWidth - 20 Then

                    If mcX1ShowPos <> 0 Then mcX1ShowPos = 0

                Else

                    mcX1ShowPos = mcX1ShowPos - (Int(mcX1ShowPos) + Int(mcX2ShowPos) - mlPaperWidth)

                End If

            End If

            ' Same rule for the vertical direction, using the paper height and Y2ShowPos.
            If mcY1ShowPos + mcY2ShowPos > mlPaperHeight + 20 Then

                If mcY2ShowPos > mlPaperHeight - 20 Then

                    If mcY1ShowPos <> 0 Then mcY1ShowPos = 0

                Else

                    mcY1ShowPos = mcY1ShowPos - (Int(mcY1ShowPos) + Int(mcY2ShowPos) - mlPaperHeight)

                End If

            End If

        End If

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub
    Friend Function OutputBmp() As Boolean
        Dim BmpName As String

        On Error Resume Next

        ' Nothing is written unless both a file name and an image are held, and the result then
        ' stays False.
        If Len(msBmpFile) > 0 AndAlso img.Image IsNot Nothing Then

            ' Only the file name part is kept, so the copy lands in gsDataPath under the same name
            ' and replaces any file already there.
            BmpName = IO.Path.GetFileName(msBmpFile)

            If IO.File.Exists(gsDataPath & BmpName) Then
                IO.File.Delete(gsDataPath & BmpName)
            End If

            ' A fresh Bitmap copy is saved, so the displayed image is not tied to the written
            ' file.
            Using themImg As Drawing.Image = New Bitmap(img.Image)
                themImg.Save(IO.Path.GetFullPath(gsDataPath & BmpName))
            End Using
            OutputBmp = True

        End If

        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Function
    '------------------------------------------------------------------------------------------------------------
    '　機能：ファイルを格納
    '　返値：無し
    '　備考：
    '------------------------------------------------------------------------------------------------------------
    Friend Sub SetImage(ByRef imgSource As PictureBox, ByVal sBmpFile As String)

        On Error Resume Next

        ' The source image is copied, so this control owns its own bitmap apart from the source
        ' PictureBox; a source without an image clears both the image and the name.
        If imgSource.Image IsNot Nothing Then
            img.Image = New Bitmap(imgSource.Image)
            msBmpFile = sBmpFile
        Else
            img.Image = Nothing
            msBmpFile = ""
        End If

        ShowPictureNone()

        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub
    '------------------------------------------------------------------------------------------------------------
    '　機能：ファイルを取得
    '　返値：無し
    '　備考：
    '------------------------------------------------------------------------------------------------------------
    Friend Sub GetImage(ByRef imgTarget As PictureBox)

        On Error Resume Next

        ' The same Image object is handed over, not a copy, so both boxes share it; when this
        ' control holds no image the target is left unchanged.
        If img.Image IsNot Nothing Then
            imgTarget.Image = img.Image
        End If


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub
    '------------------------------------------------------------------------------------------------------------
    '　機能：自身のサイズを画像に合わせる（用紙保存された画像を印刷する予定 2013/04/30 現在使用せず）
    '　返値：無し
    '　備考：
    '------------------------------------------------------------------------------------------------------------
    Friend Sub ResizeFromPicSize()


        On Error Resume Next


        ' サイズをパターンに応じてかえる。
        If img.Image IsNot Nothing Then
            ' Keeps position and width and sets the height by the image's aspect ratio: width 200
            ' with a 400 by 300 image gives height 150.
            Me.SetBounds(Me.Left, Me.Top, Me.Width, CInt(Me.Width * img.Image.PhysicalDimension.Height / img.Image.PhysicalDimension.Width))
        End If

        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　　　　　描画　　　　　
    '■■■■■■■■■■■■■■■■■■■■
    '■■■■■■■■■■■■■■■■■■■■
    '■　非表示ピクチャー描画
    '　機能：画像を描画する
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub ShowPicture(ByVal gra As Drawing.Graphics, ByVal nStandLeft As Integer, ByVal nStandTop As Integer)

        Dim BmpRect As Rectangle


        On Error Resume Next

        ' Clears any clip region left by a line or box paint, so the whole rectangle can paint.
        Region = Nothing

        ' A value of 2 in SData5 skips drawing altogether.
        If mnS_Data5 = 2 Then

            Exit Sub

        End If

        ' Keeps the item at least 4 pixels in each direction when its unzoomed size is smaller.
        If mcX2 < 4 Then

            Width = 4

        End If

        If mcY2 < 4 Then

            Height = 4

        End If

        If img.Image IsNot Nothing Then


            ' The image is stretched to the client area and painted directly, so the child picture
            ' box is hidden.
            BmpRect = New Rectangle(nStandLeft, nStandTop, ClientRectangle.Width, ClientRectangle.Height)
            gra.DrawImage(img.Image, BmpRect)

            img.Visible = False

        ElseIf imgNone.Image IsNot Nothing Then

            ' Without an image, the no-image mark is drawn unscaled, 3 pixels in from the corner,
            ' and its box is hidden.
            BmpRect = New Rectangle(nStandLeft + 3, nStandTop + 3, ClientRectangle.Width, ClientRectangle.Height)
            gra.DrawImageUnscaled(imgNone.Image, BmpRect)


            imgNone.Visible = False

        End If

        ' A non-zero border style draws a solid black one-pixel frame over the image.
        If mlCtrBorderStyle <> 0 Then

            mnBorderColor = Drawing.Color.Black

            mnBorderStyle = Drawing2D.DashStyle.Solid

            Dim wPen As Single

            wPen = 1

            Using p1 = New Pen(mnBorderColor, wPen)
                ' Width and height are reduced by one so the right and bottom edges fall inside
                ' the client area.
                gra.DrawRectangle(p1, nStandLeft, nStandTop, Me.ClientRectangle.Width - nStandLeft - 1, Me.ClientRectangle.Height - nStandTop - 1)
            End Using

        End If

        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub
    '■■■■■■■■■■■■■■■■■■■■
    '■　非表示表
    '　機能：表を描画する
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub ShowTable(ByVal gra As Drawing.Graphics, ByVal nStandLeft As Integer, ByVal nStandTop As Integer)

        Dim twLeft As Integer
        Dim n As Integer
        Dim m As Integer
        Dim lColWidth(6) As Double
        Dim sColText(6) As String
        Dim lTextWidth As Integer
        Dim lTextHeight As Integer

        Dim twWidth As Integer
        Dim twHeight As Integer

        On Error Resume Next

        twWidth = ClientRectangle.Width
        twHeight = ClientRectangle.Height


        Dim lHeight As Integer

        ' At zoom 1 the header row is 40 pixels high; at 0.5 it is 20.
        lHeight = CInt(40 * mcZoomPer) ' = 2mmだから


        Region = Nothing

        ' 背景色描画
        Using b = New SolidBrush(ColorTranslator.FromOle(BackColor))
            ' The background is filled from the BackColor integer property, converted from OLE
            ' form.
            gra.FillRectangle(b, 0, 0, Width, Height)
        End Using


        ' Column widths come back in pixels of the current client width, together with the header
        ' texts.
        SetTableCol(lColWidth, sColText, ClientRectangle.Width)

        ForeColor = System.Drawing.Color.Black


        Dim wFloat As Single
        ' The outer frame and the line under the header use a pen 2 × zoom wide, inset by the pen
        ' width.
        wFloat = CSng(2 * mcZoomPer)

        Using p1 As Drawing.Pen = New Drawing.Pen(System.Drawing.Color.Black, wFloat)

            gra.DrawLine(p1, nStandLeft + wFloat, nStandTop + wFloat, wFloat, twHeight - wFloat)
            gra.DrawLine(p1, nStandLeft + wFloat, nStandTop + twHeight - wFloat, twWidth - wFloat, twHeight - wFloat)
            gra.DrawLine(p1, nStandLeft + twWidth - wFloat, nStandTop + twHeight - wFloat, twWidth - wFloat, wFloat)
            gra.DrawLine(p1, nStandLeft + twWidth - wFloat, nStandTop + wFloat, wFloat, wFloat)
            gra.DrawLine(p1, nStandLeft + wFloat, nStandTop + lHeight, twWidth - wFloat, lHeight) ' MULTI_LINE 
        End Using


        ' 水平の罫線の描画
        wFloat = 1

        Using p1 As Drawing.Pen = New Drawing.Pen(System.Drawing.Color.Black, wFloat)

            ' Horizontal rules start one header height below the header line and repeat every
            ' header height: with lHeight 40 and a height of 200, lines fall at 80, 120, 160 and
            ' 200.
            For n = lHeight * 2 To twHeight Step lHeight

                gra.DrawLine(p1, nStandLeft + wFloat, nStandTop + n, twWidth - wFloat, n)

            Next


            ' 垂直の罫線の描画
            twLeft = 0

            ' Six dividers are drawn between the seven columns, each at the running sum of widths;
            ' the last column's right edge is the outer frame.
            For m = 0 To UBound(lColWidth) - 1

                twLeft = twLeft + lColWidth(m)

                gra.DrawLine(p1, nStandLeft + twLeft, nStandTop + wFloat, twLeft, twHeight - wFloat)
            Next
        End Using


        ' 文字の描画
        twLeft = 0

        ' The header font is the default font at 9 points times zoom.
        Using fontData = New Font(msDefaultFont, 9 * mcZoomPer)

            ' Each text is centred in its column and vertically in the header: in a 100-pixel
            ' column starting at 50, a 40-pixel text starts at 50 + 50 - 20 = 80.
            For m = 0 To UBound(lColWidth)

                ' テキスト幅の取得
                lTextWidth = mdlMeasureText.GetTextWidth(sColText(m), fontData)

                ' テキスト高さの取得
                lTextHeight = mdlMeasureText.GetTextHeight(sColText(m), fontData)


                ' 文字の描画
                gra.DrawString(sColText(m), fontData, Drawing.Brushes.Black, nStandLeft + (twLeft + lColWidth(m) / 2 - lTextWidth / 2), nStandTop + (lHeight - lTextHeight) / 2)

                twLeft = twLeft + lColWidth(m)


            Next
        End Using


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub
    '■■■■■■■■■■■■■■■■■■■■
    '■　表の列の幅を取得
    '　機能：Tableのカラム(幅)の列挙されたデータを各列の分割数に従って配列に順次格納する
    '■■■■■■■■■■■■■■■■■■■■
    Friend Sub SetTableCol(ByRef lColWidth() As Double, ByRef sColText() As String, ByVal lWidth As Double)
        On Error Resume Next
        Dim sWork() As String
        Dim i As Integer

        ' Widths are percentages: with lWidth 500, an entry of 20 gives 100 pixels. If the string
        ' has fewer than seven pieces, the out-of-range reads raise errors that On Error Resume
        ' Next skips, so those entries keep their previous values.
        sWork = Split(msTableColWidth, "|")

        For i = 0 To 6
            lColWidth(i) = lWidth * mdlProc.ThatsNullNum(sWork(i)) / 100
        Next

        ' Texts are taken in the same order; missing pieces are skipped in the same way.
        sWork = Split(msTableColText, "|")

        For i = 0 To 6
            sColText(i) = sWork(i)
        Next

        If Err.Number <> 0 Then

            Err.Clear()

        End If
    End Sub
    '■■■■■■■■■■■■■■■■■■■■
    '■　表示罫線の描画
    '　機能：罫線を描画する
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub ShowLine(ByVal gra As Drawing.Graphics, ByVal nStandLeft As Integer, ByVal nStandTop As Integer)
        Dim wPen As Single
        Dim twWidth As Integer
        Dim twHeight As Integer
        Dim x1, x2, y1, y2 As Integer

        On Error Resume Next

        ' Sizes of 2 pixels or less count as zero, so a thin item becomes a purely horizontal or
        ' vertical line.
        If mcX2 > 2 Then
            twWidth = mcX2ShowPos
        Else
            twWidth = 0
        End If

        If mcY2 > 2 Then
            twHeight = mcY2ShowPos
        Else
            twHeight = 0
        End If

        '線の色設定
        mnBorderColor = ColorTranslator.FromOle(mnForeColor)

        ' 線種の設定
        mnBorderStyle = ConvertLineStyle(mdlProc.ThatsNullInt(mnLineStyle))


        ' Bold doubles the pen width; the line case below refines this.
        If mbFontBold Then
            wPen = 2
        Else
            wPen = CSng(1.0)
        End If

        ' eplLines draws one line and clips the control to a thin shape around it; every other
        ' flag draws a box and clips the control to its frame.
        Select Case mnFlg

            Case eCoverPicLine.eplLines

                Dim x1Rect, x2Rect As Integer
                Dim y1Rect, y2Rect As Integer

                x1Rect = 0
                x2Rect = twWidth
                ' LeftRight runs from the top-left to the bottom-right corner, UpDown from the
                ' bottom-left to the top-right; for a zero-height line both give the same
                ' horizontal line.
                Select Case mnLineMuki

                    Case eLineMuki.eLeftRight
                        y1Rect = 0
                        y2Rect = twHeight
                    Case eLineMuki.eUpDown
                        y1Rect = twHeight
                        y2Rect = 0
                End Select

                Dim w14 As Single

                ' Bold lines widen the clip outline to 1.5 on each side; a bold straight line gets
                ' a 3-pixel pen and a 2-pixel outline, and a one-pixel control side grows to 2 so
                ' the wider pen fits.
                If mbFontBold Then
                    w14 = 1.5
                    If x1Rect = x2Rect OrElse y1Rect = y2Rect Then
                        wPen = 3
                        w14 = 2
                        If Width = 1 Then Width = 2
                        If Height = 1 Then Height = 2
                    End If
                Else
                    wPen = 1
                    w14 = 1
                End If

                Using p1 As Drawing.Pen = New Drawing.Pen(mnBorderColor, wPen)

                    p1.DashStyle = mnBorderStyle
                    gra.DrawLine(p1, x1Rect, y1Rect, x2Rect, y2Rect)
                End Using

                Dim gPath As System.Drawing.Drawing2D.GraphicsPath

                gPath = New System.Drawing.Drawing2D.GraphicsPath()

                ' Vertical line: a rectangle 2 × w14 wide around it, with its far end pulled in by
                ' one pixel so the outline stays inside the control.
                If x1Rect = x2Rect Then

                    y2Rect = y2Rect - 1

                    Dim points1_1 As PointF() = New PointF(4) {}

                    points1_1(0) = New PointF(x1Rect - 1 * w14, y1Rect - 1 * w14)
                    points1_1(1) = New PointF(x1Rect + 1 * w14, y1Rect - 1 * w14)
                    points1_1(2) = New PointF(x2Rect + 1 * w14, y2Rect + 1 * w14)
                    points1_1(3) = New PointF(x2Rect - 1 * w14, y2Rect + 1 * w14)
                    points1_1(4) = New PointF(x1Rect - 1 * w14, y1Rect - 1 * w14)
                    gPath.AddPolygon(points1_1)
                    gPath.AddLine(x1Rect, y1Rect, x2Rect, y2Rect)

                ElseIf y1Rect = y2Rect Then

                    ' Horizontal line: the same rectangle laid along the x axis, with the right
                    ' end pulled in by one pixel.
                    x2Rect = x2Rect - 1

                    Dim points1_1 As PointF() = New PointF(4) {}

                    points1_1(0) = New PointF(x1Rect - 1 * w14, y1Rect - 1 * w14)
                    points1_1(1) = New PointF(x2Rect + 1 * w14, y2Rect - 1 * w14)
                    points1_1(2) = New PointF(x2Rect + 1 * w14, y2Rect + 1 * w14)
                    points1_1(3) = New PointF(x1Rect - 1 * w14, y2Rect + 1 * w14)
                    points1_1(4) = New PointF(x1Rect - 1 * w14, y1Rect - 1 * w14)
                    gPath.AddPolygon(points1_1)
                    gPath.AddLine(x1Rect, y1Rect, x2Rect, y2Rect)

                Else


                    ' Diagonal: the far coordinates are pulled in by one pixel, then a hexagon is
                    ' built by offsetting the ends along and across the line by w14. A 100 by 100
                    ' left-right line becomes 0,0 to 99,99 at 45 degrees, so both offsets are
                    ' about 0.707 × w14.
                    x2Rect = x2Rect - 1
                    If y1Rect <> 0 Then
                        y1Rect = y1Rect - 1
                    Else
                        y2Rect = y2Rect - 1
                    End If

                    Dim points1_6 As PointF() = New PointF(6) {}
                    Dim r As Double = Math.Atan2(y2Rect - y1Rect, x2Rect - x1Rect)
                    Dim saY As Single = CSng(Math.Sin(r) * w14)
                    Dim saX As Single = CSng(Math.Cos(r) * w14)


                    points1_6(0) = New PointF(x1Rect - saX, y1Rect - saY)
                    points1_6(1) = New PointF(x1Rect + saY, y1Rect - saX)
                    points1_6(2) = New PointF(x2Rect + saY, y2Rect - saX)
                    points1_6(3) = New PointF(x2Rect + saX, y2Rect + saY)
                    points1_6(4) = New PointF(x2Rect - saY, y2Rect + saX)
                    points1_6(5) = New PointF(x1Rect - saY, y1Rect + saX)
                    points1_6(6) = New PointF(x1Rect - saX, y1Rect - saY)

                    gPath.AddPolygon(points1_6)
                    gPath.AddLine(x1Rect, y1Rect, x2Rect, y2Rect)

                End If

                ' The new region replaces the old one, which is disposed after the swap; the path
                ' is not needed once the Region is built.
                Dim oldRegion As Drawing.Region = Region
                Region = New Region(gPath)
                gPath.Dispose()
                If oldRegion IsNot Nothing Then oldRegion.Dispose()

            Case Else

                'ボックスで４ピクセル以上の幅の場合
                x1 = 1
                ' The frame strips below are one pixel plus x1 thick; y1 shortens the side strips
                ' so they do not overlap the top and bottom strips.
                y1 = 2

                x2 = ClientRectangle.Width - 1 '台紙からはみ出ないように上限－１

                y2 = ClientRectangle.Height - 1 '台紙からはみ出ないように上限－１

                ' Outer frame at 0,0, sized to the client size minus one so it stays inside.
                Using p1 As Drawing.Pen = New Drawing.Pen(mnBorderColor, CSng(1.0))

                    p1.DashStyle = mnBorderStyle
                    gra.DrawRectangle(p1, 0, 0, x2,
                                              y2)
                End Using


                ' Bold boxes add a second rectangle one pixel inside the first.
                If mbFontBold Then

                    Using p1 As Drawing.Pen = New Drawing.Pen(mnBorderColor, CSng(1.0))

                        p1.DashStyle = mnBorderStyle
                        gra.DrawRectangle(p1, 1, 1, x2 - 2,
                                                  y2 - 2)
                    End Using

                    x1 = 1
                    y1 = 2

                End If

                Dim gPath As System.Drawing.Drawing2D.GraphicsPath

                gPath = New System.Drawing.Drawing2D.GraphicsPath()

                ' The clip region is four strips forming a 2-pixel frame, so the inside of the box
                ' is not part of the control. For a 50 by 30 client: top strip 50 by 2, side
                ' strips 2 by 26 from y 2, bottom strip 50 by 2 from y 28.
                gPath.AddRectangle(New Rectangle(0, 0, x2 + 1, 1 + x1))
                gPath.AddRectangle(New Rectangle(0, 1 + x1, 1 + x1, y2 - 1 - y1))
                gPath.AddRectangle(New Rectangle(x2 - x1, 1 + x1, 1 + x1, y2 - 1 - y1))
                gPath.AddRectangle(New Rectangle(0, y2 - x1, x2 + 1, 1 + x1))

                Dim oldRegion As Drawing.Region = Region
                Region = New Region(gPath)
                gPath.Dispose()
                If oldRegion IsNot Nothing Then oldRegion.Dispose()

        End Select


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　データ出力
    '　機能：データ出力
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub ShowDoc()


        On Error Resume Next


        ' Returns at once while mbRedraw is False.
        If mbRedraw = False Then

            Exit Sub

        End If


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　表示テキスト
    '　機能：文字を描画する
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub ShowText(ByVal gra As Drawing.Graphics, ByVal nStandLeft As Integer, ByVal nStandTop As Integer)

        Dim twHeight As Single

        Dim targetRect As Rectangle

        Dim sData As String


        On Error Resume Next

        ' A nested call during a text paint is ignored; the flag is cleared at the end, which On
        ' Error Resume Next still reaches when an earlier step fails.
        If mbNotPaint Then

            Exit Sub

        End If


        ' 再帰対応でgoto文をやめる 2011/11/15
        mbNotPaint = True

        ' Clears any clip region left from a line or box so the whole text area paints.
        Region = Nothing

        gra.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

        Dim _
            lLines As Integer


        Dim skyFont As Drawing.Font
        Dim skyBrush As Drawing.SolidBrush
        Dim fstyle As Drawing.FontStyle

        ' 背景色描画
        targetRect = New Rectangle(nStandLeft, nStandTop, ClientRectangle.Width, ClientRectangle.Height)

        ' The background comes from the stored OLE colour mnBackColor, not from the control's
        ' BackColor.
        Using b = New System.Drawing.SolidBrush(ColorTranslator.FromOle(mnBackColor))
            gra.FillRectangle(b, targetRect)
        End Using
        ' コントロールのテキスト取得
        sData = mdlProc.ThatsNull(msData)

        ' Title mode shows eTextDB items as their title in corner brackets instead of the data.
        If mnShowTextMode = 1 Then

            If mdlProc.ClassifyKind(mnKind) = mdlMain.genumCoverItemKind.eTextDB Then

                sData = "《" & msItemTitle & "》"

            End If

        End If


        ' テキストの描画
        fstyle = Drawing.FontStyle.Regular

        If mbFontBold Then fstyle = fstyle Or Drawing.FontStyle.Bold

        If mbFontItalic Then fstyle = fstyle Or Drawing.FontStyle.Italic

        ' Falls back to the control Font when no font name is set; otherwise a copy scaled by zoom
        ' is made, and it is disposed at the end because it is not the control Font.
        skyFont = Font

        If Len(msFont) > 0 Then

            skyFont = New Font(msFont, mwFontSize * mcZoomPer, fstyle)

        End If

        skyBrush = New Drawing.SolidBrush(ColorTranslator.FromOle(mnForeColor))


        ' 暫定対処のためコメント化 2012/02/09
        '文字のない場合サイズを4ピクセル固定にする
        If sData.Length = 0 Then


            sData = ""

            ' Empty text keeps a minimum 4-pixel width and, when a very small fixed height is set,
            ' switches to one line plus underline allowance with mcY2 set to zero so automatic
            ' height takes over.
            If mcX2 * mcZoomPer < 4 Then

                Width = 4

            End If

            If mcY2 <> 0 AndAlso mcY2 * mcZoomPer < 4 Then


                ' Example: line height 20, one underline and zoom 1 give 20 + (20 / 10 + 1) × 1 +
                ' 2 = 25 pixels.
                Height = (mdlMeasureText.GetTextLineHeight(skyFont) + (mdlMeasureText.GetTextLineHeight(skyFont) / 10 + 1) * mnUnderLine + 2) * mcZoomPer

                If mcY2 <> 0 Then

                    mcY2 = 0

                End If

            End If

        Else


            If mcX2 * mcZoomPer < 4 Then

                Width = 4

            End If


            ' Non-empty text follows the same rule, measuring the full text height instead of a
            ' single line.
            If mcY2 <> 0 AndAlso mcY2 * mcZoomPer < 4 Then


                Height = (mdlMeasureText.GetTextHeight(sData, skyFont) + (mdlMeasureText.GetTextHeight(sData, skyFont) / 10 + 1) * mnUnderLine + 2) * mcZoomPer


                If mcY2 <> 0 Then

                    mcY2 = 0

                End If

            Else


                ' Text taller than the shown height is cut down to the most lines that fit, and
                ' the rest is joined onto the last kept line by GetTextLines.
                If mdlMeasureText.GetTextHeight(sData, skyFont) > mcY2ShowPos Then
                    lLines = CheckTextLines(sData)

                    If lLines > 1 Then

                        Dim i As Integer

                        ' Counts down from the full number of lines to 2, testing the measured
                        ' height of i - 1 carriage returns against the shown height; if none fits,
                        ' i ends at 1.
                        For i = lLines To 2 Step -1

                            If mdlMeasureText.GetTextHeight(New String(ControlChars.Cr, i - 1), skyFont) <= mcY2ShowPos Then
                                Exit For
                            End If

                        Next

                        ' When no count above one fits, only the first line is kept as a line,
                        ' with the rest joined onto it.
                        If i > 1 Then

                            sData = GetTextLines(sData, i)

                        Else
                            'MULTI_LINE

                            If (mdlMeasureText.GetTextLineHeight(skyFont) * mcZoomPer) > mcY2ShowPos Then
                                sData = GetTextLines(sData, 1)
                            Else
                                sData = GetTextLines(sData, 1)
                            End If
                        End If
                    Else
                        sData = GetTextLines(sData, 1)
                    End If
                End If
            End If

            'visible_height is replaced by font.GetHeight

        End If


        ' The line step is 97% of the zoomed font's height, so lines sit slightly closer than the
        ' font's own spacing.
        twHeight = skyFont.GetHeight * 0.97F


        ' 入力されるテキストの最後が改行の場合は改行を除去する
        sData = mdlProc.ThatsNull(sData)

        ' 改行を削除する
        While sData.EndsWith(vbCrLf)

            ' Trailing line breaks would add empty lines, so they are stripped one pair at a time;
            ' ab followed by two CRLF pairs becomes ab.
            If sData.Length > 2 Then

                sData = sData.Substring(0, sData.Length - 2)

            Else
                sData = ""
            End If

        End While


        If sData.Length > 0 Then

            Dim sDatas() As String

            Dim i As Integer


            Select Case mnAlign

                Case eCoverAlign.eaLeft

                    mwCurrentX = 0
                    mwCurrentY = 0

                    ' Only the text classes wrap, to the zoomed item width.
                    If MulitiLine() Then
                        sData = WrapText(sData, mcX2 * mcZoomPer, mcY2 * mcZoomPer)
                    End If

                    ' 印刷

                    sDatas = Split(sData, vbCrLf)


                    mwCurrentY = 0

                    For i = 0 To UBound(sDatas)

                        ' Empty lines are replaced by a single space before drawing and measuring.
                        If sDatas(i).Length = 0 Then sDatas(i) = " "

                        gra.DrawString(sDatas(i), skyFont, skyBrush, nStandLeft + mwCurrentX, nStandTop + mwCurrentY)

                        ' Each line moves the shared cursor down by twHeight; underlines add their
                        ' own offsets through PrintUnderLine and then a further 1.5 × zoom.
                        mwCurrentY += twHeight

                        If mnUnderLine > 0 Then

                            PrintUnderLine(mwCurrentY, mdlMeasureText.GetTextCorrectWidthWithSpace(sDatas(i), skyFont, True), gra, nStandLeft, nStandTop)

                            mwCurrentY += 1.5F * mcZoomPer

                        End If

                    Next

                Case eCoverAlign.eaRight

                    If MulitiLine() Then

                        sData = WrapText(sData, mcX2 * mcZoomPer, mcY2 * mcZoomPer)

                    End If

                    sDatas = Split(sData, vbCrLf)


                    mwCurrentY = 0

                    For i = 0 To UBound(sDatas)

                        If sDatas(i).Length = 0 Then

                            sDatas(i) = " "

                        End If


                        ' Right alignment starts each line at the zoomed width minus that line's
                        ' width: a box 200 wide with an 80-pixel line starts it at 120.
                        gra.DrawString(sDatas(i), skyFont, skyBrush, CInt(nStandLeft + CInt(mcX2 * mcZoomPer - mdlMeasureText.GetTextCorrectWidthWithSpace(sDatas(i), skyFont, True))),
                                                                                  nStandTop + mwCurrentY)

                        mwCurrentY += twHeight

                        If mnUnderLine > 0 Then

                            PrintUnderLine(mwCurrentY, mdlMeasureText.GetTextCorrectWidthWithSpace(sDatas(i), skyFont, True), gra, nStandLeft, nStandTop)

                            mwCurrentY += 1.5F * mcZoomPer

                        End If

                    Next

                Case eCoverAlign.eaCenter

                    If MulitiLine() Then sData = WrapText(sData, mcX2 * mcZoomPer, mcY2 * mcZoomPer)

                    sDatas = Split(sData, vbCrLf)
                    mwCurrentY = 0

                    For i = 0 To UBound(sDatas)

                        If sDatas(i).Length = 0 Then

                            sDatas(i) = " "

                        End If


                        ' Centring uses half the spare width: (200 - 80) / 2 = 60.
                        gra.DrawString(sDatas(i), skyFont, skyBrush, nStandLeft + CInt((mcX2 * mcZoomPer - mdlMeasureText.GetTextCorrectWidthWithSpace(sDatas(i), skyFont, True)) / 2),
                                                                                  nStandTop + mwCurrentY)

                        mwCurrentY += twHeight

                        If mnUnderLine > 0 Then

                            PrintUnderLine(mwCurrentY, mdlMeasureText.GetTextCorrectWidthWithSpace(sDatas(i), skyFont, True), gra, nStandLeft, nStandTop)

                            mwCurrentY += 1.5F * mcZoomPer

                        End If

                    Next


                ' Even spacing does not wrap; each line is spread across the zoomed width by
                ' PrintTextAvg, which also moves the cursor down.
                Case eCoverAlign.eaAvg

                    sDatas = Split(sData, vbCrLf)

                    mwCurrentY = 0

                    For i = 0 To UBound(sDatas)

                        If sDatas(i).Length = 0 Then

                            sDatas(i) = " "

                        End If

                        ' 2バイト文字が複数入力されていて且つ均等配置の場合は文字サイズ最大で先頭揃え

                        If sDatas(i).Length <= 1 Then
                            mwCurrentX = 0
                            PrintTextAvg(sDatas(i), 0, CInt(mcX2 * mcZoomPer), gra, skyFont, skyBrush, nStandLeft, nStandTop, twHeight)
                        Else
                            PrintTextAvg(sDatas(i), 0, CInt(mcX2 * mcZoomPer), gra, skyFont, skyBrush, nStandLeft, nStandTop, twHeight)
                        End If

                        If mnUnderLine > 0 Then

                            PrintUnderLine(mwCurrentY, mdlMeasureText.GetTextCorrectWidthWithSpace(sDatas(i), skyFont, True), gra, nStandLeft, nStandTop)

                            mwCurrentY += 1.5F * mcZoomPer

                        End If

                    Next


            End Select

        End If


        Dim skyPen As System.Drawing.Pen


        ' With a border style set, a one-pixel black frame is drawn just inside the control's
        ' edges.
        If mlCtrBorderStyle <> 0 Then


            Me.ForeColor = Drawing.Color.Black

            skyPen = New Drawing.Pen(System.Drawing.Color.Black, 1)

            Using skyPen
                targetRect = Rectangle.FromLTRB(nStandLeft, nStandTop, Me.Width - 1, Me.Height - 1)
                gra.DrawRectangle(skyPen, targetRect)
            End Using

        End If

        ' The height mode is re-derived from mcY2 on every paint: zero means automatic height.
        If mcY2 = 0 Then

            mbAutoHeightMode = True

        Else

            mbAutoHeightMode = False

        End If

        ' The brush is always disposed, the font only when it is the zoomed copy made above.
        skyBrush.Dispose()
        If skyFont IsNot Font Then skyFont.Dispose()

        mbNotPaint = False


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub
    '■■■■■■■■■■■■■■■■■■■■
    '■　文字の長さが対象幅にいっぱいになる様配置して印刷
    '　機能：文字と文字の間隔を指定の幅（対象幅）いっぱいになるように配置して印刷
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub PrintTextAvg(ByVal sText As String, ByVal wLeft As Single, ByVal wWidth As Single, ByVal gra As Drawing.Graphics, ByVal fontDraw As Drawing.Font,
                             ByVal brushDraw As Drawing.Brush, ByVal nStandLeft As Integer, ByVal nStandTop As Integer,
                             ByVal wLineHeight As Single)

        On Error Resume Next

        ' 指定幅で文字と文字の間隔を指定のサイズいっぱいに配置する


        Dim j As Integer
        Dim sOneChar As String

        Dim wSpace As Double


        Dim lTxtLen As Integer

        lTxtLen = sText.Length

        ' The spare width is shared between the gaps: for ABC in 100 pixels with 40 pixels of
        ' text, each gap is (100 - 40) / 2 = 30, while a single character gets no spacing.
        If lTxtLen <= 1 Then
            wSpace = 0
        Else
            wSpace = (wWidth - mdlMeasureText.GetTextCorrectWidthWithSpace(sText, fontDraw, True)) / (lTxtLen - 1)
        End If

        ' 逆順で印刷
        For j = lTxtLen - 1 To 0 Step -1

            ' Characters are placed from last to first; each x is its share of the gaps plus the
            ' measured width of the characters before it, so C sits at 60 plus the width of AB.
            sOneChar = sText.Substring(j, 1)

            mwCurrentX = wLeft + (wSpace * j) + mdlMeasureText.GetTextClientWidth(sText.Substring(0, j), fontDraw)
            ' DrawString
            gra.DrawString(sOneChar, fontDraw, brushDraw, nStandLeft + mwCurrentX, nStandTop + mwCurrentY)

        Next

        ' Moves the shared cursor down one line; mwCurrentX is left at the first character's x.
        mwCurrentY += wLineHeight


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　アンダーラインを印刷
    '　機能：アンダーラインを印刷
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub PrintUnderLine(ByRef lTop As Single, ByVal lWidth As Single, ByVal gra As Drawing.Graphics, ByVal nStandLeft As Integer, ByVal nStandTop As Integer)

        Dim i As Integer
        Dim lLine As Single
        Dim wStart As Single
        Dim [wEnd] As Single


        On Error Resume Next


        ' Underline spacing uses the control's unzoomed Font line height, one tenth of it per
        ' underline.
        lLine = mdlMeasureText.GetTextLineHeight(Font)

        'ボーダースタイル・幅を反映
        Dim lLW As Single

        ' Underlines are 2 × zoom thick when bold, 1 × zoom otherwise.
        If mbFontBold Then
            lLW = CSng(2 * mcZoomPer)
        Else
            lLW = CSng(1 * mcZoomPer)
        End If

        ' Start and end follow the alignment: a centred underline under an 80-pixel line in a
        ' 200-pixel box runs from 60 to 140, and even spacing underlines the full width unless the
        ' line has no width.
        Select Case mnAlign

            Case eCoverAlign.eaLeft

                wStart = 0
                [wEnd] = lWidth

            Case eCoverAlign.eaRight

                wStart = (mcX2 * mcZoomPer) - lWidth
                [wEnd] = (mcX2 * mcZoomPer)

            Case eCoverAlign.eaCenter

                wStart = ((mcX2 * mcZoomPer) - lWidth) / 2
                [wEnd] = (lWidth + ((mcX2 * mcZoomPer) - lWidth) / 2)

            Case eCoverAlign.eaAvg

                If lWidth > 0 Then

                    wStart = 0
                    [wEnd] = mcX2 * mcZoomPer

                Else

                    wStart = 0
                    [wEnd] = lWidth

                End If

        End Select

        Using p1 = New System.Drawing.Pen(ColorTranslator.FromOle(mnForeColor), lLW)

            ' Each of the mnUnderLine lines moves lTop, which is ShowText's mwCurrentY passed by
            ' reference, down a tenth of the line height before drawing, so two underlines with
            ' line height 20 fall 2 and 4 pixels below the text line.
            For i = 1 To mnUnderLine

                lTop += lLine / 10

                gra.DrawLine(p1, nStandLeft + wStart, nStandTop + lTop, nStandLeft + [wEnd], nStandTop + lTop)

            Next


        End Using


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　初期設定
    '　機能：
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub UserControl_Initialize()
        On Error Resume Next
        ' Defaults: redraw on, zoom 1, kind eLine with flag 0, a 12-point default font and nothing
        ' protected; coordinates start at zero, so the first size setters decide the control size.
        mbRedraw = True
        msDefaultFont = "ＭＳ 明朝"
        msSyubetu99Text = "テキスト"
        mcZoomPer = 1
        mnPtn1 = 1
        mnPtn2 = 2
        msPtn_Nm = ""
        mnPtn3 = 1
        mnFlg = 0
        mnKind = mdlMain.genumCoverItemKind.eLine
        msData = ""
        msFont = msDefaultFont
        mwFontSize = 12
        mbFontBold = False
        mcX1 = 0
        mcY1 = 0
        mcX2 = 0
        mcY2 = 0
        mnLines = 0
        mnAlign = 0
        mnLineStyle = 0
        msSData1 = ""
        msSData2 = ""
        msSData3 = ""
        msSData4 = ""
        mnS_Data5 = 0
        mnUnderLine = 0
        mbFontItalic = False
        mnForeColor = 0
        mbProtect = False
        mbAutoHeightMode = False
        ToolTip1.SetToolTip(imgNone, "画像がありません")
        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub
    '■■■■■■■■■■■■■■■■■■■■
    '■　改行
    '　機能：テキストの折り返し
    '■■■■■■■■■■■■■■■■■■■■
    Private Function WrapText(ByVal sText As String, ByVal lWidth As Single, ByVal lHeight As Single) As String
        On Error Resume Next

        Dim sStr As String
        Dim sStrOne As String
        Dim twData As Double
        Dim twDataLine As Double
        Dim sReturn As String


        WrapText = ""

        ' 改行挿入

        sReturn = ""
        sStr = ""

        ' Empty text returns an empty string.
        If mdlProc.ThatsNull(sText).Length = 0 Then

            Exit Function

        End If

        twDataLine = mdlMeasureText.GetTextLineHeight(Font) * mcZoomPer
        ' CRLF is reduced to LF so each break is one character, and it is written back as CRLF.
        sText = Replace(sText, vbCrLf, vbLf)

        For i As Integer = 0 To sText.Length - 1

            sStrOne = sText.Substring(i, 1)

            Select Case sStrOne

                Case vbCr, vbLf

                    twData = twData + twDataLine
                    sStr = ""
                    sReturn = sReturn & vbCrLf


                Case Else

                    sStr = sStr + sStrOne

                    ' Each character joins the current line while the zoomed width of the line so
                    ' far stays within the target width plus 1.5%, a limit of 101.5 for lWidth
                    ' 100; the first character that crosses it starts a new line.
                    If (mdlMeasureText.GetTextWidth(sStr, Font) * mcZoomPer) <= (lWidth * 1.015) Then

                        sReturn = sReturn + sStrOne

                    Else

                        twData = twData + twDataLine
                        sStr = sStrOne
                        sReturn = sReturn & vbCrLf & sStrOne

                    End If

            End Select


        Next


        WrapText = sReturn


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Function
    '■■■■■■■■■■■■■■■■■■■■
    '■　描画
    '　機能：線、ボックス、テキストの描画命令
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub userCovCtr_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        On Error Resume Next
        ' Nothing is drawn while mbRedraw is False. Dispatch is by the raw kind: eLine covers both
        ' lines and boxes, eGridT the table, ePicture images, and every other kind is drawn as
        ' text.
        If mbRedraw Then

            ' MULTI_LINE 
            Select Case mnKind

                Case mdlMain.genumCoverItemKind.eLine
                    ShowLine(e.Graphics, 0, 0)

                Case mdlMain.genumCoverItemKind.eGridT
                    ShowTable(e.Graphics, 0, 0)

                Case mdlMain.genumCoverItemKind.ePicture
                    ShowPicture(e.Graphics, 0, 0)

                Case Else
                    ShowText(e.Graphics, 0, 0)

            End Select

        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　サイズ変更
    '　機能：サイズ変更
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub userCovCtr_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        On Error Resume Next


        ' The image box is kept covering the client area while it is visible.
        If img.Visible Then

            img.SetBounds(0, 0, ClientRectangle.Width, ClientRectangle.Height)

        End If

        If Err.Number <> 0 Then

            Err.Clear()

        End If

    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　線・ボックス種別コンバート（Long → ApiLineは特殊のため）
    '　機能：線・ボックス種別コンバート（Long → ApiLineは特殊のため）
    '■■■■■■■■■■■■■■■■■■■■
    Private Function ConvertLineStyle(ByVal lBorderStyle As Integer) As Drawing2D.DashStyle


        On Error Resume Next

        ' Values outside these cases leave the result at its default, DashStyle.Solid.
        Select Case lBorderStyle

            Case eBorderStyle.FbsSolid
                ' Solid

                ConvertLineStyle = Drawing2D.DashStyle.Solid
            Case eBorderStyle.FbsDash
                ' Dash

                ConvertLineStyle = Drawing2D.DashStyle.Dash
            Case eBorderStyle.FbsDot
                ' Dot

                ConvertLineStyle = Drawing2D.DashStyle.Dot
            Case eBorderStyle.FbsDashDot
                ' DashDot

                ConvertLineStyle = Drawing2D.DashStyle.DashDot
            Case eBorderStyle.FbsDashDotDot
                ' DashDotDot

                ConvertLineStyle = Drawing2D.DashStyle.DashDotDot
            Case eBorderStyle.FbsNull
                ' Null

                ' なんでもいいか?

                ConvertLineStyle = Drawing2D.DashStyle.Solid
            Case eBorderStyle.FbsInsideSolid
                ' InsideSolid

                ' なんでもいいか?

                ConvertLineStyle = Drawing2D.DashStyle.Solid
        End Select


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Function


    '■■■■■■■■■■■■■■■■■■■■
    '■　Ctrが線かを判定する
    '　機能：Ctrが線かを判定する（線：1、ボックス：2、その他：0）
    '■■■■■■■■■■■■■■■■■■■■
    Friend Function IsLine() As mdlMain.genumCoverItemLineFlg

        On Error Resume Next

        ' Only eLine items report a line or box, chosen by the flag; every other kind reports
        ' eNone.
        If mnKind = mdlMain.genumCoverItemKind.eLine Then

            ' 罫線のタイプを返す
            If mnFlg = eCoverPicLine.eplLines Then
                Return mdlMain.genumCoverItemLineFlg.eLine
            Else
                Return mdlMain.genumCoverItemLineFlg.eBox
            End If

        Else
            Return mdlMain.genumCoverItemLineFlg.eNone

        End If

    End Function

    '■■■■■■■■■■■■■■■■■■■■
    '■　改行が何行か
    '　機能：改行が何行かを返す
    '■■■■■■■■■■■■■■■■■■■■
    Private Function CheckTextLines(ByVal sData As String) As Integer
        Dim lPosition As Integer
        Dim i As Integer


        On Error Resume Next


        ' Counts CRLF pairs plus one: a, CRLF, b gives 2, and an empty string gives 1.
        lPosition = 1
        i = 0

        Do
            lPosition = InStr(lPosition, sData, vbCrLf) + 1

            i = i + 1

        Loop While lPosition > 1

        CheckTextLines = i


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Function
    '■■■■■■■■■■■■■■■■■■■■
    '■　行を取得
    '　機能：行を取得（但し、改行を除去後）
    '■■■■■■■■■■■■■■■■■■■■
    Private Function GetTextLines(ByVal sData As String, ByVal lSetLines As Integer) As String
        On Error Resume Next
        Dim sStr As String
        Dim lPosition As Integer
        Dim i As Integer
        Dim bNext As Boolean
        Dim sWork As String
        Dim sWorks As String

        sStr = ""
        sWork = ""
        sWorks = ""

        If Len(sData) > 0 Then
            lPosition = 1
            i = 0

            ' Looks for the lSetLines-th CRLF; if the text has fewer, it is returned unchanged.
            Do
                If i < lSetLines Then

                    lPosition = InStr(lPosition, sData, vbCrLf) + 1
                    i = i + 1

                Else

                    bNext = True
                    Exit Do

                End If

            Loop While lPosition > 1

            GetTextLines = i

            If bNext = True Then

                ' 次行データが存在

                If lPosition - 2 > 0 Then sStr = Strings.Left(sData, lPosition - 2)


                ' Keeps everything before that break and joins the rest onto the last kept line
                ' with spaces: for a, b and c separated by CRLF and lSetLines 2, the result is a,
                ' CRLF, then b c.
                sData = sStr & Replace(Mid(sData, lPosition - 1), vbCrLf, " ")


                ' 改行を除去

                For lPosition = lPosition To Len(sData)

                    ' Any lone CR or LF left after the replacement also becomes a space between
                    ' the joined pieces.
                    sWork = Mid(sData, lPosition, 1)

                    If sWork <> vbCr And sWork <> vbLf Then

                        sWorks = sWorks & sWork

                    Else

                        If Len(sWorks) > 0 Then

                            ' 改行データをスペースへ置き換え

                            sStr = sStr & " " & sWorks
                            sWorks = ""

                            ' 更新

                            lPosition += 1

                        End If

                    End If

                Next


                ' 最終行更新

                If Len(sWorks) > 0 Then

                    sStr = sStr & " " & sWorks

                End If


                ' 更新

                sData = sStr

            End If

        End If

        GetTextLines = sData


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Function

    '■■■■■■■■■■■■■■■■■■■■
    '■　フォント指定した幅を返す
    '　機能：文字の幅を返す（パラメータでフォントの設定値をオーバーライド）
    '　      スケール 単位：ピクセル
    '■■■■■■■■■■■■■■■■■■■■
    Private Function GetTextWidthA(ByVal sStr As String, ByVal sFontName As String, ByVal w As Single, ByVal lFontBold As Integer,
                                   ByVal lFontItalic As Integer) As Single
        Dim fstyle As Drawing.FontStyle


        On Error Resume Next

        ' フォントの初期設定

        If Len(sFontName) = 0 Then

            ' An empty font name falls back to the item font, then to the default font; a size of
            ' zero or less uses mwFontSize.
            If Len(msFont) > 0 Then

                sFontName = msFont

            Else

                sFontName = msDefaultFont

            End If

        End If


        If w <= 0 Then

            w = mwFontSize

        End If


        fstyle = Drawing.FontStyle.Regular

        ' -999 means use the item's own bold setting, any other non-zero value forces bold, and
        ' zero forces regular; italic works the same way.
        If lFontBold = -999 Then

            If mbFontBold Then fstyle = fstyle Or Drawing.FontStyle.Bold

        Else

            If lFontBold <> 0 Then fstyle = fstyle Or Drawing.FontStyle.Bold
        End If

        If lFontItalic = -999 Then

            If mbFontItalic Then fstyle = fstyle Or Drawing.FontStyle.Italic

        Else

            If lFontItalic <> 0 Then fstyle = fstyle Or Drawing.FontStyle.Italic
        End If


        If Err.Number <> 0 Then

            Err.Clear()

        End If


        Dim skyFont As New Drawing.Font(sFontName, w, fstyle)

        ' The width is measured in pixels with the client-width measure from mdlMeasureText.
        GetTextWidthA = mdlMeasureText.GetTextClientWidth(sStr, skyFont)

    End Function
    '■■■■■■■■■■■■■■■■■■■■
    '■　色の明度チェック
    '　機能：色の明度チェック
    '■■■■■■■■■■■■■■■■■■■■
    Private Function CheckProtectColor(ByRef lColor As Integer) As Integer
        Dim lR As Integer
        Dim lG As Integer
        Dim lB As Integer


        On Error Resume Next

        ' Splits the integer into its high, middle and low bytes, named lR, lG and lB in that
        ' order.
        lR = CInt(Int(lColor / 65536))
        lG = CInt(Int((lColor And 65280) / 256))
        lB = CInt(Int(lColor And 255))


        ' Light colours, with all three parts above 64 or a total above 400, are scaled so the
        ' parts add up to about 400: 255, 255, 255 gives a factor of 400 / 765, so each part
        ' becomes 133.
        If (lR > 64 And lG > 64 And lB > 64) Or (lR + lG + lB > 400) Then

            Dim ww As Double

            ww = 400 / (lR + lG + lB)

            lR = lR * ww
            lG = lG * ww
            lB = lB * ww
        End If


        ' The result is rebuilt with RGB taking lB as its first argument and lR as its last.
        CheckProtectColor = RGB(lB, lG, lR)


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Function
    '■■■■■■■■■■■■■■■■■■■■
    '■　入力されたテキストの高さを自動調整
    '　機能：入力されたテキストの高さを自動調整する
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub GetHeigthAutoCalc()
        ' Runs only for items whose Y2 twip value is zero, that is automatic height; a fixed
        ' height is not overwritten here.
        On Error Resume Next
        '自動計算ブロックで改行が含まれている場合への対応 2014/05/09
        If mcY2Twip <> 0 Then Exit Sub

        Dim lLineHeight As Single
        Dim lCurrentHeight As Single
        Dim sDatas() As String
        Dim sWork As String
        Dim i As Integer

        ' 行間を取得（改行データに影響されないように）
        lLineHeight = mdlMeasureText.GetTextClientLineHeight(Font)

        ' Measures the same text ShowText draws, including the bracketed title in title mode.
        sWork = mdlProc.ThatsNull(msData)
        If mnShowTextMode = 1 Then
            If mdlProc.ClassifyKind(mnKind) = mdlMain.genumCoverItemKind.eTextDB Then sWork = "《" & msItemTitle & "》"
        End If
        ' Wraps only for left, centre and right alignment, as ShowText does, so the counted lines
        ' match the drawn ones.
        Select Case mnAlign

            Case eCoverAlign.eaLeft, eCoverAlign.eaCenter, eCoverAlign.eaRight
                If MulitiLine() Then sWork = WrapText(sWork, mcX2 * mcZoomPer, mcY2 * mcZoomPer)

        End Select

        sDatas = Split(sWork, vbCrLf)

        For i = 0 To sDatas.Length - 1

            ' Each line adds one zoomed line height, plus (line height / 10 + 1) × underline count
            ' × zoom when underlined: line height 16, three lines, one underline and zoom 1 give 3
            ' × (16 + 2.6) = 55.8.
            lCurrentHeight = lCurrentHeight + (lLineHeight * mcZoomPer)

            If mnUnderLine > 0 Then

                lCurrentHeight = lCurrentHeight + ((lLineHeight / 10 + 1) * mnUnderLine * mcZoomPer)

            End If


        Next


        If lCurrentHeight <= 0 Then

            lCurrentHeight = lLineHeight
        End If


        ' Adds the difference between the full and the client line height measures once, so the
        ' last line gets the font's full spacing.
        lCurrentHeight = lCurrentHeight + mdlMeasureText.GetTextLineHeight(Font) - lLineHeight

        ' Height takes the result as a whole number, and the ShowPos and Real values are read back
        ' from it so they match the control's actual size.
        Height = lCurrentHeight

        mcY2ShowPos = Height

        mcY2ShowPosReal = Height / mcZoomPer
        mcY2ShowPosRealTwip = mdlProc.GetScalePixelsToTwips(Height / mcZoomPer)


        If Err.Number <> 0 Then

            Err.Clear()

        End If


    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　キー入力
    '　機能：キーの入力
    '■■■■■■■■■■■■■■■■■■■■
    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean

        On Error Resume Next

        Select Case keyData

            ' Arrow keys are claimed as input keys so they reach KeyDown instead of moving focus;
            ' all other keys keep the base behaviour.
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down

            Case Else

                Return MyBase.IsInputKey(keyData)

        End Select


        If Err.Number <> 0 Then

            Err.Clear()

        End If


        Return True


    End Function

    Friend Sub DrawMe(g As Graphics)
    End Sub

    '■■■■■■■■■■■■■■■■■■■■
    '■　画像なしマーク
    '　機能：画像なしマークの表示非表示
    '■■■■■■■■■■■■■■■■■■■■
    Private Sub ShowPictureNone()
        On Error Resume Next
        ' For pictures the no-image mark stays hidden only when both a file name and an image are
        ' held; otherwise the image is cleared and the mark is shown. Other kinds lose any image
        ' and hide the mark.
        If mnKind = mdlMain.genumCoverItemKind.ePicture Then
            If Len(msBmpFile) > 0 AndAlso Not img.Image Is Nothing Then
                imgNone.Visible = False
            Else
                img.Image = Nothing
                imgNone.Visible = True
            End If
        Else
            img.Image = Nothing
            imgNone.Visible = False
        End If


        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
End Class
