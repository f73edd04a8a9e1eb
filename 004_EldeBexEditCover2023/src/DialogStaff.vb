''' <summary>
''' スタッフ用ダイアログ (staff mode, normal styles only): lists the rows of the chosen style as
''' they stand in 印刷 of LpCover.mdb, so staff can check what a save wrote. Read only.
''' </summary>
Friend Class DialogStaff

    Private Sub DialogStaff_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim con As OleDb.OleDbConnection = Nothing
        Dim dt As New DataTable
        Dim r As Integer
        Dim c As Integer
        Text = "スタッフ - " & gsTitle
        Using da As OleDb.OleDbDataAdapter = gclsDbCover.DataAdapter("SELECT * FROM 印刷 WHERE [Ptn1]=? AND [Ptn2]=? AND [Ptn3]=? ORDER BY [種別];", con)
            da.SelectCommand.Parameters.AddWithValue("Ptn1", dlgStyle.Ptn1)
            da.SelectCommand.Parameters.AddWithValue("Ptn2", dlgStyle.Ptn2)
            da.SelectCommand.Parameters.AddWithValue("Ptn3", dlgStyle.Ptn3)
            da.Fill(dt)
        End Using
        con.Close()
        With grid
            .Rows.Count = dt.Rows.Count + .Rows.Fixed
            .Cols.Count = dt.Columns.Count + .Cols.Fixed
            For c = 0 To dt.Columns.Count - 1
                .Cols(c + .Cols.Fixed).DataType = dt.Columns(c).DataType
                .Item(0, c + .Cols.Fixed) = dt.Columns(c).ColumnName
                For r = 0 To dt.Rows.Count - 1
                    .Item(r + .Rows.Fixed, c + .Cols.Fixed) = dt.Rows(r)(c)
                Next
            Next
        End With
    End Sub
End Class
