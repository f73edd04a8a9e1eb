' Shows a modal list of the visible expense-type rows from the Exp_Ind table and acts on the
' chosen row in one of two modes. A caller runs LoadForm with a mode, which stores the mode,
' builds and fills the grid, and then blocks in ShowDialog; the Load handler titles the form for
' that mode. OK, or a double-click, routes by mode either to DialogExpRate for editing or to
' FormExpCalc for calculation. The calculation path stores its result in mExpSelect, which
' LoadForm returns once the dialog closes. Cancel, or a user close with no dialog result, resets
' that field to eNone.
Option Strict Off
Option Explicit On
Friend Class DialogExpRateSelect
    Inherits System.Windows.Forms.Form
    Dim mCancel As Short
    ''' <summary>
    ''' Mode chosen by the caller; the row filter, the Load handler and the OK dispatch all read it.
    ''' </summary>
    Private mnFormType As menumLoadType
    ''' <summary>
    ''' Value LoadForm returns. Only the calculation path sets it to a result, and Cancel or a user
    ''' close resets it to eNone.
    ''' </summary>
    Private mExpSelect As GEnumExpCalcMode

    Public Function LoadForm(ByRef nFormPtn As Short) As GEnumExpCalcMode
        On Error Resume Next


        ' The mode must be set before the grid is filled and before ShowDialog raises Load,
        ' because both read it. A value other than 0 or 1 matches no filter case, so the grid
        ' stays empty and OK does nothing.
        mnFormType = nFormPtn
        mCancel = 0

        DispInit_gridExpSelect()
        ReadData_gridExpSelect()
        ' Blocks until a handler sets DialogResult or the form is closed, so mExpSelect is read
        ' only after the user has finished.
        Me.ShowDialog()

        LoadForm = mExpSelect

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    Private Sub DispInit_gridExpSelect()
        On Error Resume Next

        With gridExpSelect
            ' Zero fixed rows means row 0 is already data. Clearing the count first stops a second
            ' call from keeping rows from an earlier call.
            .Rows.Count = 0
            .Rows.Fixed = 0
            .Cols.Count = 2
            ' Column 0 is fixed and has zero width, so it holds the hidden code that later lookups
            ' find by the name "Big".
            .Cols.Fixed = 1
            .Cols(0).Name = "Big"
            .Cols("Big").Width = 0
            .Cols(1).Name = "Name"
            .Cols("Name").Width = 10
        End With


        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    Private Sub ReadData_gridExpSelect()
        On Error GoTo L0

        Dim r As Integer
        Dim i As Integer
        Dim bSet As Boolean
        Dim nValue As Decimal

        With gridExpSelect
            ' The table is disposed when the block ends, after its rows have been copied into the
            ' grid.
            Using DB As DataTable = gclsDbExp.DataTable("SELECT * FROM Exp_Ind WHERE [Visible] = True ORDER BY [ID];")

                If DB IsNot Nothing AndAlso DB.Rows.Count > 0 Then
                    For i = 0 To DB.Rows.Count - 1
                        bSet = False
                        Select Case mnFormType
                            Case menumLoadType.e環境
                                ' Edit mode lists every visible row except those whose code is 20.
                                If New Decimal(20) <> ThatsNullNum(DB.Rows(i)("Big"), 0) Then
                                    bSet = True
                                End If
                            Case menumLoadType.e計算
                                nValue = ThatsNullNum(DB.Rows(i)("Big"), 0)
                                ' The negated AndAlso chain is true only when the code is one of
                                ' 1, 2, 4, 5, 6, 9, 33, 34 or 16, and 18 is added by OrElse. For
                                ' example, 16 fails the last inequality, so Not gives True. 20
                                ' passes every inequality, so Not gives False, and since 20 is not
                                ' 18 the row is skipped.
                                If _
                                    Not (nValue <> 1 AndAlso
                                    nValue <> 2 AndAlso
                                    nValue <> 4 AndAlso
                                    nValue <> 5 AndAlso
                                    nValue <> 6 AndAlso
                                    nValue <> 9 AndAlso
                                    nValue <> 33 AndAlso
                                    nValue <> 34 AndAlso
                                    nValue <> 16) OrElse
                                    nValue = 18 Then
                                    bSet = True
                                Else
                                    bSet = False
                                End If
                        End Select
                        If bSet Then
                            ' The grid grows by one row and the new last index is written, so rows
                            ' keep the ID order of the query.
                            .Rows.Count = .Rows.Count + 1
                            .Item(.Rows.Count - 1, .Cols("Big").Index) = ThatsNull(DB.Rows(i)("Big"))
                            .Item(.Rows.Count - 1, "Name") = ThatsNull(DB.Rows(i)("Name"))
                        End If

                    Next
                End If
            End Using
            ' Runs after the loop so that every added row gets the height of 16.
            SetGridAllRowHeight(.Rows, 16)

            Select Case geExp
                Case GEnumExpCalcMode.eNone
                    '特に設定なしは先頭選択状態
                Case Else
                    Dim varBig As Object
                    ' Looks for the global geExp among the hidden codes and selects the first
                    ' match. This is a late-bound comparison of an Object with the enum, allowed
                    ' by Option Strict Off. If no row matches, the selection is left to the
                    ' fallback below.
                    For r = .Rows.Fixed To .Rows.Count - 1
                        varBig = .Item(r, .Cols("Big").Index)
                        If varBig = geExp Then
                            .Row = r
                            Exit For
                        End If
                    Next
            End Select

            ' Fallback when nothing is selected. With Rows.Fixed = 0 this needs at least one row;
            ' for example, Count 1 gives 1 > 0.
            If .Row < .Rows.Fixed Then
                If .Rows.Count > .Rows.Fixed Then
                    .Row = .Rows.Fixed
                End If
            End If
            If .Row >= .Rows.Fixed Then
                ' Scrolls the selected cell into view, but only when a data row is actually
                ' selected.
                .ShowCell(.Row, .Col)
            End If
        End With

L0:
        ' The normal path also falls through to L0 with Err.Number at 0, so a message appears only
        ' after a failure. Rows added before the failure stay in the grid.
        If Err.Number <> 0 Then
            MsgBox("経費種類の呼込に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, vbOKOnly, "エラーメッセージ")
            Err.Clear()
        End If
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        On Error Resume Next

        ' Each mode has its own OK action, and the button caption set in Load matches it.
        Select Case mnFormType
            Case menumLoadType.e環境
                ButtonOK_経費編集()
            Case menumLoadType.e計算
                ButtonOK_経費計算()
        End Select

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub ButtonOK_経費編集()
        On Error Resume Next

        Dim nBigCode As GEnumExpCalcMode

        ' The hidden code of the currently selected row decides which editor opens.
        nBigCode = gridExpSelect.Item(gridExpSelect.Row, gridExpSelect.Cols("Big").Index)
        Using dlg As New DialogExpRate
            ' For each listed code, DialogResult is set to OK first and the editor is then opened
            ' modally with that code, 0 and True. This form closes once the handler returns. Any
            ' other code shows a message and leaves this dialog open. This path never changes
            ' mExpSelect.
            Select Case nBigCode
                Case GEnumExpCalcMode.eDenryoku
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eDenryoku, 0, True)
                Case GEnumExpCalcMode.eMinkan
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eMinkan, 0, True)
                Case GEnumExpCalcMode.eKokudo
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eKokudo, 0, True)
                Case GEnumExpCalcMode.eTosi
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eTosi, 0, True)
                Case GEnumExpCalcMode.eKenchiku
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eKenchiku, 0, True)
                Case GEnumExpCalcMode.eNexco
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eNexco, 0, True)
                Case GEnumExpCalcMode.eTotikairyo
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eTotikairyo, 0, True)
                Case GEnumExpCalcMode.eOkugai
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eOkugai, 0, True)
                Case GEnumExpCalcMode.eRindou
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eRindou, 0, True)
                Case GEnumExpCalcMode.eKouwan
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eKouwan, 0, True)
                Case GEnumExpCalcMode.eSuidou
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eSuidou, 0, True)
                Case GEnumExpCalcMode.eSuidouSai
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eSuidouSai, 0, True)
                Case GEnumExpCalcMode.eJyosen
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eJyosen, 0, True)
                Case GEnumExpCalcMode.eUser1
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eUser1, 0, True)
                Case GEnumExpCalcMode.eUser2
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eUser2, 0, True)
                Case GEnumExpCalcMode.eUser3
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eUser3, 0, True)
                Case GEnumExpCalcMode.eUser4
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eUser4, 0, True)
                Case GEnumExpCalcMode.eUser5
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eUser5, 0, True)
                Case GEnumExpCalcMode.eUserPublic
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eUserPublic, 0, True)
                Case GEnumExpCalcMode.eUserUnit
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eUserUnit, 0, True)
                Case GEnumExpCalcMode.eKokudoUnit
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eKokudoUnit, 0, True)
                Case GEnumExpCalcMode.eUser2017
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    dlg.LoadForm(GEnumExpCalcMode.eUser2017, 0, True)

                Case Else
                    MsgBox("経費の種類が選択されていません。もう一度選択してください。", vbOKOnly, "確認メッセージ")
                    Exit Sub
            End Select
        End Using

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub ButtonOK_経費計算()
        On Error Resume Next


        Dim nBigCode As GEnumExpCalcMode
        Dim strName As String

        ' The code and the display name both come from the selected row. The name is passed on as
        ' it stands to the calculation form.
        nBigCode = gridExpSelect.Item(gridExpSelect.Row, gridExpSelect.Cols("Big").Index)
        strName = gridExpSelect.Item(gridExpSelect.Row, gridExpSelect.Cols("Name").Index)
        With gridExpSelect
            Select Case nBigCode
                ' ePrice becomes the result directly, with no second form.
                Case GEnumExpCalcMode.ePrice
                    mExpSelect = GEnumExpCalcMode.ePrice
                Case Else
                    ' The global dlgExpCalc is reused unless it was never created or has been
                    ' disposed. It is closed after each use.
                    If dlgExpCalc Is Nothing OrElse dlgExpCalc.IsDisposed = True Then
                        dlgExpCalc = New FormExpCalc
                    End If
                    ' Whatever FormExpCalc returns becomes this dialog's result.
                    mExpSelect = dlgExpCalc.LoadForm(nBigCode, strName, False)
                    dlgExpCalc.Close()
            End Select
        End With

        ' eNone keeps this dialog open for another choice. Any other value sets OK, which ends
        ' ShowDialog so LoadForm returns it.
        Select Case mExpSelect
            Case GEnumExpCalcMode.eNone
                Me.Visible = True
            Case Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
        End Select

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        ' Clearing the result means the caller of LoadForm gets eNone after a cancel.
        mExpSelect = GEnumExpCalcMode.eNone
        Me.DialogResult = Windows.Forms.DialogResult.Cancel


        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub DialogExpRateSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next


        'キーヘルプ割当
        HelpProv.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
        ' F1 opens the help file under gsAppPath with keyword 21 as a topic ID.
        HelpProv.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        HelpProv.SetHelpKeyword(Me, CStr(21))

        ' Runs inside ShowDialog, so LoadForm has already set the mode, and the caption and button
        ' text follow it.
        Select Case mnFormType
            Case menumLoadType.e計算
                Me.Text = "経費計算"
                fra.Text = " 計算する経費を選択してください "
                cmdOK.Text = "計算"
            Case menumLoadType.e環境
                Me.Text = "経費環境"
                fra.Text = " 変更する経費を選択してください "
                cmdOK.Text = "編集"
        End Select


        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    Private Sub DialogExpRateSelect_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next


        ' Only a close the user starts while no DialogResult is set clears the result. Closes
        ' caused by OK or Cancel keep the value their handlers set.
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.DialogResult = DialogResult.None Then
            mExpSelect = GEnumExpCalcMode.eNone
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridExpSelect_DoubleClick(sender As Object, e As EventArgs) Handles gridExpSelect.DoubleClick

        On Error Resume Next

        ' A double-click on the grid acts exactly like OK on the currently selected row.
        ButtonOK_Click(cmdOK, New System.EventArgs)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' These values match the Short that callers pass to LoadForm, with 0 for editing and 1 for
    ''' calculation.
    ''' </summary>
    Private Enum menumLoadType As Integer
        e環境 = 0
        e計算 = 1
    End Enum
End Class
