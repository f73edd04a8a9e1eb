' Shows a help tip over the value-list grid when the mouse enters column 9 of header rows 0 or 1.
' The move handler records that column in mlTipCol and calls ShowTip, which places the tip under
' row 1 and starts TimerTip. Each tick hides the tip once the pointer leaves those cells, and
' clicking the label also hides it. Every handler ignores runtime errors and clears Err before
' returning.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "クラス定義"
    Private Structure mtypListInd
        Dim Big As Integer
        Dim Mdl As Integer
        Dim Sml As Integer
    End Structure
#End Region

#Region "メンバー定義"

    'ツールチップヘルプ関連
#End Region

#Region "ツールチップヘルプ"
    ''' <summary>
    ''' ツールチップヘルプの表示
    ''' </summary>
    Private Sub ShowTip()
        On Error Resume Next

        Dim sTip As String
        With gridValList
            sTip = "参考文献で次のキーワードを設定した場合、" & vbCrLf
            ' The wording depends on the parent type: the geMit type gets a fixed label, and any
            ' other type gets the year in gnOyaYear.
            If geOyaType = genmOyaType.geMit Then
                sTip = sTip & "見積ランド"
            Else
                sTip = sTip & "ランド" & gnOyaYear.ToString()
            End If
            sTip = sTip & "本体の組込画面では変換したデータが表示されます。" & vbCrLf & "　[IndB] → 大分類" & vbCrLf & "　[IndM] → 中分類" & vbCrLf & "　[IndS] → 小分類"
            If Len(sTip) > 0 Then
                Dim lTipTop As Integer
                Dim lTipLeft As Integer
                ' The tip's top sits at the bottom edge of grid row 1, measured from the grid's
                ' own position on the form.
                lTipTop = .Top + .Rows(1).Top + .Rows(1).Height
                lTipLeft = .Left + .Cols(mlTipCol).Left

                LabelTip.Text = sTip
                ' The label sits 4 pixels into PicTip, so the 8 added to each size leaves a
                ' 4-pixel margin on every side.
                LabelTip.SetBounds(4, 4, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

                Dim lWidth As Integer
                lWidth = LabelTip.Width + 8
                ' For example, with grid Left 10 and Width 500, a tip at 400 with lWidth 200 would
                ' end at 600, so lTipLeft becomes 310.
                If lTipLeft + lWidth > .Left + .Width Then
                    lTipLeft = .Left + .Width - lWidth
                End If

                PicTip.SetBounds(lTipLeft, lTipTop, (lWidth), (LabelTip.Height + 8))
                PicTip.BringToFront()
                PicTip.Visible = True

                TimerTip.Enabled = True
            Else
                PicTip.Visible = False
                mlTipCol = -1
                TimerTip.Enabled = False
            End If
        End With

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    Private Sub TimerTip_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerTip.Tick
        On Error Resume Next

        Dim lAllClr As Integer
        lAllClr = -1
        With gridValList
            ' Leaving the header rows also resets mlTipCol to -1, so re-entering column 9 shows
            ' the tip again.
            If .MouseRow = 0 OrElse .MouseRow = 1 Then
                If .MouseCol = 9 Then
                    lAllClr = 9
                End If
            Else
                mlTipCol = -1
            End If
        End With

        If lAllClr = -1 Then
            PicTip.Visible = False
            TimerTip.Enabled = False
        End If

        If Err.Number Then
            Err.Clear()
        Else
        End If
    End Sub
    Private Sub LabelTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelTip.Click
        On Error Resume Next
        PicTip.Visible = False
        TimerTip.Enabled = False
        If Err.Number Then
            Err.Clear()
        Else
        End If
    End Sub
    Private Sub gridValList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridValList.MouseMove
        On Error Resume Next
        ' The tip is not rebuilt while the pointer stays in the column it was last shown for.
        If mlTipCol <> gridValList.MouseCol Then
            With gridValList
                If .MouseRow = 0 OrElse .MouseRow = 1 Then
                    mlTipCol = -1
                    If .MouseCol = 9 Then
                        mlTipCol = 9
                    End If
                    If mlTipCol > -1 Then
                        ShowTip()
                    End If
                End If
            End With
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
#End Region

End Class
