''' <summary>
''' ClassXls の基底クラス（ClassXls.2.vb が継承する）。ClassXls が公開クラスなので Public にする。
''' 基底のメンバーを使う箇所はないため、メンバーは持たない。
''' </summary>
Public Class ClassXlsExcept

End Class
