Imports System.Data.OleDb
Imports System.Windows.Forms
Partial Public Class ClassXls
    Inherits ClassXlsExcept

#Region "メンバ変数"

    '2019.06.15 Mdbとの連結　ここから始める。
    Private m_clsReportColDef As ClassReportColDef

#End Region 'ここからメンバー変数 *************************************************************************************************

End Class 'ClassXls
