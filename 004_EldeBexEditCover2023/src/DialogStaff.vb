''' <summary>
''' スタッフ用ダイアログ (staff mode, normal styles only): lists the rows of the chosen style as
''' they stand in 印刷 of LpCover.mdb, so staff can check what a save wrote. Read only.
''' </summary>
Friend Class DialogStaff
    Inherits System.Windows.Forms.Form

    Private WithEvents grid As New DataGridView
    Private WithEvents cmdClose As New Button

    Public Sub New()
        Text = "スタッフ - " & gsTitle
        ClientSize = New Size(760, 420)
        StartPosition = FormStartPosition.CenterParent
        grid.SetBounds(8, 8, 744, 370)
        grid.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        grid.ReadOnly = True
        grid.AllowUserToAddRows = False
        cmdClose.Text = "閉じる"
        cmdClose.SetBounds(672, 386, 80, 26)
        cmdClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdClose.DialogResult = DialogResult.Cancel
        CancelButton = cmdClose
        Controls.AddRange(New Control() {grid, cmdClose})
    End Sub

    Private Sub DialogStaff_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim con As OleDb.OleDbConnection = Nothing
        Dim dt As New DataTable
        Using da As OleDb.OleDbDataAdapter = gclsDbCover.DataAdapter("SELECT * FROM 印刷 WHERE [Ptn1]=? AND [Ptn2]=? AND [Ptn3]=? ORDER BY [種別];", con)
            da.SelectCommand.Parameters.AddWithValue("Ptn1", dlgStyle.Ptn1)
            da.SelectCommand.Parameters.AddWithValue("Ptn2", dlgStyle.Ptn2)
            da.SelectCommand.Parameters.AddWithValue("Ptn3", dlgStyle.Ptn3)
            da.Fill(dt)
        End Using
        grid.DataSource = dt
    End Sub
End Class
