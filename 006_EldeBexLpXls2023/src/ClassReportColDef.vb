''' <summary>
''' 帳表の列定義（ClassXls.ReportColDef.vb の m_clsReportColDef の型）。このフィールドを読む箇所はないため、メンバーは持たない。
''' </summary>
Friend Class ClassReportColDef

End Class
