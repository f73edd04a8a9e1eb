''' <summary>
''' Dialog form that LoadForm either shows modally or, when bVisible is False, leaves hidden with
''' DialogResult set to OK.
''' </summary>
Friend Class DialogExpRate
    Public WriteOnly Property CheckNeedSave() As Boolean
        Set(Value As Boolean)
            On Error Resume Next

        End Set
    End Property
    Public Sub LoadForm(ByVal eExpKind As GEnumExpCalcMode, ByVal nLoadType As Short, ByVal bVisible As Boolean)
        On Error Resume Next


        Dim i As Integer
        Dim ePrevRate As GEnumExpCalcMode
        i = -1
        ePrevRate = eExpKind
        i = nLoadType
        If bVisible = True Then
            Me.ShowDialog()
        Else
            ' Callers reading DialogResult afterwards see OK without any user interaction.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
