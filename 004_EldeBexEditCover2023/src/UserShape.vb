' Shows a thin shape as a control whose window region is cut to that shape: a one-pixel line
' (diagonal, vertical or horizontal) or a one-pixel rectangular frame. Every property setter
' stores its value and then calls the Resize handler directly. The region is therefore rebuilt
' both on a real resize and whenever the mode, colour, direction or border settings change. The
' Resize handler builds a GraphicsPath, makes it the new Region and disposes the old one. The
' Paint handler then floods the surface with the line colour, and only the pixels inside the
' region show.
Imports System.Drawing.Drawing2D

Friend Class UserShape
    Private mcolorLine As Color = Color.Black
    ''' <summary>
    ''' Chooses which path the Resize handler builds (eLine, eBox or eNone); any other value leaves
    ''' the region as it was.
    ''' </summary>
    Private meLineFlg As mdlMain.genumCoverItemLineFlg
    ''' <summary>
    ''' Direction in eLine mode: 0 runs from top-left to bottom-right, 1 from bottom-left to
    ''' top-right.
    ''' </summary>
    Private mnMuki As Integer

    Private mnBorderStyle As DashStyle
    Private mnBorderWidth As Integer = 2
    ''' <summary>
    ''' Re-entrancy guard: set while the region is being rebuilt, so a nested call into the Resize
    ''' handler returns at once.
    ''' </summary>
    Private mbResizing As Boolean
    Dim mnHeight As Integer
    Dim mnWidth As Integer
    Friend Property Mode() As mdlMain.genumCoverItemLineFlg
        Get
            On Error Resume Next
            Mode = meLineFlg
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As mdlMain.genumCoverItemLineFlg)
            On Error Resume Next
            meLineFlg = Value
            ' Rebuilding immediately keeps the visible shape in step with the new mode without
            ' waiting for a real resize.
            userShape_Resize(Me, New System.EventArgs())
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend Property BorderColor() As Color
        Get
            On Error Resume Next
            BorderColor = mcolorLine
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As Color)
            On Error Resume Next
            mcolorLine = Value
            userShape_Resize(Me, New System.EventArgs())
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend Property BorderStyle() As DashStyle
        Get
            On Error Resume Next
            BorderStyle = mnBorderStyle
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As DashStyle)
            On Error Resume Next
            mnBorderStyle = Value
            userShape_Resize(Me, New System.EventArgs())
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend Property BorderWidth() As Integer
        Get
            On Error Resume Next
            BorderWidth = mnBorderWidth
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next
            ' Zero or negative widths are ignored and the previous width is kept, but the region
            ' is still rebuilt.
            If Value > 0 Then
                mnBorderWidth = Value
            End If
            userShape_Resize(Me, New System.EventArgs())
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend Property Muki() As Integer
        Get
            On Error Resume Next
            Muki = mnMuki
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next
            mnMuki = Value
            userShape_Resize(Me, New System.EventArgs())
            If Err.Number Then Err.Clear()
        End Set
    End Property
    Private Sub userShape_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        ' With Resume Next, a failing step is skipped and execution still reaches the lines that
        ' clear mbResizing and Err, so the guard cannot stay set.
        On Error Resume Next
        If mbResizing Then Exit Sub
        mbResizing = True
        Me.BackColor = mcolorLine

        ' The shape is inset 2 pixels from the client edge, and n3 and n4 are the far coordinates;
        ' for example, a 104x104 client gives n3 = n4 = 100.
        Dim n1 As Integer = 2
        Dim n2 As Integer = 2
        Dim n3 As Integer = Me.ClientRectangle.Width - 4
        Dim n4 As Integer = Me.ClientRectangle.Height - 4

        Dim nX As Integer
        Dim nY As Integer
        Dim nX2 As Integer
        Dim nY2 As Integer
        Dim gp As GraphicsPath
        ' Kept so it can be disposed once the new region has replaced it.
        Dim rgnOld As Region = Me.Region
        Select Case meLineFlg
            Case mdlMain.genumCoverItemLineFlg.eLine
                nX = n1
                ' Only directions 0 and 1 set the end point; for other values nX2, nY and nY2 stay
                ' at zero.
                Select Case mnMuki
                    Case 0
                        nX2 = n3
                        nY = n2
                        nY2 = n4
                    Case 1
                        nX2 = n3
                        nY = n4
                        nY2 = n2
                End Select
                '--nX,nY (0,0)を基点としてnX2,nY2の終了点へ向かう直線
                '   nX,nY    5                   4
                '       *-------------------*
                '       |                   |
                '       |                   |
                '       |                   |
                '   (0) *-------------------* (1)
                '       0                   1
                'バッファ(幅1pxの場合)
                ' UPPER Line i     0 --------- (0)       ( 1)--------- 1   i+1 
                '                   -
                ' LOWER Line i+n-1 -            N-1 --- N-2
                '              min = 2
                '              max = (PlX+PlY)*2
                Dim dblWidth As Single = CSng(0.5)
                gp = New GraphicsPath
                ' A client width of 5 to 7 puts n3 within 1 of n1, so the line is treated as
                ' vertical: the end X is forced to the start X and the outline is a 1-pixel-wide
                ' rectangle padded 0.5 beyond each end.
                If Math.Abs(n1 - n3) <= 1 Then
                    '垂直な場合
                    nX2 = nX
                    Dim pts(4) As PointF
                    pts(0) = New PointF(nX - 1 * dblWidth, nY - 1 * dblWidth)
                    pts(1) = New PointF(nX + 1 * dblWidth, nY - 1 * dblWidth)
                    pts(2) = New PointF(nX2 + 1 * dblWidth, nY2 + 1 * dblWidth)
                    pts(3) = New PointF(nX2 - 1 * dblWidth, nY2 + 1 * dblWidth)
                    pts(4) = New PointF(nX - 1 * dblWidth, nY - 1 * dblWidth)
                    gp.AddPolygon(pts)
                    gp.AddLine(nX, nY, nX2, nY2)
                Else
                    '水平な場合
                    If Math.Abs(n2 - n4) <= 1 Then
                        ' Likewise, a client height of 5 to 7 makes the line horizontal: the end Y
                        ' is forced to the start Y and the outline is a 1-pixel-high rectangle
                        ' padded 0.5 beyond each end.
                        nY2 = nY
                        Dim pts(4) As PointF
                        pts(0) = New PointF(nX - 1 * dblWidth, nY - 1 * dblWidth)
                        pts(1) = New PointF(nX2 + 1 * dblWidth, nY2 - 1 * dblWidth)
                        pts(2) = New PointF(nX2 + 1 * dblWidth, nY2 + 1 * dblWidth)
                        pts(3) = New PointF(nX - 1 * dblWidth, nY2 + 1 * dblWidth)
                        pts(4) = New PointF(nX - 1 * dblWidth, nY - 1 * dblWidth)
                        gp.AddPolygon(pts)
                        gp.AddLine(nX, nY, nX2, nY2)
                    Else
                        ' For the diagonal, direction 0 moves the end 2 pixels further right and
                        ' down; direction 1 moves the end X 2 right and the start Y 2 down.
                        If nX < nX2 Then
                            If nY < nY2 Then
                                nX2 = nX2 + 2
                                nY2 = nY2 + 2
                            Else
                                nX2 = nX2 + 2
                                nY = nY + 2
                            End If
                        Else
                            If nY < nY2 Then
                            Else
                            End If
                        End If
                        Dim pts(6) As PointF
                        ' cntrY and cntrX are the cosine and sine of the line angle scaled to half
                        ' a pixel, so each point steps half a pixel along or across the line from
                        ' an endpoint. For direction 0 on a 104x104 client, the start is (2,2),
                        ' the end is (104,104) and the angle is 45 degrees. Both offsets are then
                        ' about 0.354, giving pts(0) (1.646,1.646) and pts(3) (104.354,104.354): a
                        ' band about one pixel wide with squared ends.
                        Dim cntrAngle As Double = Math.Atan2(nY2 - nY, nX2 - nX)
                        Dim cntrX As Single = CSng(Math.Sin(cntrAngle) * dblWidth)
                        Dim cntrY As Single = CSng(Math.Cos(cntrAngle) * dblWidth)

                        pts(0) = New PointF(nX - cntrY, nY - cntrX)
                        pts(1) = New PointF(nX + cntrX, nY - cntrY)
                        pts(2) = New PointF(nX2 + cntrX, nY2 - cntrY)
                        pts(3) = New PointF(nX2 + cntrY, nY2 + cntrX)
                        pts(4) = New PointF(nX2 - cntrX, nY2 + cntrY)
                        pts(5) = New PointF(nX - cntrX, nY + cntrY)
                        pts(6) = New PointF(nX - cntrY, nY - cntrX)
                        gp.AddPolygon(pts)
                        gp.AddLine(nX, nY, nX2, nY2)
                    End If
                End If
                Me.Region = New Region(gp)

            Case mdlMain.genumCoverItemLineFlg.eBox
                Dim nX1 As Integer = n1
                Dim nY1 As Integer = n2
                ' The frame is four 1-pixel edge rectangles that do not overlap; the sides start
                ' one row lower and are two rows shorter, because overlapping areas in a path with
                ' the default alternate fill mode would cancel out. For a 20x20 client, nW = nH =
                ' 17: top (2,2,17,1), left (2,3,1,15), right (18,3,1,15), bottom (2,18,17,1).
                Dim nW As Integer = n3 + 1
                Dim nH As Integer = n4 + 1
                gp = New GraphicsPath
                gp.AddRectangle(New Rectangle(nX1, nY1, nW, 1))
                gp.AddRectangle(New Rectangle(nX1, nY1 + 1, 1, nH - 2))
                gp.AddRectangle(New Rectangle(nX1 + nW - 1, nY1 + 1, 1, nH - 2))
                gp.AddRectangle(New Rectangle(nX1, nY1 + nH - 1, nW, 1))
                Me.Region = New Region(gp)
            Case mdlMain.genumCoverItemLineFlg.eNone
                Dim nX1 As Integer = n1
                Dim nY1 As Integer = n2
                ' Same frame as eBox but one pixel smaller, since the size is n3 and n4; a 20x20
                ' client puts the right and bottom edges at 17 instead of 18.
                Dim nW As Integer = n3
                Dim nH As Integer = n4
                gp = New GraphicsPath
                gp.AddRectangle(New Rectangle(nX1, nY1, nW, 1))
                gp.AddRectangle(New Rectangle(nX1, nY1 + 1, 1, nH - 2))
                gp.AddRectangle(New Rectangle(nX1 + nW - 1, nY1 + 1, 1, nH - 2))
                gp.AddRectangle(New Rectangle(nX1, nY1 + nH - 1, nW, 1))
                Me.Region = New Region(gp)
        End Select
        ' The old region is disposed only when a new one was assigned; if no case matched, Region
        ' is unchanged and gp is still Nothing.
        If rgnOld IsNot Nothing AndAlso rgnOld IsNot Me.Region Then rgnOld.Dispose()
        If gp IsNot Nothing Then gp.Dispose()

        mbResizing = False
        If Err.Number Then Err.Clear()
    End Sub
    Private Sub UserShape_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Only pixels inside Region are shown, so filling the whole surface with the line colour
        ' draws exactly the shape.
        e.Graphics.Clear(mcolorLine)
        If Err.Number Then Err.Clear()
    End Sub
End Class
