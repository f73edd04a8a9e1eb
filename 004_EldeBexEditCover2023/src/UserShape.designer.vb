<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserShape
    Inherits System.Windows.Forms.UserControl

    'UserControl 은(는) Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.timerRedraw = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'timerRedraw
        '
        Me.timerRedraw.Interval = 200
        '
        'UserShape
        '
        Me.BackColor = System.Drawing.Color.Transparent
        Me.DoubleBuffered = True
        Me.Name = "UserShape"
        Me.Size = New System.Drawing.Size(136, 46)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents timerRedraw As System.Windows.Forms.Timer

End Class
