''' <summary>
''' ClassXls の基底クラス（ClassXls.ReportColDef.vb が継承する）。ClassXls が公開クラスなので Public にする。
''' 基底のメンバーを使う箇所はないため、メンバーは持たない。
''' </summary>
Public Class ClassXlsExcept

End Class
