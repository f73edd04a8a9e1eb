Namespace My

    Partial Friend Class MyApplication

        ' The wizard steps reach each other through mdlMain's fields; they hold the forms the program shows.
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            frmCombine1 = FormCombine1
            frmCombine2 = FormCombine2
            frmCombine3 = FormCombine3
        End Sub

    End Class

End Namespace
