' Shows a completion dialog after a handover or a restore/install run, and lets the user choose
' one of three follow-up options. The load handler sets the message text from global state and
' enables options based on settings and on executables found under gsTargetAppPath. It pre-selects
' the first enabled option and collapses notice sections that have no text. The OK handler stores
' the chosen option's index (0–2) for reading through Exec after the form closes. Each routine
' runs under On Error Resume Next and clears any error at the end.
Option Strict Off
Option Explicit On

Imports System.IO

Friend Class FormEndMsg
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the stored choice to 0 and marks all three options enabled; the load handler uses its
    ''' own local flags instead of mbExeEnabled.
    ''' </summary>
    Private Sub InitializeForm()

        On Error Resume Next

        mnExec = 0
        mbExeEnabled(0) = True
        mbExeEnabled(1) = True
        mbExeEnabled(2) = True
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private mnExec As Integer
    Private mbExeEnabled(2) As Boolean

    ''' <summary>
    ''' An Integer field starts at 0, so closing the form without OK leaves Exec at its previous
    ''' value.
    ''' </summary>
    Friend Property Exec() As Integer
        Get
            Exec = mnExec
        End Get
        Set(ByVal Value As Integer)
            mnExec = Value
        End Set
    End Property


    ''' <summary>
    ''' The option buttons are mutually exclusive, so at most one assignment applies; if none is
    ''' checked, mnExec is left unchanged.
    ''' </summary>
    Private Sub cmdOk_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOk.Click

        On Error Resume Next

        If opt0.Checked Then
			mnExec = 0
		End If
        If opt1.Checked Then
			mnExec = 1
		End If
        If opt2.Checked Then
			mnExec = 2
		End If
        Me.Close()
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub frmEndMsg_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        ' Each flag starts as True and is switched off case by case; the flags decide both Enabled
        ' and which option is selected by default.
        Dim baEnabled(2) As Boolean

        On Error Resume Next

        Me.Text = gsCaption

        baEnabled(0) = True
        baEnabled(1) = True
        baEnabled(2) = True

        opt0.Text = String.Concat(gsAppName, (2023).ToString, "を起動する")

        lblCri0.Text = ""
        lblCri1.Text = ""
        lblVal0.Text = ""
        lblVal1.Text = ""

        Select Case geHikitugiType
            Case genmHikitugiType.insHikitugi
                lblMsg.Text = "引き継ぎ処理が終了しました｡"
                lblMsg.Refresh()
                ' In a handover, option 1 needs saved price data and also needs the
                ' price-management executable to exist; either failing disables it.
                If gbSaveCri = False Then
                    baEnabled(1) = False
                End If
                '単価管理を起動する
                If Not File.Exists(gsTargetAppPath + "単価管理.exe") Then
                    baEnabled(1) = False
                End If

                If gbSaveCri = True Then
                    lblCri0.Text = "※単価データの引き継ぎについて"
                    ' Mid from position 2 drops the first character of gsAutoHitutugiPriceNo
                    ' before it is shown.
                    If Len(gsAutoHitutugiPriceNo) > 0 Then
                        lblCri1.Text = "引継元の次の価格は自動的に引き継がれました。" & vbCrLf & "　単価" & Mid(gsAutoHitutugiPriceNo, 2) & vbCrLf & "上記以外の価格を引き継ぐ場合は" & vbCrLf & _
                                       "単価管理で引き継ぎ処理を行ってください｡"
                    Else
                        lblCri1.Text = "新規に登録した単価データが引き継がれました。" & vbCrLf & vbCrLf & _
                                       "価格データ（単価１～１０）を引き継ぎたい場合は、" & vbCrLf & "単価管理を起動して引き継ぎ処理を行ってください。"
                    End If
                End If
                If gbSaveVal = True Then
                    lblVal0.Text = "※代価データの引き継ぎについて"
                    lblVal1.Text = "目次「ﾕｰｻﾞｰ設定」に追加・変更した代価データは、" & vbCrLf & "そのまま目次「ﾕｰｻﾞｰ設定」に引き継がれますが、 " & vbCrLf & _
                                   "それ以外の目次に追加・変更した代価データは、" & vbCrLf & _
                                   "目次「" & gsAppName & gnSourceYear & "」に登録されます。"
                End If
            Case genmHikitugiType.insFukugen
                If Len(gsCommand) = 0 Then
                    lblMsg.Text = "復元処理が終了しました。"
                Else
                    lblMsg.Text = "インストールが終了しました。"
                End If
                lblMsg.Refresh()
                ' Option 1 is never offered after a restore or install.
                baEnabled(1) = False
        End Select

        ' Option 0 depends only on ProgLand.exe being present, whatever the run type.
        If Not File.Exists(gsTargetAppPath + "ProgLand.exe") Then
            baEnabled(0) = False
        End If

        opt0.Enabled = baEnabled(0)
        opt1.Enabled = baEnabled(1)
        opt2.Enabled = baEnabled(2)
        ' Option 2 is never disabled, so this fallback always selects an enabled option.
        If baEnabled(0) = True Then
            opt0.Checked = True
        Else
            If baEnabled(1) = True Then
                opt1.Checked = True
            Else
                opt2.Checked = True
            End If
        End If

        Dim lnDetailVal As Integer
        If Len(lblCri0.Text) = 0 Then
            '単価
            lblCri0.Visible = False
            lblCri1.Visible = False
            ' The height removed runs from the top of lblCri0 to the bottom of lblCri1. For
            ' example, Top 100, lblCri1.Top 120 and Height 60 give 80, so every control below
            ' moves up 80 and the form shrinks by 80.
            lnDetailVal = lblCri1.Top + lblCri1.Height - lblCri0.Top
            lblVal0.Top = lblVal0.Top - lnDetailVal
            lblVal1.Top = lblVal1.Top - lnDetailVal
            lblLine0.Top = lblLine0.Top - lnDetailVal
            lblLine1.Top = lblLine1.Top - lnDetailVal
            cmdOk.Top = cmdOk.Top - lnDetailVal
            Me.Height = Me.Height - lnDetailVal
        End If
        If Len(lblVal0.Text) = 0 Then
            '代価
            lblVal0.Visible = False
            lblVal1.Visible = False
            lnDetailVal = lblVal1.Top + lblVal1.Height - lblVal0.Top
            lblLine0.Top = lblLine0.Top - lnDetailVal
            lblLine1.Top = lblLine1.Top - lnDetailVal
            cmdOk.Top = cmdOk.Top - lnDetailVal
            Me.Height = Me.Height - lnDetailVal
        End If
        If Len(lblCri0.Text) = 0 And Len(lblVal0.Text) = 0 Then
            'イメージ
            img.Visible = False
            lblLine0.Visible = False
            lblLine1.Visible = False
            ' lblCri0 is never moved, so this places cmdOk exactly at lblCri0's original top. It
            ' also removes the gap left by the hidden image and lines.
            lnDetailVal = cmdOk.Top - lblCri0.Top
            cmdOk.Top = cmdOk.Top - lnDetailVal
            Me.Height = Me.Height - lnDetailVal
        End If
        Beep()

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
End Class
