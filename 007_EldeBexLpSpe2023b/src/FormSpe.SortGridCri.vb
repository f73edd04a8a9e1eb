' Enables or disables the entry controls inside a group box and gives the same state to each
' control's head, title, hip and info1 objects. It also orders the rows of a code grid.
' SortGridCri makes one pass per row: it asks GetCompareRow which of two rows comes first, then
' moves the first remaining row up into place. Each routine runs under On Error Resume Next, so a
' failing step is skipped instead of ending the loop, and each clears Err before it returns.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form

    'フレーム内コントロールの使用可否設定
    Private Sub ProcFrameEnabled(ByRef fra As GroupBox, ByRef bEnabled As Boolean)

        On Error Resume Next

        Dim ctl As Control
        Dim obj As Object
        Dim lngNo As Integer
        Dim blnEnabled As Boolean

        fra.Enabled = bEnabled

        For Each ctl In fra.Controls
            ' The two scroll picture boxes are left unchanged.
            If Not (ctl Is picScrollBase Or ctl Is picScrollData Or ctl Is fra) Then
                If ctl.Parent Is fra Then
                    Select Case GetControlName(ctl.Name)
                        Case "cboList", "cboText", "lbl", "chk", "txt", "gridCris", "lst", "userOpts"
                            ' Tag holds the control number that indexes mcCtr and GetCtrNo2Object.
                            ' If the Tag doesn't convert, the error is passed over and lngNo keeps
                            ' its previous value.
                            lngNo = CInt(ctl.Tag)
                            If bEnabled Then
                                ' When enabling, column 19 of the control's mcCtr row decides the
                                ' state, so a control switched off there stays off. Disabling
                                ' forces False.
                                blnEnabled = GetToBln(mcCtr(lngNo, 19).TrueValue)
                            Else
                                blnEnabled = False
                            End If
                            ctl.Enabled = blnEnabled
                            If TypeOf ctl Is C1FlexGrid Then
                                SetGridEnabledColor(ctl, blnEnabled)
                            End If
                            ' If a companion object is missing, the error is passed over and the
                            ' following companions are still set.
                            obj = GetCtrNo2Object(lngNo, genmProperty.eHead)
                            obj.Enabled = blnEnabled
                            obj = GetCtrNo2Object(lngNo, genmProperty.eTitle)
                            obj.Enabled = blnEnabled
                            obj = GetCtrNo2Object(lngNo, genmProperty.eHip)
                            obj.Enabled = blnEnabled
                            obj = GetCtrNo2Object(lngNo, genmProperty.eInfo1)
                            obj.Enabled = blnEnabled
                            If bEnabled Then
                                ' The enabled state is refreshed from the control's settings only
                                ' when enabling.
                                RefreshCtr(lngNo, genmProperty.eEnabled)
                            End If
                    End Select
                End If
            End If
        Next

        If Err.Number Then Err.Clear()

    End Sub

    '調査コード用グリッドのソート　バブルソート
    '2004/10/27追加
    Private Sub SortGridCri(ByVal gridTarget As C1FlexGrid)

        On Error Resume Next

        Dim y As Integer
        Dim x As Integer
        Dim idx As Integer

        With gridTarget
            ' Each data row up to the next-to-last receives the first of the remaining rows in
            ' order. The last row needs no pass, and with no data rows the loop doesn't run.
            For y = .Rows.Fixed To .Rows.Count - 2
                idx = y
                For x = y + 1 To .Rows.Count - 1
                    ' Only -1 replaces idx, so among equal rows the earlier one wins and ties keep
                    ' their order.
                    If GetCompareRow(gridTarget, idx, x) = -1 Then
                        idx = x
                    End If
                Next
                ' The row at idx, the first in order among row y and the later rows, moves to
                ' row y, and the rows in between shift down one place. Each x is compared with
                ' the row at idx.
                .Rows(idx).Move(y)
            Next
        End With

        If Err.Number Then Err.Clear()

    End Sub

    'グリッドの比較　調査コードグリッド用
    '2004/10/27 サブ追加
    Private Function GetCompareRow(ByVal obj As C1FlexGrid, ByVal lRow1 As Integer, ByVal lRow2 As Integer) As Integer

        On Error Resume Next

        With obj
            Dim lngColIndex As Integer    'ｲﾝﾃﾞｯｸｽ列
            Dim lngColCode As Integer     '項目コード列
            lngColIndex = obj.Cols("INDEX").Index
            lngColCode = obj.Cols("CODE").Index

            ' Returns -1 when lRow2 comes first, 1 when lRow1 does, and 0 when the rows are equal.
            ' A CODE of exactly 14 characters goes ahead of any other length, whatever the INDEX,
            ' so a 14-character code precedes a 10-character one.
            If Len(.Item(lRow1, lngColCode)) = 14 And Len(.Item(lRow2, lngColCode)) <> 14 Then
                GetCompareRow = 1
            ElseIf Len(.Item(lRow1, lngColCode)) <> 14 And Len(.Item(lRow2, lngColCode)) = 14 Then
                GetCompareRow = -1
            ' Within the same group, rows go by ascending INDEX and then by ascending CODE, so
            ' INDEX 2 comes before INDEX 5.
            ElseIf .Item(lRow1, lngColIndex) < .Item(lRow2, lngColIndex) Then
                GetCompareRow = 1
            ElseIf .Item(lRow1, lngColIndex) > .Item(lRow2, lngColIndex) Then
                GetCompareRow = -1
            ElseIf .Item(lRow1, lngColCode) < .Item(lRow2, lngColCode) Then
                GetCompareRow = 1
            ElseIf .Item(lRow1, lngColCode) > .Item(lRow2, lngColCode) Then
                GetCompareRow = -1
            End If
        End With

        If Err.Number Then Err.Clear()

    End Function

End Class
