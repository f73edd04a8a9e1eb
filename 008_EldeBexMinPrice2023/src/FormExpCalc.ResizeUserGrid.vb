' Lays out the expense-calculation form for several calculation modes by placing group boxes in
' pixel coordinates, then fitting each embedded FlexGrid into its box and its rows into the grid.
' Each Resize routine chains positions, reading a box's Left, Top, Width or Height back from the
' box placed just before it. Because of this, the order of SetBounds calls matters, and changing
' one box shifts everything placed after it. ResizeGrid and SetGridRowHeightAuto are the shared
' helpers used after grid-bearing boxes are sized. Every routine runs under On Error Resume Next,
' so a failing step is skipped silently and Err is cleared before returning.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class FormExpCalc
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds two stacks, both starting at (10, 8): one with the work-type group, the place group
    ''' and round group 0, and one with the rate group and round group 1. The tab control, side
    ''' buttons, check boxes and form size are then all derived from GroupRound1's final bounds.
    ''' </summary>
    Private Sub ResizeSuidouSai()
        Dim pos As Rectangle
        On Error Resume Next '水道細則用サイズ調整処理
        
        pos.X = 10
        pos.Y = 8
        pos.Width = 240
        pos.Height = 80
        GroupKousyu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupKousyu, GridKousyu)
        
        pos.X = GroupKousyu.Left
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 10
        pos.Width = GroupKousyu.Width
        pos.Height = 80
        GroupBasyo.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupBasyo, GridBasyo)
        
        pos.X = GroupBasyo.Left
        pos.Y = GroupBasyo.Top + GroupBasyo.Height + 10
        pos.Width = 240
        pos.Height = 73
        GroupRound0.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGroupRoundObject(0)

        pos.X = 10
        pos.Y = 8
        pos.Width = 240
        ' Sizes the box to hold every row at the first row's displayed height, plus 23 for caption
        ' and border. For example, 4 rows of 20 px give 103, so ResizeGrid leaves an 81 px grid
        ' and fits 20 px rows.
        pos.Height = GridRitu1.Rows(0).HeightDisplay * GridRitu1.Rows.Count + 23
        GroupRitu1.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupRitu1, GridRitu1)
        GroupRitu1.Visible = True
        
        With GridRitu1
            ' Starts from a width of 0, then gives explicit widths only to Name (client width less
            ' 66) and Per.
            SetGridAllColWidth(.Cols, 0)
            .Cols("Name").Width = .ClientSize.Width - 66
            .Cols("Per").Width = 1
        End With

        pos.X = GroupRitu1.Left
        pos.Y = GroupRitu1.Top + GroupRitu1.Height + 16
        pos.Width = 240
        pos.Height = 73
        GroupRound1.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGroupRoundObject(1)
        
        pos.Y = 3
        pos.X = 3
        ' Repeats GroupRound1's left margin on the right side and adds 6. With Left 10 and Width
        ' 240 this gives 10 + 240 + 10 + 6 = 266.
        pos.Width = GroupRound1.Left + GroupRound1.Width + GroupRound1.Left + 6
        ' GroupRound1's coordinates are relative to the tab page, so TabMainPage1.Top is added to
        ' cover the tab header.
        pos.Height = GroupRound1.Top + GroupRound1.Height + 13 + TabMainPage1.Top
        TabMain.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        
        ' OK, Cancel and Renewal share one column 10 px to the right of the tab control.
        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        
        ButtonHosei.Visible = False
        
        pos.Y = TabMain.Top + TabMain.Height + 6
        pos.X = 6
        ' BoundsSpecified.Location moves the check box but keeps its current size, so the zero
        ' width and height are ignored.
        CheckImageUp.SetBounds(pos.X, pos.Y, 0, 0, BoundsSpecified.Location)
        pos.Y = CheckImageUp.Top + CheckImageUp.Height + 3
        pos.X = 6
        CheckExpDisp.SetBounds(pos.X, pos.Y, 0, 0, BoundsSpecified.Location)
        pos.Y = CheckExpDisp.Top + CheckExpDisp.Height + 3
        pos.X = 6
        CheckTax.SetBounds(pos.X, pos.Y, 0, 0, BoundsSpecified.Location)
        
        ' The check box bottom is client-relative, so gnTitleHeight is added on top of it to get
        ' the form height.
        Me.Height = gnTitleHeight + CheckTax.Top + CheckTax.Height + 3
        ' Me.Width minus ClientRectangle.Width is the non-client border width, so the client area
        ' ends 10 px past ButtonOK.
        Me.Width = ButtonOK.Left + ButtonOK.Width + (Me.Width - Me.ClientRectangle.Width) + 10
        
        TextToolTip.Visible = False
        GridOther.Visible = False
    
        ' Clears any error left behind by Resume Next so the caller does not see a stale
        ' Err.Number.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Two columns: the work-type and place groups on the left, and the prepayment, contract and
    ''' round group 0 boxes on the right starting at GroupKousyu's top. Only the tab control's width
    ''' is recomputed here; its height stays as it was.
    ''' </summary>
    Private Sub ResizeJyosen()
        Dim pos As Rectangle
        On Error Resume Next
        
        pos.X = 10
        pos.Y = 8
        pos.Width = 253
        pos.Height = 60
        GroupKousyu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupKousyu, GridKousyu)
        
        pos.X = GroupKousyu.Left
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 10
        pos.Width = GroupKousyu.Width
        pos.Height = 120
        GroupBasyo.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupBasyo, GridBasyo)

        ' The right column starts 10 px past GroupKousyu, at 10 + 253 + 10 = 273.
        pos.X = GroupKousyu.Left + GroupKousyu.Width + 10
        pos.Y = GroupKousyu.Top
        pos.Width = 243
        pos.Height = 120
        GroupMaebarai.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupMaebarai, GridMaebarai)
        
        pos.X = GroupMaebarai.Left
        pos.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
        pos.Width = GroupMaebarai.Width
        pos.Height = 80
        GroupKeiyaku.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku)
        ButtonKeiyaku.Visible = False
        
        pos.X = GroupKeiyaku.Left
        pos.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
        pos.Width = GroupKeiyaku.Width
        pos.Height = 66
        GroupRound0.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGroupRoundObject(0)
        
        pos.Y = GroupRound0.Top + GroupRound0.Height + 10
        pos.X = GroupBasyo.Left
        pos.Width = GroupBasyo.Width
        pos.Height = 16
        ' The check box is positioned only when its Tag is "1"; otherwise it keeps its current
        ' bounds.
        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            CheckHisaiRoumu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
            pos.Y = pos.Y + pos.Height + 3
        End If
        
        ' ButtonTouki sits flush against GroupRound0's bottom edge, with no gap.
        ButtonTouki.Top = GroupRound0.Top + GroupRound0.Height
        
        ' The form width below depends on this, through ButtonOK.Left.
        TabMain.Width = GroupRound0.Left + GroupRound0.Width + 16
        
        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        ButtonHosei.Left = TabMain.Left + TabMain.Width + 10
        
        Me.Width = ButtonOK.Left + ButtonOK.Width + (Me.Width - Me.ClientRectangle.Width) + 10
        GridOther.Visible = False
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' GroupKousyu first gets a provisional height of 406 so its right edge can anchor the right
    ''' column. It is re-sized once GroupRound0 is placed, so the two columns end level. Box heights
    ''' in the right column depend on meExpTemp.
    ''' </summary>
    Private Sub ResizeUser2016()
        Dim pos As Rectangle
        Dim i As Integer
        On Error Resume Next
        
        pos.X = 10
        pos.Y = 8
        pos.Height = 406
        pos.Width = 226
        GroupKousyu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        
        pos.X = GroupKousyu.Left + GroupKousyu.Width + 10
        pos.Y = GroupKousyu.Top
        ' The right column fills the rest of TabMainPage0, leaving a 10 px margin.
        pos.Width = TabMainPage0.Width - pos.X - 10
        ' eNexco gets 80 px, eKokudo 100 px, and every other mode 93 px.
        Select Case meExpTemp
            Case GEnumExpCalcMode.eNexco
                pos.Height = 80
            Case GEnumExpCalcMode.eKokudo
                pos.Height = 100
            Case Else
                pos.Height = 93
        End Select
        GroupBasyo.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        
        ResizeGrid(GroupBasyo, GridBasyo)
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
            ' Overlays the combo on the first grid row, starting 80 px right of column 0. Its
            ' bottom is aligned with the row's bottom edge, and it stretches to 10 px short of the
            ' group box's right edge.
            ComboDaitoshi.SetBounds(GridBasyo.Left + GridBasyo.Cols(0).Left + 80, GridBasyo.Top + GridBasyo.Rows(0).HeightDisplay - ComboDaitoshi.Height, GroupBasyo.Width - (GridBasyo.Left + GridBasyo.Cols(0).Left + 80) - 10, GridBasyo.Rows(0).HeightDisplay)
        End If
        
        pos.X = GroupBasyo.Left
        pos.Y = GroupBasyo.Top + GroupBasyo.Height + 10
        pos.Width = GroupBasyo.Width
        Select Case meExpTemp
            Case GEnumExpCalcMode.eNexco
                pos.Height = 60
            Case GEnumExpCalcMode.eKokudo
                pos.Height = 106
            Case Else
                pos.Height = 113
        End Select
        GroupMaebarai.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupMaebarai, GridMaebarai)

        pos.X = GroupMaebarai.Left
        pos.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
        pos.Width = GroupMaebarai.Width
        Select Case meExpTemp
            Case GEnumExpCalcMode.eKokudo, GEnumExpCalcMode.eRindou, GEnumExpCalcMode.eUserPublic
                pos.Height = 73
            Case Else
                pos.Height = 60
        End Select
        GroupKeiyaku.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku)
        With GridKeiyaku
            ' Narrows the grid by the button width plus 4 so ButtonKeiyaku fits beside it.
            .Width = .Width - (ButtonKeiyaku.Width + 4)
        End With
        
        ' The mode value is concatenated into the SQL text. The button is shown only when at least
        ' one Expenses row matches Big, Mdl 99 and Field5 '3010'.
        i = gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Big) FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0).ToString & " AND Mdl=99 AND Field5='3010'")
        ButtonKeiyaku.Visible = (i > 0)
        ' Anchors the button to the bottom-right of GroupKeiyaku's client area, with a 4 px
        ' margin.
        ButtonKeiyaku.SetBounds(GroupKeiyaku.ClientSize.Width - ButtonKeiyaku.Width - 4, GroupKeiyaku.ClientSize.Height - ButtonKeiyaku.Height - 4, 0, 0, BoundsSpecified.Location)
        
        pos.X = GroupKeiyaku.Left
        pos.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
        pos.Width = GroupKeiyaku.Width
        pos.Height = 73
        GroupRound0.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGroupRoundObject(0)
        
        If meExpTemp = GEnumExpCalcMode.eNexco Then
            ' Grows the box after ResizeGroupRoundObject has run, so the extra 75 px does not pass
            ' through that call. It still lowers GroupKousyu's bottom and ButtonTouki.
            GroupRound0.Height = GroupRound0.Height + 75
        End If
        
        '工種一覧
        pos.X = 10
        pos.Y = 8
        ' Makes GroupKousyu reach GroupRound0's bottom. For example, Top 300 and Height 73 give
        ' 373 − 8 = 365.
        pos.Height = GroupRound0.Top + GroupRound0.Height - pos.Y
        pos.Width = GroupKousyu.Width
        GroupKousyu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupKousyu, GridKousyu)
        
        pos.Width = 96
        ' Right-aligns the 96 px button with GroupRound0, 10 px below it.
        pos.X = GroupRound0.Left + GroupRound0.Width - pos.Width
        pos.Height = 30
        pos.Y = GroupRound0.Top + GroupRound0.Height + 10
        ButtonTouki.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)

        pos.X = GroupKousyu.Left
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        ' Each check-box column is half the span from GroupKousyu's left edge to ButtonTouki. For
        ' example, (400 − 10) / 2 = 195.
        pos.Width = CInt((ButtonTouki.Left - GroupKousyu.Left) / 2)
        pos.Height = 16
        '補正細則
        If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
            CheckHoseiSabou.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
            pos.Y = pos.Y + pos.Height + 3
        End If
        ' Each check box placed moves the next one down by 19 px (16 + 3), so hidden ones leave no
        ' gap.
        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            CheckHisaiRoumu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
            pos.Y = pos.Y + pos.Height + 3
        End If
        ' The second column restarts at the same top, offset by one column width.
        pos.X = GroupKousyu.Left + pos.Width
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        If ThatsNull(CheckKikiKansetu.Tag) = "1" Then
            CheckKikiKansetu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
            pos.Y = pos.Y + pos.Height + 2
            ButtonKikiKansetu.SetBounds(pos.X + 16, pos.Y, 120, 21)
        End If
        ' This is the only layout here that shows GridOther; the others hide it.
        GridOther.Visible = True
        
        pos.X = GroupKousyu.Left
        ' Centres the label vertically against the combo, which starts at the same base Y.
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 6 + (ComboDouroIji.Height - LabelDouroIji.Height) / 2
        LabelDouroIji.SetBounds(pos.Left, pos.Top, 0, 0, BoundsSpecified.Location)
        
        pos.X = LabelDouroIji.Left + LabelDouroIji.Width + 6
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        pos.Width = GroupBasyo.Left + GroupBasyo.Width - pos.Left
        ' Height is not specified, so the combo keeps its own height and stretches to GroupBasyo's
        ' right edge.
        ComboDouroIji.SetBounds(pos.Left, pos.Top, pos.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        
        If meExpTemp = GEnumExpCalcMode.eNexco Then
            ' In eNexco, CheckHisaiRoumu is moved below the combo instead of staying in the
            ' check-box column.
            CheckHisaiRoumu.Top = ComboDouroIji.Top + ComboDouroIji.Height + 6
        End If
        
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' A variant of the 2016 layout. It sets mnPlaceHoseiType to 2017, widens the tab by 30 px,
    ''' uses fixed right-column heights, and splits the contract row between GroupKeiyaku and
    ''' GroupAnything.
    ''' </summary>
    Private Sub ResizeUser2017()
        Dim pos As Rectangle
        Dim i As Integer

        On Error Resume Next

        mnPlaceHoseiType = 2017
        
        ' Widening TabMainPage0 first is what lets the right-column width below include the extra
        ' 30 px.
        TabMain.Width = TabMain.Width + 30
        TabMainPage0.Width = TabMainPage0.Width + 30
        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        ' ButtonHosei is shifted by the same 30 px instead of being re-anchored like the other
        ' buttons.
        ButtonHosei.Left = ButtonHosei.Left + 30
        pos.X = 10
        pos.Y = 8
        pos.Height = 410
        pos.Width = 220
        GroupKousyu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        
        pos.X = GroupKousyu.Left + GroupKousyu.Width + 10
        pos.Y = GroupKousyu.Top
        pos.Width = TabMainPage0.Width - pos.X - 10
        pos.Height = 110
        GroupBasyo.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        
        ResizeGrid(GroupBasyo, GridBasyo)
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
          ' Uses a 165 px offset and centres the combo vertically within the first row.
          ComboDaitoshi.SetBounds(GridBasyo.Left + GridBasyo.Cols(0).Left + 165, (GridBasyo.Top + (GridBasyo.Rows(0).HeightDisplay - ComboDaitoshi.Height) / 2), GroupBasyo.Width - (GridBasyo.Left + GridBasyo.Cols(0).Left + 165) - 10, GridBasyo.Rows(0).HeightDisplay)
        End If
        
        pos.X = GroupBasyo.Left
        pos.Y = GroupBasyo.Top + GroupBasyo.Height + 10
        pos.Width = GroupBasyo.Width
        pos.Height = 110
        GroupMaebarai.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupMaebarai, GridMaebarai)
        
        pos.X = GroupMaebarai.Left
        pos.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
        ' With Option Strict Off, the Double result is rounded to Integer when assigned.
        pos.Width = GroupMaebarai.Width / 2
        pos.Height = 73
        GroupKeiyaku.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku)
        
        i = gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Big) FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0).ToString & " AND Mdl=99 AND Field5='3010'")
        ButtonKeiyaku.Visible = (i > 0)
        ' The button goes below the grid instead of beside it. The grid was already fitted by
        ' ResizeGrid, so only the group box grows to make room.
        ButtonKeiyaku.SetBounds(GroupKeiyaku.ClientSize.Width - ButtonKeiyaku.Width - 4, GridKeiyaku.Top + GridKeiyaku.Height + 4, 0, 0, BoundsSpecified.Location)
        GroupKeiyaku.Height = GroupKeiyaku.Height + (ButtonKeiyaku.Height + 4)
        
        pos.X = GroupKeiyaku.Left + GroupKeiyaku.Width + 10
        pos.Y = GroupKeiyaku.Top
        ' GroupAnything fills what is left: the prepayment width, less a 10 px gap, less
        ' GroupKeiyaku's width.
        pos.Width = GroupMaebarai.Width - 10 - GroupKeiyaku.Width
        pos.Height = 73
        GroupAnything.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupAnything, GridAnything)
        
        pos.X = GroupKeiyaku.Left
        pos.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
        ' Round group 0 spans the full column again, below the now-taller GroupKeiyaku.
        pos.Width = GroupMaebarai.Width
        pos.Height = 73
        GroupRound0.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGroupRoundObject(0)
        
        '工種一覧
        pos.X = 10
        pos.Y = 8
        pos.Height = GroupRound0.Top + GroupRound0.Height - pos.Y
        pos.Width = GroupKousyu.Width
        GroupKousyu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        ResizeGrid(GroupKousyu, GridKousyu)
        
        pos.Width = 96
        pos.X = GroupRound0.Left + GroupRound0.Width - pos.Width
        pos.Height = 30
        pos.Y = GroupRound0.Top + GroupRound0.Height + 10
        ButtonTouki.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)

        pos.X = GroupKousyu.Left
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        pos.Width = CInt((ButtonTouki.Left - GroupKousyu.Left) / 2)
        pos.Height = 16
        '補正細則
        If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
            CheckHoseiSabou.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
            pos.Y = pos.Y + pos.Height + 3
        End If
        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            CheckHisaiRoumu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
            pos.Y = pos.Y + pos.Height + 3
        End If
        pos.X = GroupKousyu.Left + pos.Width
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        If ThatsNull(CheckKikiKansetu.Tag) = "1" Then
            CheckKikiKansetu.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
            pos.Y = pos.Y + pos.Height + 2
            ButtonKikiKansetu.SetBounds(pos.X + 16, pos.Y, 120, 21)
        End If
        GridOther.Visible = False
        
        pos.X = GroupKousyu.Left
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 6 + (ComboDouroIji.Height - LabelDouroIji.Height) / 2
        LabelDouroIji.SetBounds(pos.Left, pos.Top, 0, 0, BoundsSpecified.Location)
        
        pos.X = LabelDouroIji.Left + LabelDouroIji.Width + 6
        pos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        pos.Width = GroupBasyo.Left + GroupBasyo.Width - pos.Left
        ComboDouroIji.SetBounds(pos.Left, pos.Top, pos.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Insets the grid 10 px left and right, 16 px at the top for the caption and 6 px at the
    ''' bottom. For example, a 240×80 box gives a 220×58 grid. Rows are then fitted unless bAutoSize
    ''' is False.
    ''' </summary>
    Private Sub ResizeGrid(ByRef fra As GroupBox, ByRef grid As C1FlexGrid, Optional ByRef bAutoSize As Boolean = True)
        Dim pos As Rectangle

        On Error Resume Next

        pos.X = 10
        pos.Y = 16
        pos.Height = fra.Height - pos.Y - 6
        pos.Width = fra.Width - pos.X * 2
        grid.SetBounds(pos.X, pos.Y, pos.Width, pos.Height)
        
        If bAutoSize Then
            SetGridRowHeightAuto(grid)
        End If
        
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Spreads the client height evenly over the rows. If the grid shows row 0 taller than
    ''' requested, it steps down one pixel at a time until the displayed height no longer exceeds
    ''' the request, then applies that height through SetGridAllRowHeight. If no value down to 1
    ''' satisfies this, the loop exits with nHei at 0.
    ''' </summary>
    Private Sub SetGridRowHeightAuto(ByRef grid As C1FlexGrid)
        Dim nHei As Integer

        On Error Resume Next

        With grid
            ' A grid with no rows is skipped, which avoids dividing by zero.
            If .Rows.Count > 0 Then
                ' For example, a 58 px client with 3 rows gives Int(19.33) = 19.
                nHei = Int(.ClientSize.Height / .Rows.Count)
                .Rows(0).Height = nHei
                If .Rows(0).HeightDisplay > nHei Then
                    For nHei = nHei To 1 Step -1
                        .Rows(0).Height = nHei
                        If Not .Rows(0).HeightDisplay > nHei Then Exit For
                    Next
                End If
                SetGridAllRowHeight(.Rows, nHei)
            End If
        End With
        
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class
