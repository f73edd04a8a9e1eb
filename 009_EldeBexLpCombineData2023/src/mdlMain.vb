Module mdlMain

    '宣言
    Friend gclsHandleDao As New LpHandleDao.ClassHandleDao
    Friend frmCombine1 As FormCombine1
    Friend frmCombine2 As FormCombine2
    Friend frmCombine3 As FormCombine3

    Friend gsAppPath As String = ""
    Friend gsToday As String = ""


    '-------------------------------------
    '   全フォームの破棄
    '-------------------------------------
    Friend Sub UnloadAllForm()

        ' All three form fields must be set; one still Nothing throws, and the Close calls after
        ' it never run.
        frmCombine1.Close()
        frmCombine2.Close()
        frmCombine3.Close()

    End Sub

    ''' <summary>
    ''' データグリッドフェース
    ''' </summary>
    Friend Enum genumGridData As Integer
        'Row,Col インデックス
        eFixed = 0      '固定項目
        eValStandard    '評価値基準
        eValSijyo       '評価値 市状
        eValPackage     '評価値パッケージ
        eCriRoumu       '要綱基準 労務単価
        eCriSizai       '要綱基準 資材単価
        eCriKikai       '要綱基準 機械運転単価
        eCriSijyo       '要綱基準 市場単価
        eCriPackage     '要綱基準 パッケージ
        eCriPref        '要綱基準 県
        eExp            '固定説明
        ''' <summary>
        ''' Entries count up from 0, so eEnd is 11, the count of entries before it.
        ''' </summary>
        eEnd
    End Enum

End Module
