' Builds the form's grid and option-box controls at run time. Each builder appends the new control
' to a list that keeps a hidden placeholder at position 0, so real controls start at 1. It then
' wires the control's events to the form's handlers, adds it to the given container or to the
' form, and returns its list position so callers can address it later. A helper strips the "_n"
' suffix these controls are named with, and the button handler ignores errors raised by the
' routine it calls.
Imports C1.Win.C1FlexGrid

Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads and writes the mbEventPass field unchanged.
    ''' </summary>
    Friend Property EventPass() As Boolean
        Get
            EventPass = mbEventPass
        End Get
        Set(ByVal Value As Boolean)
            mbEventPass = Value
        End Set
    End Property

#Region "gird CriGrid"
    Private Function AddControlGrid(ByVal objParent As Object) As Integer
        Dim Ind As Integer
        Ind = GridCris.Count()
        ' On an empty list a hidden placeholder fills slot 0, so the first real grid gets index 1.
        ' A second call then sees Count = 2 and uses 2, keeping each index equal to the grid's
        ' list position.
        If Ind = 0 Then
            '最初にコントロール配列に追加する場合はインデックス0にダミーを追加

            Dim gridCriD As New C1.Win.C1FlexGrid.C1FlexGrid   '見出し
            gridCriD.Visible = False

            gridCriD.StartEditing()
            gridCriD.FinishEditing(True)

            GridCris.Add(gridCriD)

            Ind = 1
        End If
        Dim gridCri As New C1.Win.C1FlexGrid.C1FlexGrid   '見出し
        gridCri.Visible = False

        ' The suffix matches the list index, for example gridCri_2, and GetControlName trims it
        ' back to gridCri.
        gridCri.Name = "gridCri_" & Ind.ToString

        gridCri.StartEditing()
        gridCri.FinishEditing(True)

        AddHandler gridCri.AfterEdit, AddressOf GridCri_AfterEdit
        AddHandler gridCri.AfterRowColChange, AddressOf GridCri_AfterRowColChange
        AddHandler gridCri.DoubleClick, AddressOf GridCri_DoubleClick
        AddHandler gridCri.Enter, AddressOf GridCri_Enter
        AddHandler gridCri.KeyDown, AddressOf GridCri_KeyDown
        AddHandler gridCri.StartEdit, AddressOf GridCri_StartEdit
        AddHandler gridCri.ValidateEdit, AddressOf GridCri_ValidateEdit

        ' Ind equals the list count before this Add, so GridCris(Ind) below refers to this grid.
        GridCris.Add(gridCri)

        With GridCris(Ind)
            .Cols.Count = 7

            .Item(0, 0) = "Edit"        '0
            .Item(0, 1) = "Index"       '1
            .Item(0, 2) = "Code"        '2
            .Item(0, 3) = "名称"        '3
            .Item(0, 4) = "規格"        '4
            .Item(0, 5) = "単位"        '5
            .Item(0, 6) = "単価"        '6

            .Cols(0).TextAlign = TextAlignEnum.RightCenter
            .Cols(1).TextAlign = TextAlignEnum.RightCenter
            .Cols(2).TextAlign = TextAlignEnum.LeftCenter

            .Cols(3).TextAlign = TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = TextAlignEnum.LeftCenter
            .Cols(5).TextAlign = TextAlignEnum.CenterCenter
            .Cols(6).TextAlign = TextAlignEnum.RightCenter

            SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterTop)

            ' The Edit, Index and Code columns are visible only in staff mode, which also gets a
            ' horizontal scroll bar.
            .Cols(0).Visible = gbStaffMode
            .Cols(1).Visible = gbStaffMode
            .Cols(2).Visible = gbStaffMode

            .Cols(0).Width = 10
            .Cols(1).Width = 10
            .Cols(2).Width = 10
            ' 1000 / 30 is a Double of about 33.33, and the conversion to the integer width gives
            ' 33.
            .Cols(5).Width = 1000 / 30

            .Cols(0).Name = "EDIT"
            .Cols(1).Name = "INDEX"
            .Cols(2).Name = "CODE"
            .Cols(3).Name = "NAME"
            .Cols(4).Name = "STAND"
            .Cols(5).Name = "UNIT"
            .Cols(6).Name = "PRICE"

            .AllowEditing = True
            .AllowDragging = AllowDraggingEnum.None
            .Cols.MinSize = 10
            .FocusRect = FocusRectEnum.Light
            .HighLight = HighLightEnum.Always
            .KeyActionEnter = KeyActionEnum.None
            .SelectionMode = SelectionModeEnum.Row
            If gbStaffMode = False Then
                .ScrollBars = ScrollBars.Vertical
            Else
                .ScrollBars = ScrollBars.Both
            End If

            ' Each new grid copies its default focus and highlight colours into these shared
            ' variables, so the grid created last sets them.
            gcolorGridFocusBackColor = .Styles.Focus.BackColor
            gcolorGridFocusForeColor = .Styles.Focus.ForeColor

            gcolorGridHighlightBackColor = .Styles.Highlight.BackColor
            gcolorGridHighlightForeColor = .Styles.Highlight.ForeColor

        End With

        ' objParent is late-bound, so any container with a Controls collection works. Nothing
        ' places the grid directly on the form.
        If objParent Is Nothing Then
            Me.Controls.Add(GridCris(Ind))
        Else
            objParent.Controls.Add(GridCris(Ind))
        End If

        GridCris(Ind).BringToFront()

        AddControlGrid = Ind

    End Function
#End Region

#Region "user Option"
    Private Function AddControlUserOpt(ByVal objParent As Object) As Integer
        Dim Ind As Integer

        Ind = UserOpts.Count()
        ' This uses the same placeholder scheme as AddControlGrid, so option boxes also start at
        ' index 1.
        If Ind = 0 Then
            '最初にコントロール配列に追加する場合はインデックス0にダミーを追加

            'ダミー登録
            UserOpts.Add(New userOptionBox)
            UserOpts(0).Visible = False

            Ind = 1
        End If

        UserOpts.Add(New userOptionBox)

        UserOpts(Ind).Name = "userOpt_" & Ind.ToString
        AddHandler UserOpts(Ind).ButtonClick, AddressOf UserOpt_Click


        If objParent Is Nothing Then
            Me.Controls.Add(UserOpts(Ind))
        Else
            objParent.Controls.Add(UserOpts(Ind))
        End If
        UserOpts(Ind).BringToFront()

        AddControlUserOpt = Ind

    End Function
#End Region

    ''' <summary>本入力画面で生成したコントロールの名称取得</summary>
    Private Function GetControlName(ByVal sName As String) As String
        ' For example, "userOpt_12" becomes "userOpt" and "a_b_3" becomes "a_b". A name without an
        ' underscore is returned unchanged.
        If sName.LastIndexOf("_") > -1 Then
            sName = sName.Substring(0, sName.LastIndexOf("_"))   '左から
        End If
        GetControlName = sName
    End Function

    Private Sub ButtonShowBeforeVal_Click(sender As System.Object, e As System.EventArgs) Handles ButtonShowBeforeVal.Click
        ' Any error raised from ShowBeforeVal is ignored: execution resumes here and the error
        ' state is cleared.
        On Error Resume Next
        ShowBeforeVal()
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub FormSpe_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        If Err.Number Then
            Err.Clear()
        End If

    End Sub
End Class
