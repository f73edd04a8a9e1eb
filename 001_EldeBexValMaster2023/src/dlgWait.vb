''' <summary>
''' Shows a wait dialog with a message and a cancel button, and records whether the user asked to
''' stop. The caller sets ShowText to update the message and polls UserCancel to learn of a cancel.
''' Pressing the button sets the flag and disables itself, so it can only fire once. Every member
''' runs under On Error Resume Next, so errors are ignored.
''' </summary>
Friend Class dlgWait
	Inherits System.Windows.Forms.Form
	
	'-------------------------------------------------------------------------------
	'  ユーザーがキャンセルしたかどうか
	'-------------------------------------------------------------------------------
    Private mbUserCancel As Boolean

    '-------------------------------------------------------------------------------
    '  メッセージを返す/設定する
    '-------------------------------------------------------------------------------
    Friend Property ShowText() As String
        Get
            '  エラートラップ設定
            On Error Resume Next

            '  戻り値設定
            ShowText = ThatsNull(lbl.Text)
        End Get
        Set(ByVal Value As String)
            '  エラートラップ設定
            On Error Resume Next

            '  メッセージセット/表示
            lbl.Text = ThatsNull(Value)
            ' Repaints at once so the new message shows even while the caller's work keeps the
            ' message loop from running.
            Me.Refresh()

        End Set
    End Property

    '-------------------------------------------------------------------------------
    '  ユーザーがキャンセルしたかどうかを返す/設定する
    '-------------------------------------------------------------------------------
    Friend Property UserCancel() As Boolean
        Get
            '  エラートラップ設定
            On Error Resume Next

            '  戻り値設定
            UserCancel = mbUserCancel
        End Get
        Set(ByVal Value As Boolean)
            '  エラートラップ設定
            On Error Resume Next

            '  キャンセル設定
            mbUserCancel = Value

        End Set
    End Property

    '-------------------------------------------------------------------------------
    '  [中止] ボタンのクリック
    '-------------------------------------------------------------------------------
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        '  エラートラップ設定
        On Error Resume Next

        '  ユーザーキャンセル
        mbUserCancel = True

        '  ボタン無効
        cmdCancel.Enabled = False

    End Sub

	''' <summary>
	''' Runs on first display, so any text set through ShowText before the form is shown is wiped
	''' here. The cancel flag is not reset here and stays True until the caller sets UserCancel to
	''' False.
	''' </summary>
	Private Sub dlgWait_Load(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'  エラートラップ設定
        On Error Resume Next

        '  初期化
        lbl.Text = ""

	End Sub
End Class
