' Holds a rectangle as left, top, right and bottom edges, together with the paper size it must fit
' on. Width and Height are derived from the edges, and setting them moves only the right or bottom
' edge. CheckPos slides the rectangle back onto the paper, keeping its size where it fits, while
' CheckSize clips the edges to the paper instead. Both need PaperWidth and PaperHeight set first,
' and both finish by ordering each edge pair.
Option Explicit On

Class ClassRect

    Private mlLeft As Integer
    Private mlTop As Integer

    Private mlRight As Integer
    Private mlBottom As Integer

    ''' <summary>
    ''' These are the paper bounds used by CheckPos and CheckSize; with their default of zero, any
    ''' positive right or bottom edge counts as off the paper.
    ''' </summary>
    Private mlPaperWidth As Integer
    Private mlPaperHeight As Integer

    Friend Property PaperWidth() As Integer
        Get

            On Error Resume Next

            PaperWidth = mlPaperWidth

            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Get
        Set(ByVal Value As Integer)

            On Error Resume Next

            mlPaperWidth = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Set
    End Property

    Friend Property PaperHeight() As Integer
        Get

            On Error Resume Next

            PaperHeight = mlPaperHeight

            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Get
        Set(ByVal Value As Integer)

            On Error Resume Next

            mlPaperHeight = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Set
    End Property

    Friend Property LeftPos() As Integer
        Get

            On Error Resume Next

            LeftPos = mlLeft

            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Get
        Set(ByVal Value As Integer)

            On Error Resume Next

            mlLeft = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Set
    End Property

    Friend Property Top() As Integer
        Get

            On Error Resume Next

            Top = mlTop

            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Get
        Set(ByVal Value As Integer)

            On Error Resume Next

            mlTop = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Set
    End Property

    Friend Property RightPos() As Integer
        Get

            On Error Resume Next

            RightPos = mlRight

            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Get
        Set(ByVal Value As Integer)

            On Error Resume Next

            mlRight = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Set
    End Property

    Friend Property Bottom() As Integer
        Get

            On Error Resume Next

            Bottom = mlBottom

            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Get
        Set(ByVal Value As Integer)

            On Error Resume Next

            mlBottom = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Width is right minus left, and setting it keeps left fixed, e.g. left 10 with Width 50 gives
    ''' right 60.
    ''' </summary>
    Friend Property Width() As Integer
        Get

            On Error Resume Next

            Width = mlRight - mlLeft

            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Get
        Set(ByVal Value As Integer)

            On Error Resume Next

            mlRight = mlLeft + Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Height likewise keeps top fixed and moves bottom.
    ''' </summary>
    Friend Property Height() As Integer
        Get

            On Error Resume Next

            Height = mlBottom - mlTop

            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Get
        Set(ByVal Value As Integer)

            On Error Resume Next

            mlBottom = mlTop + Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Moves the rectangle without resizing it, first off negative coordinates and then back from
    ''' beyond the paper edge.
    ''' </summary>
    Friend Sub CheckPos()

        On Error Resume Next

        Dim l As Integer

        ' Shifting right by the same amount as left keeps the width, e.g. left -5 and right 20
        ' become 0 and 25.
        If mlLeft < 0 Then
            mlRight = mlRight - mlLeft
            mlLeft = 0
        End If

        If mlTop < 0 Then
            mlBottom = mlBottom - mlTop
            mlTop = 0
        End If

        ' Pulls both edges back by the overflow, e.g. paper width 100 with left 80 and right 120
        ' gives overflow 20 and edges 60 and 100. This runs after the zero check, so a rectangle
        ' wider than the paper ends with a negative left.
        If mlRight > mlPaperWidth Then
            l = mlRight - mlPaperWidth
            mlLeft = mlLeft - l
            mlRight = mlRight - l
        End If
        If mlBottom > mlPaperHeight Then
            l = mlBottom - mlPaperHeight
            mlTop = mlTop - l
            mlBottom = mlBottom - l
        End If
        ' The swaps restore left not above right and top not above bottom when the edges were
        ' given in reverse order.
        If mlLeft > mlRight Then
            SwapValue(mlLeft, mlRight)
        End If
        If mlTop > mlBottom Then
            SwapValue(mlTop, mlBottom)
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Fits the rectangle to the paper by cutting edges back to the bounds instead of moving it, so
    ''' its size shrinks, e.g. paper width 100 with left -10 and right 120 gives 0 and 100.
    ''' </summary>
    Friend Sub CheckSize()

        On Error Resume Next

        If mlLeft < 0 Then
            mlLeft = 0
        End If
        If mlTop < 0 Then
            mlTop = 0
        End If

        If mlRight > mlPaperWidth Then
            mlRight = mlPaperWidth
        End If
        If mlBottom > mlPaperHeight Then
            mlBottom = mlPaperHeight
        End If

        ' If left started beyond the paper, clamping right can leave it below left, and the swap
        ' puts them back in order.
        If mlLeft > mlRight Then
            SwapValue(mlLeft, mlRight)
        End If
        If mlTop > mlBottom Then
            SwapValue(mlTop, mlBottom)
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Exchanges two variables through ByRef, so the callers' fields change in place.
    ''' </summary>
    Private Sub SwapValue(ByRef Value1 As Integer, ByRef Value2 As Integer)

        On Error Resume Next

        Dim l As Integer

        l = Value1
        Value1 = Value2
        Value2 = l

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

End Class
