' Wraps common C1FlexGrid tasks in one module: range fills for values and text, per-cell
' formatting, whole-column and whole-row property setters, cell and size queries, and
' OwnerDrawCell drawing helpers. Colour, alignment and data-type settings are not written to cells
' directly. They pass through SetGridStyle, which merges a token such as FC:255 into the name of
' the style the cell already has. SortStyleName then puts that name into a fixed order, and
' MakeGridStyle builds a CellStyle from the name and registers it in grid.Styles, so every cell
' with the same combination shares one style. ClearGridStyleToken reverses this by removing tokens
' from the name and moving the cell to the remaining style. Most range methods treat an end row or
' column of 0 as "same as the start" and swap reversed bounds before looping.
Imports C1.Win
Imports System.Drawing

''' <summary>
''' Style names are underscore-separated tokens: LEVEL1 to LEVEL4, NIDAN, BC:&lt;ole&gt;, RED,
''' FC:&lt;ole&gt;, TA:&lt;two-letter code&gt; and TYPE:&lt;name&gt;. SortStyleName keeps at most
''' one token from each group. LEVEL1 to LEVEL4, NIDAN and BC: share a group, RED and FC: share a
''' group, and TA: and TYPE: each stand alone. Because the name fixes the look, a style found in
''' grid.Styles under that name is reused instead of rebuilt.
''' </summary>
Module ModuleGridConvert
    '//**********************************************************************
    '//関 数 名  : CheckExistColName
    '//機能概要  : 列名の存在チェック処理
    '//**********************************************************************
    Public Function CheckExistColName(ByVal colsTarget As C1FlexGrid.ColumnCollection, ByVal sName As String
                                      ) As Boolean
        ' Scans the columns in order and returns True at the first column whose Name equals sName;
        ' an empty collection or no match leaves the result False.
        CheckExistColName = False

        For Each cCol As C1FlexGrid.Column In colsTarget
            If cCol.Name = sName Then
                CheckExistColName = True
                Exit Function
            End If
        Next
    End Function
    '//**********************************************************************
    '//関 数 名  : CheckGridEnablePos
    '//機能概要  : グリッドのセル位置の存在チェック処理
    '//**********************************************************************
    Public Function CheckGridEnablePos(ByVal gridTarget As C1FlexGrid.C1FlexGrid, ByVal lRow As Integer,
                                       ByVal lCol As Integer) As Boolean
        ' Only the scrollable area counts as a valid position, so fixed header rows and columns
        ' give False. For example, with Rows.Fixed = 1 and Rows.Count = 10, rows 1 to 9 pass and
        ' row 0 fails. Any exception raised while reading the grid, such as from a Nothing grid,
        ' is caught and also gives False.
        CheckGridEnablePos = False
        Try
            If (lRow >= gridTarget.Rows.Fixed And
                lRow <= gridTarget.Rows.Count - 1 And
                lCol >= gridTarget.Cols.Fixed And
                lCol <= gridTarget.Cols.Count - 1) Then
                CheckGridEnablePos = True
            Else
                CheckGridEnablePos = False
            End If
        Catch ex As Exception
            CheckGridEnablePos = False
            Err.Clear()
        End Try
    End Function
    '//**********************************************************************
    '//関 数 名  : SetGridForeColorOLE
    '//機能概要  : 文字色指定(OLE形式)処理
    '//**********************************************************************
    Public Sub SetGridForeColorOLE(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                   ByVal r2 As Integer, ByVal c2 As Integer, ByVal oleColor As Integer)
        '//機能説明  : 文字色指定を指定します。
        '//機能説明  : フォーマット指定なし(OLE形式)

        Call SetGridForeColor(grid, r1, c1, r2, c2, ColorTranslator.FromOle(oleColor))      'システムカラー形式に変換して実行

    End Sub
    ''' <summary>
    ''' Single-cell form: passes the same row and column as both corners of the range.
    ''' </summary>
    Public Sub SetGridForeColorOLE(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                   ByVal oleColor As Integer)
        '//機能説明  : 文字色指定を指定します。
        '//機能説明  : フォーマット指定なし(OLE形式)

        Call SetGridForeColor(grid, r1, c1, r1, c1, ColorTranslator.FromOle(oleColor))      'システムカラー形式に変換して実行

    End Sub
    '//**********************************************************************
    '//関 数 名  : SetGridForeColor
    '//機能概要  : 文字色処理
    '//機能説明  : 文字色指定を指定します。
    '//**********************************************************************
    Public Sub SetGridForeColor(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                ByVal r2 As Integer, ByVal c2 As Integer, ByVal systemColor As Color)
        '//機能説明  : 文字色指定を指定します。
        '//機能説明  : フォーマット指定なし(システムカラー形式)
        Dim i As Integer
        Dim j As Integer

        ' An end row or column of 0 means "same as the start", so r1 = 5, r2 = 0 paints row 5
        ' only, not rows 0 to 5. A range that really ends at row or column 0 must be given with 0
        ' as the start value instead.
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        ' Reversed bounds are swapped so the For loops always run upward. For example, r1 = 8, r2
        ' = 3 becomes rows 3 to 8; without the swap the loop would not run at all.
        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        For i = r1 To r2
            For j = c1 To c2
                ' Each cell is routed through SetGridStyle instead of having its style edited, so
                ' the colour is merged with the cell's other tokens. For example, Color.Red
                ' converts to OLE 255 and the request becomes "_FC:255". The leading underscore
                ' yields an empty token that SortStyleName discards.
                SetGridStyle(grid, i, j, "_FC:" & ColorTranslator.ToOle(systemColor))
            Next
        Next

    End Sub
    ''' <summary>
    ''' Single-cell form with a Color value; it forwards the same corner twice to the range version
    ''' above.
    ''' </summary>
    Public Sub SetGridForeColor(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                ByVal systemColor As Color)
        '//機能説明  : 文字色指定を指定します。
        '//機能説明  : フォーマット指定なし(システムカラー形式)

        Call SetGridForeColor(grid, r1, c1, r1, c1, systemColor)
    End Sub
    '//**********************************************************************
    '//関 数 名  : SetGridForeColorClear
    '//機能概要  : 文字色処理
    '//機能説明  : 文字色指定を解除します。
    '//**********************************************************************
    Public Sub SetGridForeColorClear(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                     ByVal r2 As Integer, ByVal c2 As Integer)
        '//機能説明  : 文字色指定を解除します。

        Dim i As Integer
        Dim j As Integer
        Dim CR As C1FlexGrid.CellRange

        ' Same normalisation as SetGridForeColor: 0 for an end bound means the start bound, and
        ' reversed bounds are swapped.
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        ' Any error stops the rest of the range silently. Cells already processed keep their new
        ' style.
        On Error GoTo ErrProc

        For i = r1 To r2
            For j = c1 To c2
                CR = grid.GetCellRange(i, j)
                If CR.Style IsNot Nothing Then
                    ' Only the ForeColor element is cleared. The cell moves to the style named by its
                    ' other tokens, and cells without a style of their own are left as they are.
                    Call ClearGridStyleToken(grid, CR, C1FlexGrid.StyleElementFlags.ForeColor, "RED", "FC:")
                End If
            Next
        Next
        ' Leaves before the handler label so a normal finish does not fall into ErrProc.
        Exit Sub

ErrProc:
        Err.Clear()
    End Sub

    '//**********************************************************************
    '//関 数 名  : SetGridBackColorOLE
    '//機能概要  : 背景色指定(OLE形式)処理
    '//**********************************************************************
    Public Sub SetGridBackColorOLE(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                       ByVal r2 As Integer, ByVal c2 As Integer, ByVal oleColor As Integer)
        '//機能説明  : 背景色指定を指定します。
        '//機能説明  : フォーマット指定なし(OLE形式)

        Call SetGridBackColor(grid, r1, c1, r2, c2, ColorTranslator.FromOle(oleColor))      'システムカラー形式に変換して実行

    End Sub
    ''' <summary>
    ''' Single-cell form: converts the OLE integer to a Color and forwards the same corner twice.
    ''' </summary>
    Public Sub SetGridBackColorOLE(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                   ByVal oleColor As Integer)
        '//機能説明  : 背景色指定を指定します。
        '//機能説明  : フォーマット指定なし(OLE形式)

        Call SetGridBackColor(grid, r1, c1, r1, c1, ColorTranslator.FromOle(oleColor))      'システムカラー形式に変換して実行

    End Sub
    '//**********************************************************************
    '//関 数 名  : SetGridBackColor
    '//機能概要  : 背景色処理
    '//機能説明  : 背景色指定を指定します。
    '//機能説明  : フォーマット指定なし(システムカラー形式)
    '//**********************************************************************
    Public Sub SetGridBackColor(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                ByVal r2 As Integer, ByVal c2 As Integer, ByVal systemColor As Color)
        '//機能説明  : 背景色指定を指定します。
        '//機能説明  : フォーマット指定なし(システムカラー形式)

        Dim i As Integer
        Dim j As Integer

        ' Same end-bound and swap rules as SetGridForeColor.
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        ' Errors stop the loop and are swallowed; earlier cells stay changed.
        On Error GoTo ErrProc

        For i = r1 To r2
            For j = c1 To c2
                ' BC: shares its group with LEVEL1 to LEVEL4 and NIDAN, so a background request
                ' replaces those tokens. For example, a cell styled "LEVEL1" becomes
                ' "_BC:16777215_LEVEL1"; BC: is read first and takes the group, and the cell ends
                ' up in "BC:16777215", which is white.
                SetGridStyle(grid, i, j, "_BC:" & ColorTranslator.ToOle(systemColor))
            Next
        Next
        Exit Sub

ErrProc:
        Err.Clear()
    End Sub
    Public Sub SetGridBackColor(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                ByVal systemColor As Color)
        '//機能説明  : 背景色指定を指定します。
        '//機能説明  : フォーマット指定なし(システムカラー形式)

        Call SetGridBackColor(grid, r1, c1, r1, c1, systemColor)
    End Sub
    '//**********************************************************************
    '//関 数 名  : SetGridBackColorClear
    '//機能概要  : 背景色処理
    '//機能説明  : 背景色指定を解除します。
    '//**********************************************************************
    Public Sub SetGridBackColorClear(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                     ByVal r2 As Integer, ByVal c2 As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim CR As C1FlexGrid.CellRange

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        On Error GoTo ErrProc

        For i = r1 To r2
            For j = c1 To c2
                CR = grid.GetCellRange(i, j)
                If CR.Style IsNot Nothing Then
                    ' Only tokens starting with BC: are removed. For example, "BC:255_FC:0" moves
                    ' the cell to "FC:0", while LEVEL and NIDAN tokens in the name survive.
                    Call ClearGridStyleToken(grid, CR, C1FlexGrid.StyleElementFlags.BackColor, "BC:")
                End If
            Next
        Next
        Exit Sub

ErrProc:
        Err.Clear()
    End Sub


    ''' <summary>
    ''' Single-cell form that clears the background of one cell.
    ''' </summary>
    Public Sub SetGridBackColorClear(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer)
        Call SetGridBackColorClear(grid, r1, c1, r1, c1)
    End Sub
    '//**********************************************************************
    '//関 数 名  : SetGridNumeric
    '//機能概要  : グリッドの数値設定処理
    '//機能説明  : 数値を設定します。
    '//**********************************************************************
    Public Sub SetGridNumeric(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                              ByVal r2 As Integer, ByVal c2 As Integer, ByVal c As Decimal)
        '//機能説明  : 数値を設定します。

        Dim i As Integer
        Dim j As Integer

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        For i = r1 To r2
            For j = c1 To c2
                ' Writes the Decimal straight into each cell's data; the cell's style and display
                ' format are not touched.
                grid(i, j) = c
            Next
        Next
    End Sub

    '//**********************************************************************
    '//関 数 名  : SetGridDataType
    '//機能概要  : グリッドのデータ型設定処理
    '//引    数  : grid   コントロール(in/out)
    '//         :        設定するコントロールを指定します。
    '//         : r1     開始行(in)
    '//         :        設定する開始行を指定します。
    '//         : c1     開始列(in)
    '//         :        設定する開始列を指定します。
    '//         : r2     終了行(in)
    '//         :        設定する終了行を指定します。
    '//         : c2     終了列(in)
    '//         :        設定する終了列を指定します。
    '//         : sType  データ型(in)
    '//         :        設定するデータ型を指定します。
    '//機能説明  : 指定範囲にデータ型を設定します。
    '//**********************************************************************
    Public Sub SetGridDataType(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                               ByVal r2 As Integer, ByVal c2 As Integer, ByVal sType As String)
        '//機能説明  : rangeだとエラーになるので・・・
        Dim i As Integer
        Dim j As Integer

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        On Error GoTo ErrProc

        For i = r1 To r2
            For j = c1 To c2
                ' MakeGridStyle recognises only DECIMAL and DECIMALCOMMA, in any case because
                ' SetGridStyle uppercases the request. Any other type name still becomes part of
                ' the style name but sets nothing.
                SetGridStyle(grid, i, j, "_TYPE:" & sType)
            Next
        Next
        Exit Sub

ErrProc:
        Err.Clear()
    End Sub

    Public Sub SetGridDataType(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                               ByVal sType As String)
        ' Single-cell form of the data-type setter.
        Call SetGridDataType(grid, r1, c1, r1, c1, sType)
    End Sub


    '//*********************************************
    '//引数        ：
    '//                grid   コントロール(in/out)
    '//                       設定するコントロールを指定します。
    '//                r1     開始行(in)
    '//                       設定する開始行を指定します。
    '//                c1     開始列(in)
    '//                       設定する開始列を指定します。
    '//                r2     終了行(in)
    '//                       設定する終了行を指定します。
    '//                c2     終了列(in)
    '//                       設定する終了列を指定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridText(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                           ByVal r2 As Integer, ByVal c2 As Integer, ByVal s As String)
        '//機能説明  : rangeだとエラーになるので・・・
        Dim i As Integer
        Dim j As Integer

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        For i = r1 To r2
            For j = c1 To c2
                ' Stores the same string in every cell of the normalised range; styles are left
                ' unchanged.
                grid(i, j) = s
            Next
        Next
    End Sub

    '//*********************************************
    '//機能        ：テキストの配置を設定します。
    '//引数        ：
    '//                grid：設定するコントロールを指定します。
    '//                r1  ：開始行を指定します。
    '//                c1  ：開始列を指定します。
    '//                textAlignValue:設定する文字列の配置を指定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridTextAlign(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                               ByVal textAlignValue As C1FlexGrid.TextAlignEnum)
        ' Single-cell form: forwards the same corner twice to the range overload.
        Call SetGridTextAlign(grid, r1, c1, r1, c1, textAlignValue)
    End Sub


    '//*********************************************
    '//機能        ：テキストの配置を設定します。
    '//引数        ：
    '//                grid：設定するコントロールを指定します。
    '//                r1  ：開始行を指定します。
    '//                c1  ：開始列を指定します。
    '//                r2  ：終了行を指定します。
    '//                c2  ：終了列を指定します。(省略可)
    '//                textAlignValue:設定する文字列の配置を指定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridTextAlign(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                           ByVal r2 As Integer, ByVal c2 As Integer, ByVal textAlignValue As C1FlexGrid.TextAlignEnum)
        Dim i As Integer
        Dim j As Integer
        Dim stralign As String = ""
        ' Maps the enum to the two-letter code that MakeGridStyle maps back when it builds the
        ' style. An enum value outside these twelve returns before any cell is touched.
        Select Case textAlignValue
            Case C1FlexGrid.TextAlignEnum.CenterBottom
                stralign = "CB"
            Case C1FlexGrid.TextAlignEnum.CenterCenter
                stralign = "CC"
            Case C1FlexGrid.TextAlignEnum.CenterTop
                stralign = "CT"
            Case C1FlexGrid.TextAlignEnum.GeneralBottom
                stralign = "GB"
            Case C1FlexGrid.TextAlignEnum.GeneralCenter
                stralign = "GC"
            Case C1FlexGrid.TextAlignEnum.GeneralTop
                stralign = "GT"
            Case C1FlexGrid.TextAlignEnum.LeftBottom
                stralign = "LB"
            Case C1FlexGrid.TextAlignEnum.LeftCenter
                stralign = "LC"
            Case C1FlexGrid.TextAlignEnum.LeftTop
                stralign = "LT"
            Case C1FlexGrid.TextAlignEnum.RightBottom
                stralign = "RB"
            Case C1FlexGrid.TextAlignEnum.RightCenter
                stralign = "RC"
            Case C1FlexGrid.TextAlignEnum.RightTop
                stralign = "RT"
            Case Else
                Return
        End Select

        If r2 = 0 Then
            r2 = r1
        End If
        If c2 = 0 Then
            c2 = c1
        End If

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        ' The TA: group holds one token, so a new alignment replaces any earlier TA: token on the
        ' cell while keeping its colour and type tokens.
        For i = r1 To r2
            For j = c1 To c2
                SetGridStyle(grid, i, j, "_TA:" & stralign)
            Next
        Next

    End Sub

    '//*********************************************
    '//機能        ：テキストの効果を設定します。
    '//引数        ：
    '//                grid：設定するコントロールを指定します。
    '//                r1  ：開始行を指定します。
    '//                c1  ：開始列を指定します。
    '//                textEffectValue:設定する文字列の効果を指定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridTextEffect(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                 ByVal textEffectValue As C1FlexGrid.TextEffectEnum)
        ' Single-cell form of the text-effect setter.
        Call SetGridTextEffect(grid, r1, c1, r1, c1, textEffectValue)
    End Sub
    '//*********************************************
    '//機能        ：テキストの効果を設定します。
    '//引数        ：
    '//                grid：設定するコントロールを指定します。
    '//                r1  ：開始行を指定します。
    '//                c1  ：開始列を指定します。
    '//                r2  ：終了行を指定します。
    '//                c2  ：終了列を指定します。(省略可)
    '//                textEffectValue:設定する文字列の効果を指定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridTextEffect(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                 ByVal r2 As Integer, ByVal c2 As Integer, ByVal textEffectValue As C1FlexGrid.TextEffectEnum)
        Dim i As Integer
        Dim j As Integer
        Dim CR As C1FlexGrid.CellRange

        If r2 = 0 Then
            r2 = r1
        End If
        If c2 = 0 Then
            c2 = c1
        End If

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        ' Errors stop the range silently; cells already set keep the new effect.
        On Error GoTo ErrProc

        For i = r1 To r2
            For j = c1 To c2
                CR = grid.GetCellRange(i, j)
                ' Set through StyleNew rather than a named token, so the effect is not recorded in
                ' the style name that SetGridStyle and ClearGridStyleToken work with.
                CR.StyleNew.TextEffect = textEffectValue
            Next
        Next
        Exit Sub

ErrProc:
        Err.Clear()
    End Sub

    '//*********************************************
    '//機能        ：画像の配置を設定します。
    '//引数        ：
    '//                grid：設定するコントロールを指定します。
    '//                r1  ：開始行を指定します。
    '//                c1  ：開始列を指定します。
    '//                ImageAlignValue:設定する画像の配置を指定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridImageAlign(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                 ByVal ImageAlignValue As C1FlexGrid.ImageAlignEnum)
        ' Single-cell form of the image-alignment setter.
        Call SetGridImageAlign(grid, r1, c1, r1, c1, ImageAlignValue)
    End Sub


    '//*********************************************
    '//機能        ：画像の配置を設定します。
    '//引数        ：
    '//                grid：設定するコントロールを指定します。
    '//                r1  ：開始行を指定します。
    '//                c1  ：開始列を指定します。
    '//                r2  ：終了行を指定します。
    '//                c2  ：終了列を指定します。(省略可)
    '//                ImageAlignValue:設定する画像の配置を指定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridImageAlign(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                 ByVal r2 As Integer, ByVal c2 As Integer, ByVal ImageAlignValue As C1FlexGrid.ImageAlignEnum)
        Dim i As Integer
        Dim j As Integer
        Dim CR As C1FlexGrid.CellRange

        If r2 = 0 Then
            r2 = r1
        End If
        If c2 = 0 Then
            c2 = c1
        End If

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        On Error GoTo ErrProc

        For i = r1 To r2
            For j = c1 To c2
                CR = grid.GetCellRange(i, j)
                ' Like the text effect, the image alignment goes through StyleNew and does not
                ' appear in any token-based style name.
                CR.StyleNew.ImageAlign = ImageAlignValue
            Next
        Next
        Exit Sub

ErrProc:
        Err.Clear()
    End Sub

    '//*********************************************
    '//機能        ：セルのフォントに関する設定を行います。
    '//引数        ：
    '//                grid：設定するコントロールを指定します。
    '//                r1  ：開始行を指定します。
    '//                c1  ：開始列を指定します。
    '//                sFontName   ：フォント名(0文字のとき変更しない)
    '//                wFontSize   ：フォントサイズ(-1のとき変更しない)
    '//                nFontStyle  ：フォントスタイル(-1のとき変更しない)
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridFont(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                           Optional sFontName As String = "", Optional wFontSize As Single = -1, Optional nFontStyle As FontStyle = -1)
        ' Single-cell form; the optional arguments keep their "unchanged" defaults when omitted.
        Call SetGridFont(grid, r1, c1, r1, c1, sFontName, wFontSize, nFontStyle)
    End Sub

    '//*********************************************
    '//機能        ：セルのフォントに関する設定を行います。
    '//引数        ：
    '//                grid：設定するコントロールを指定します。
    '//                r1  ：開始行を指定します。
    '//                c1  ：開始列を指定します。
    '//                r2  ：終了行を指定します。
    '//                c2  ：終了列を指定します。(省略可)
    '//                sFontName   ：フォント名(0文字のとき変更しない)
    '//                wFontSize   ：フォントサイズ(-1のとき変更しない)
    '//                nFontStyle  ：フォントスタイル(-1のとき変更しない)
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridFont(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                           ByVal r2 As Integer, ByVal c2 As Integer, Optional sFontName As String = "",
                           Optional wFontSize As Single = -1, Optional nFontStyle As FontStyle = -1)

        Dim i As Integer
        Dim j As Integer
        Dim CR As C1FlexGrid.CellRange
        Dim font As Font

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        ' Missing font parts are taken from the first cell's displayed font. For example, with
        ' sFontName "", wFontSize 12 and nFontStyle -1, and a first cell showing 9-point Regular
        ' in its font, the result is that font name at 12 points, Regular. Other cells in the
        ' range may have had different fonts.
        CR = grid.GetCellRange(r1, c1)
        If sFontName = "" Then sFontName = CR.StyleDisplay.Font.Name
        If wFontSize = -1 Then wFontSize = CR.StyleDisplay.Font.Size
        If nFontStyle = -1 Then nFontStyle = CR.StyleDisplay.Font.Style
        ' One Font object is built and assigned to every cell in the range.
        font = New Font(sFontName, wFontSize, nFontStyle)

        ' The handler is armed only after the font is built, so an exception while reading the
        ' first cell or creating the Font reaches the caller.
        On Error GoTo ErrProc

        For i = r1 To r2
            For j = c1 To c2
                CR = grid.GetCellRange(i, j)
                CR.StyleNew.Font = font
            Next
        Next
        Exit Sub

ErrProc:
        Err.Clear()
    End Sub

    Public Sub SetGridUserData(ByVal grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal sUserData As String)
        Dim CR As C1FlexGrid.CellRange

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        ' The whole rectangle is fetched as a single CellRange and its UserData is set in one
        ' call. This method applies the 0-means-start rule but does not swap reversed bounds.
        CR = grid.GetCellRange(r1, c1, r2, c2)
        CR.UserData = sUserData
    End Sub

    Public Sub SetGridUserData(ByVal grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal sUserData As String)
        ' Single-cell form of SetGridUserData.
        Call SetGridUserData(grid, r1, c1, r1, c1, sUserData)
    End Sub

    '//**********************************************************************
    '//関 数 名  : FindRowUserData
    '//機能概要  : グリッドのユーザーデータで行を検索する関数
    '//機能説明  : 検索開始行から行のユーザーデータと一致する行を検索します。
    '//戻 り 値  : 0以上：成功/該当行番号    -1：失敗/該当データなし
    '//引    数  : grid          (in)  検索するグリッド
    '//         : strFind      (in)  検索するデータ
    '//         : rowStart     (in)  検索開始行
    '//         : caseSensitive(in)  大文字小文字を区別する/しない
    '//         :                    True : 区別する/  False : 区別しない
    '//         : fullMatch    (in)  文字列が完全一致する/しない
    '//         :                    True : 完全一致/  False : 部分一致
    '//         : wrap         (in)  最後の行の次はtopに戻る/そのまま
    '//         :                    True : 戻す/  False : そのまま
    '//**********************************************************************
    Public Function FindRowUserData(ByVal grid As C1FlexGrid.C1FlexGrid, ByVal strFind As String, _
                                ByVal rowStart As Integer, _
                            ByVal caseSensitive As Boolean, _
                            ByVal fullMatch As Boolean, _
                            ByVal wrap As Boolean) As Integer

        Dim i As Integer, strData As String
        If wrap Then MsgBox("wrap未作成")

        ' A negative start is clamped to row 0. A start past the last row skips the loop and falls
        ' through to the -1 result below.
        If rowStart < 0 Then rowStart = 0

        ' 検索対象グリッドの行を下方向に向かって順に取り出し、
        ' strData変数に格納する
        For i = rowStart To grid.Rows.Count - 1
            ' Compares the row-level UserData, not cell UserData; the value is passed through
            ' ThatsNull and then handled as a string. The search only moves downward from rowStart
            ' to the last row.
            strData = ThatsNull(grid.Rows(i).UserData)
            ' 大文字小文字を無視するよう指定された場合は、両方のデータを大文字に変換
            If Not caseSensitive Then
                ' Case-insensitive search works by uppercasing both sides before comparing.
                strData = strData.ToUpper
                strFind = strFind.ToUpper
            End If
            ' 部分一致の場合は比較を行う前にstrDataを短くする
            If Not fullMatch And strData.Length > strFind.Length Then
                ' Partial match means prefix match: the data is cut to the search length. For
                ' example, "ABCD" searched for "AB" becomes "AB" and matches. Data shorter than
                ' the search text can only match when it equals the search text.
                strData = Microsoft.VisualBasic.Left(strData, strFind.Length)
            End If
            ' 検索文字列と一致したら、ループを抜ける
            If strData = strFind Then
                ' Leaves the loop with i still holding the matching row.
                Exit For
            End If
            ' 検索が終わってから、次の行に進む
        Next

        ' iが行コレクションの範囲外であれば、一致した行は見つかっていない
        If i > (grid.Rows.Count - 1) Then i = -1

        ' When the loop finishes without a match, i ends at Rows.Count, so the test above turns it
        ' into -1. For example, with 5 rows and no match, i = 5 and the result is -1.
        FindRowUserData = i
    End Function

    '//*********************************************
    '//機能        ：グリッドの全列のAllowMergingを設定します。
    '//引数        ：
    '//                colCollection  ：設定する列コレクションを設定します。
    '//                bColAllowMerging　:  列のAllowMergingを設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllColAllowMerging(ByVal colCollection As C1FlexGrid.ColumnCollection, ByVal bColAllowMerging As Boolean)
        ' The column and row bulk setters below each return on a Nothing collection. Each starts
        ' at index 0, so fixed columns and rows are included.
        If colCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To colCollection.Count - 1
            colCollection(i).AllowMerging = bColAllowMerging
        Next
    End Sub

    '//*********************************************
    '//機能        ：グリッドの全列のSortを設定します。
    '//引数        ：
    '//                colCollection  ：設定する列コレクションを設定します。
    '//                e　:  列のSortを設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllColSort(ByVal colCollection As C1FlexGrid.ColumnCollection, ByVal e As C1FlexGrid.SortFlags)
        If colCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To colCollection.Count - 1
            ' Applies the same SortFlags value to every column, fixed ones included.
            colCollection(i).Sort = e
        Next
    End Sub


    '//*********************************************
    '//機能        ：グリッドの全列のTextAlignFixedを設定します。
    '//引数        ：
    '//                colCollection  ：設定する列コレクションを設定します。
    '//                e　:  列のTextAlignFixedを設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllColTextAlignFixed(ByVal colCollection As C1FlexGrid.ColumnCollection, ByVal e As C1FlexGrid.TextAlignEnum)
        If colCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To colCollection.Count - 1
            ' Sets the alignment used in fixed cells for every column.
            colCollection(i).TextAlignFixed = e
        Next
    End Sub

    '//*********************************************
    '//機能        ：グリッドの全列のTextAlignを設定します。
    '//引数        ：
    '//                colCollection  ：設定する列コレクションを設定します。
    '//                e　:  列のTextAlignを設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllColTextAlign(ByVal colCollection As C1FlexGrid.ColumnCollection, ByVal e As C1FlexGrid.TextAlignEnum)
        If colCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To colCollection.Count - 1
            ' Sets the alignment used in non-fixed cells for every column.
            colCollection(i).TextAlign = e
        Next
    End Sub


    '//*********************************************
    '//機能        ：グリッドの全列幅を設定します。
    '//引数        ：
    '//                colCollection  ：設定する列コレクションを設定します。
    '//                lColWidth　:  列幅を設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllColWidth(ByVal colCollection As C1FlexGrid.ColumnCollection, ByVal lColWidth As Integer)
        If colCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To colCollection.Count - 1
            ' Sets the same width on every column, hidden ones included.
            colCollection(i).Width = lColWidth
        Next
    End Sub


    '//*********************************************
    '//機能        ：グリッドの全列のVisibleを設定します。
    '//引数        ：
    '//                colCollection  ：設定する列コレクションを設定します。
    '//                bColVisible　:  列のVisibleを設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllColVisible(ByVal colCollection As C1FlexGrid.ColumnCollection, ByVal bColVisible As Boolean)
        If colCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To colCollection.Count - 1
            colCollection(i).Visible = bColVisible
        Next
    End Sub

    '//*********************************************
    '//機能        ：グリッドの全行のAllowMergingを設定します。
    '//引数        ：
    '//                rowCollection  ：設定する行コレクションを設定します。
    '//                bRowAllowMerging　:  行のAllowMergingを設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllRowAllowMerging(ByVal rowCollection As C1FlexGrid.RowCollection, ByVal bRowAllowMerging As Boolean)
        If rowCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To rowCollection.Count - 1
            ' Row counterpart of the column merging setter, covering fixed rows too.
            rowCollection(i).AllowMerging = bRowAllowMerging
        Next
    End Sub


    '//*********************************************
    '//機能        ：グリッドの全行高さを設定します。
    '//引数        ：
    '//                rowCollection  ：設定する行コレクションを設定します。
    '//                lRowHeight　:  行の高さを設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllRowHeight(ByVal rowCollection As C1FlexGrid.RowCollection, ByVal lRowHeight As Integer)
        If rowCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To rowCollection.Count - 1
            ' Sets the same height on every row, fixed and hidden rows included.
            rowCollection(i).Height = lRowHeight
        Next
    End Sub

    '//*********************************************
    '//機能        ：グリッドの全行のIsNodeを設定します。
    '//引数        ：
    '//                rowCollection  ：設定する行コレクションを設定します。
    '//                bRowIsNode　:  行のIsNodeを設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllRowIsNode(ByVal rowCollection As C1FlexGrid.RowCollection, ByVal bRowIsNode As Boolean)
        If rowCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To rowCollection.Count - 1
            ' Marks every row, including fixed rows, as a node or not.
            rowCollection(i).IsNode = bRowIsNode
        Next
    End Sub

    '//*********************************************
    '//機能        ：グリッドの全行のVisibleを設定します。
    '//引数        ：
    '//                rowCollection  ：設定する行コレクションを設定します。
    '//                bRowVisible　:  行のVisibleを設定します。
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridAllRowVisible(ByVal rowCollection As C1FlexGrid.RowCollection, ByVal bRowVisible As Boolean)
        If rowCollection Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To rowCollection.Count - 1
            ' Shows or hides every row, fixed rows included.
            rowCollection(i).Visible = bRowVisible
        Next
    End Sub

    '//*********************************************
    '//機能        ：指定されたセルの背景に設定されている色を返します。
    '//引数        ：
    '//                gridTarget  ：対象となるグリッド
    '//                lRow        ：調査するセルの行
    '//                lCol        ：調査するセルの列
    '//戻り値    ：背景色
    '//*********************************************
    Public Function GetGridCellBackColor(ByRef gridTarget As C1FlexGrid.C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As Color
        Dim CR As C1FlexGrid.CellRange

        On Error GoTo Err_GetGridCellBackColor

        ' Errors from here on return White through the handler below instead of reaching the
        ' caller.
        CR = gridTarget.GetCellRange(lRow, lCol)

        ' A cell with its own style reports the effective back colour from StyleDisplay; a cell
        ' without one reports the grid's Normal style colour.
        If CR.Style IsNot Nothing Then
            GetGridCellBackColor = CR.StyleDisplay.BackColor                           ' 指定されたセルの背景色を返す

        Else
            GetGridCellBackColor = gridTarget.Styles.Normal.BackColor                  ' デフォルトの背景色を返す
        End If

        Exit Function

        ' ------------------------------------------------------------------------------
        ' エラー処理
Err_GetGridCellBackColor:
        ' Fallback when the grid or position cannot be read.
        GetGridCellBackColor = Color.White    ' 背景色を取得できなかったので、とりあえず白を返す
        Err.Clear()
    End Function
    '//*********************************************
    '//機能        ：指定されたセルの前景に設定されている色を返します。
    '//引数        ：
    '//                gridTarget  ：対象となるグリッド
    '//                lRow        ：調査するセルの行
    '//                lCol        ：調査するセルの列
    '//戻り値    ：前景色
    '//*********************************************
    Public Function GetGridCellForeColor(ByRef gridTarget As C1FlexGrid.C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As Color
        Dim CR As C1FlexGrid.CellRange

        ' ------------------------------------------------------------------------------
        ' 処理開始
        CR = gridTarget.GetCellRange(lRow, lCol)

        ' Same own-style test as GetGridCellBackColor, but for the text colour.
        If CR.Style IsNot Nothing Then
            GetGridCellForeColor = CR.StyleDisplay.ForeColor                            ' 指定されたセルの前景色を返す

        Else
            GetGridCellForeColor = gridTarget.Styles.Normal.ForeColor                   ' デフォルトの前景色を返す
        End If

    End Function

    '//*********************************************
    '//機能        ：指定されたセルのUserDataを返します。
    '//引数        ：
    '//                grid        ：対象となるグリッド
    '//                lRow        ：調査するセルの行
    '//                lCol        ：調査するセルの列
    '//戻り値    ：UserData
    '//機能説明  ：指定されたセルのUserDataを返します。
    '//履    歴  :  2013/03/15
    '//*********************************************
    Public Function GetGridCellUserData(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As String
        Dim sRet As String
        Dim CR As C1FlexGrid.CellRange

        ' ------------------------------------------------------------------------------
        ' 初期処理
        sRet = ""

        ' ------------------------------------------------------------------------------
        ' 処理開始
        Try
            CR = grid.GetCellRange(lRow, lCol)

            ' Any exception, for example an invalid position, leaves the result as "".
            sRet = ThatsNull(CR.UserData)

        Catch ex As Exception
            ' ------------------------------------------------------------------------------
            ' エラー発生時の処理
            sRet = ""
        End Try

        Return sRet
    End Function
    '//**********************************************************************
    '//関 数 名  : GetGridEdgeWidth
    '//機能概要  : グリッドの周囲の幅を求める
    '//引数説明  : gridTarget - 対象となるグリッド
    '//**********************************************************************
    Public Function GetGridEdgeWidth(ByRef gridTarget As C1FlexGrid.C1FlexGrid) As Integer
        Dim iWidth As Integer

        On Error Resume Next

        ' Returns the border size of one side: 0 for None, 2 for FixedSingle, and 1 for every
        ' other style. Callers double it for both edges.
        Select Case gridTarget.BorderStyle
            Case C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                iWidth = 0
            Case C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
                iWidth = 2
            Case Else '3D=1
                iWidth = 1
        End Select

        GetGridEdgeWidth = iWidth
    End Function
    '//**********************************************************************
    '//関 数 名  : GetGridEdgeHeight
    '//機能概要  : グリッドの周囲の高さを求める
    '//引数説明  : gridTarget - 対象となるグリッド
    '//**********************************************************************
    Public Function GetGridEdgeHeight(ByRef gridTarget As C1FlexGrid.C1FlexGrid) As Integer
        Dim iHeight As Integer

        On Error Resume Next

        ' Same mapping as GetGridEdgeWidth, applied to the top and bottom edges.
        Select Case gridTarget.BorderStyle
            Case C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                iHeight = 0
            Case C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
                iHeight = 2
            Case Else '3D=1
                iHeight = 1
        End Select

        GetGridEdgeHeight = iHeight
    End Function
    '//**********************************************************************
    '//関 数 名  : GetGridHeight
    '//機能概要  : グリッド全体の高さを求める
    '//引数説明  : gridTarget - 対象となるグリッド
    '//**********************************************************************
    Public Function GetGridHeight(ByRef gridTarget As C1FlexGrid.C1FlexGrid) As Integer
        Dim iRow As Integer
        Dim iHeight As Integer

        On Error Resume Next

        With gridTarget
            ' Sums the displayed heights of visible rows only, fixed rows included; hidden rows
            ' add nothing. With On Error Resume Next, a row that cannot be read adds nothing and
            ' the sum continues.
            For iRow = 0 To .Rows.Count - 1
                If .Rows(iRow).Visible Then
                    iHeight += .Rows(iRow).HeightDisplay
                End If
            Next
        End With

        ' Adds the border on both sides. For example, three visible rows of 20 pixels with a
        ' FixedSingle border give 60 + 2 × 2 = 64.
        GetGridHeight = iHeight + (GetGridEdgeHeight(gridTarget) * 2)
    End Function
    '//**********************************************************************
    '//関 数 名  : GetGridTotalColWidth
    '//機能概要  : グリッド全体の幅を求める
    '//引数説明  : gridTarget - 対象となるグリッド
    '//**********************************************************************
    Public Function GetGridTotalColWidth(ByRef gridTarget As C1FlexGrid.C1FlexGrid) As Integer
        Dim iCol As Integer
        Dim iWidth As Integer

        On Error Resume Next

        With gridTarget

            ' Counts only visible columns, fixed ones included, using WidthDisplay.
            For iCol = 0 To .Cols.Count - 1
                If .Cols(iCol).Visible Then
                    iWidth += .Cols(iCol).WidthDisplay
                End If
            Next
        End With

        ' Adds the left and right border. For example, columns of 50 and 80 with no border give
        ' 130.
        GetGridTotalColWidth = iWidth + (GetGridEdgeWidth(gridTarget) * 2)
    End Function
    '//*********************************************
    '//機能        ：グリッドの移動のための「＞｜」を描くためにOwnerDrawCellイベントから呼ばれます。
    '//引数        ：
    '//                gridTarget  ：対象となるグリッド
    '//戻り値    ：なし
    '//*********************************************
    Public Sub DrawGridQuantDotedLine(ByVal gridTarget As C1FlexGrid.C1FlexGrid, ByVal e As C1FlexGrid.OwnerDrawCellEventArgs, ByVal lColTarget As Integer)
        ' Must be called from OwnerDrawCell. It first draws the cell normally, then adds the
        ' dashes, and marks every cell it is called for as handled so the grid does not draw it
        ' again.
        Dim p As Pen
        Dim x As Integer
        Dim y As Integer
        Dim yStep As Integer

        ' ------------------------------------------------------------------------------
        ' 初期処理
        e.DrawCell()

        ' ------------------------------------------------------------------------------
        ' 処理開始
        If (e.Col = lColTarget) And
           (e.Row >= gridTarget.Rows.Fixed) Then

            ' The dashes use the cell's own back colour. They break up whatever is drawn at the
            ' cell's right edge, which gives a dotted line in the target column. Only non-fixed
            ' rows are affected.
            p = New Pen(gridTarget.GetCellRange(e.Row, e.Col).StyleDisplay.BackColor, 1)
            ' With a 1-pixel pen, x is one pixel inside the right edge of the cell.
            x = e.Bounds.Right - p.Width
            ' Dash length and gap are each one eighth of the cell height, converted to an integer of at least 1.
            ' Example: a 24-pixel cell gives yStep 3, with dashes at 3–6, 9–12, 15–18 and 21–24
            ' from the top.
            yStep = Math.Max(1, CInt((e.Bounds.Bottom - e.Bounds.Top) / 8))                  ' 点線の先端までの長さ
            y = e.Bounds.Top + yStep
            ' Dashes start one step below the top and repeat every two steps. The last dash may
            ' extend past the bottom when the height is not a multiple of the step.
            Do While (y < e.Bounds.Bottom)
                e.Graphics.DrawLine(p, x, y, x, y + yStep)
                y += (yStep * 2)
            Loop

            ' Each call creates and disposes its own pen.
            p.Dispose()
        End If

        ' ------------------------------------------------------------------------------
        ' 終了処理
        e.Handled = True
    End Sub
    '//*********************************************
    '//機能        ：グリッドのセルに罫線を描くためにOwnerDrawCellイベントから呼ばれます。
    '//引数        ：
    '//                gridTarget  ：対象となるグリッド
    '//                e           ：セルの描画情報
    '//戻り値    ：なし
    '//*********************************************
    Public Sub DrawGridLine(ByVal gridTarget As C1FlexGrid.C1FlexGrid, ByVal e As C1FlexGrid.OwnerDrawCellEventArgs, ByVal lineColor As System.Drawing.Color, ByVal lineWidthTop As Integer, ByVal lineWidthLeft As Integer, ByVal lineWidthBottom As Integer, ByVal lineWidthRight As Integer)
        ' Draws the cell normally, then draws each side whose width is above 0 in lineColor, using
        ' one pen per side, and marks the cell handled. A width of 0 or less skips that side.
        Dim p As Pen
        Dim iX1 As Single
        Dim iX2 As Single
        Dim iY1 As Single
        Dim iY2 As Single

        ' ------------------------------------------------------------------------------
        ' 初期処理
        e.DrawCell()

        ' ------------------------------------------------------------------------------
        ' 処理開始
        If (e.Col >= 0 AndAlso e.Col <= gridTarget.Cols.Count - 1 AndAlso
            e.Row >= 0 AndAlso e.Row <= gridTarget.Rows.Count - 1) Then

            ' 上罫線
            If lineWidthTop > 0 Then
                ' The top line runs along the top edge from left to right across the full cell
                ' width.
                p = New Pen(lineColor, Convert.ToSingle(lineWidthTop))
                iX1 = e.Bounds.Left
                iX2 = (e.Bounds.Left + e.Bounds.Width)
                iY1 = e.Bounds.Top
                iY2 = e.Bounds.Top
                e.Graphics.DrawLine(p, iX1, iY1, iX2, iY2)
                p.Dispose()
            End If

            ' 左罫線
            If lineWidthLeft > 0 Then
                ' The left line runs down the left edge for the full cell height.
                p = New Pen(lineColor, Convert.ToSingle(lineWidthLeft))
                iX1 = e.Bounds.Left
                iX2 = e.Bounds.Left
                iY1 = e.Bounds.Top
                iY2 = (e.Bounds.Top + e.Bounds.Height)
                e.Graphics.DrawLine(p, iX1, iY1, iX2, iY2)
                p.Dispose()
            End If

            ' 下罫線
            If lineWidthBottom > 0 Then
                p = New Pen(lineColor, Convert.ToSingle(lineWidthBottom))
                iX1 = e.Bounds.Left
                iX2 = (e.Bounds.Left + e.Bounds.Width)
                ' The bottom line is raised by the pen width. For example, Top 10, Height 20 and
                ' width 2 put it at y = 28 instead of 30.
                iY1 = (e.Bounds.Top + e.Bounds.Height) - p.Width
                iY2 = (e.Bounds.Top + e.Bounds.Height) - p.Width
                e.Graphics.DrawLine(p, iX1, iY1, iX2, iY2)
                p.Dispose()
            End If

            ' 右罫線
            If lineWidthRight > 0 Then
                p = New Pen(lineColor, Convert.ToSingle(lineWidthRight))
                ' The right line is moved left by the pen width, just as the bottom line is
                ' raised.
                iX1 = (e.Bounds.Left + e.Bounds.Width) - p.Width
                iX2 = (e.Bounds.Left + e.Bounds.Width) - p.Width
                iY1 = e.Bounds.Top
                iY2 = (e.Bounds.Top + e.Bounds.Height)
                e.Graphics.DrawLine(p, iX1, iY1, iX2, iY2)
                p.Dispose()
            End If

        End If

        ' ------------------------------------------------------------------------------
        ' 終了処理
        e.Handled = True

    End Sub
    '//*********************************************
    '//機能        ：指定されたスタイルをコントロールに設定します。
    '//引数        ：
    '//                grid:設定するコントロールを設定します。
    '//                r1  :開始行を指定します。
    '//                c1  :開始列を指定します。
    '//                r2  :終了行を指定します。
    '//                c2  :終了列を指定します。(省略可)
    '//                sStyleName　:設定するスタイル名を設定します。
    '//戻り値    ：なし
    '//機能説明  :設定可能なスタイル名は以下のとおりです。
    '// 例：
    '//<スタイル名> - <スタイルの内容 - 指定方法>
    '//   "FC:         文字色 
    '//   "BC:         背景色 
    '//   "RED"        文字色を赤にする 
    '//   "NORMAL"     なにもしない 
    '//
    '//　書式
    '//  "FC:x"  指定された文字色を設定　xは色値の10進数表記
    '//  "BC:x"  指定された背景色を設定　xは色値の10進数表記
    '//  "TA:xx" 指定された文字列の配置を設定 xxはCB|CC|CT|GB|GC|GT|LB|LC|LT|RB|RC|RT
    '//  "TYPE:xx" 数値型フォーマットでテンプレートをかけれて桁区切り数値表示が出来る
    '//            xxは
    '//                DECIMAL      数値型
    '//                DECIMALCOMMA 数値型で桁区切り 
    '//*********************************************
    Public Sub SetGridStyle(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                            ByVal r2 As Integer, ByVal c2 As Integer, ByVal sStyleName As String)
        ' Applies a style request to each cell in the range. Unless INIT_ is given, the request is
        ' merged with the cell's current style name and put into canonical order. The grid style
        ' of that name is created on first use and assigned.
        Dim i As Integer
        Dim j As Integer
        Dim CR As C1FlexGrid.CellRange

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        ' The request is uppercased once here, so token matching later on does not depend on case.
        sStyleName = sStyleName.ToUpper

        Dim bInit As Boolean = False
        ' INIT_ anywhere in the request removes every INIT_ and skips the merge and sort, so the
        ' remaining text is used exactly as the style name.
        If sStyleName.ToUpper().IndexOf("INIT_") > -1 Then
            bInit = True
            sStyleName = Replace(sStyleName, "INIT_", "")
        End If

        Dim bNormal As Boolean = False
        ' NORMAL_ is removed here and passed to SortStyleName, which then drops every LEVEL,
        ' NIDAN, BC:, RED and FC: token.
        If sStyleName.ToUpper().IndexOf("NORMAL_") > -1 Then
            bNormal = True
            sStyleName = Replace(sStyleName, "NORMAL_", "")
        End If
        Dim sRequest As String = sStyleName


        On Error GoTo ErrProc

        For i = r1 To r2
            For j = c1 To c2
                CR = grid.GetCellRange(i, j)
                ' Restored for each cell because the previous cell's merge overwrote sStyleName.
                sStyleName = sRequest
                If bInit = False Then
                    If CR.Style IsNot Nothing Then
                        ' The request comes before the old name, so SortStyleName, which keeps the
                        ' first token in each group, lets new values win. For example, "_FC:255"
                        ' on a cell styled "BC:16777215_FC:0" becomes "BC:16777215_FC:255".
                        sStyleName += "_" + GetStyleName(sStyleName, CR.Style, grid)
                    End If
                    sStyleName = SortStyleName(sStyleName, bNormal)
                End If
                ' Styles are looked up by the canonical name, so a combination built once is
                ' reused by later cells.
                If grid.Styles(sStyleName) Is Nothing Then
                    MakeGridStyle(grid, sStyleName)
                End If
                ' The cell points at the shared named style rather than holding a copy of it.
                CR.Style = grid.Styles(sStyleName)
            Next
        Next
        Exit Sub

ErrProc:
        Err.Clear()
    End Sub
    Public Sub SetGridStyle(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                        ByVal sStyleName As String)
        ' Single-cell form of SetGridStyle.
        Call SetGridStyle(grid, r1, c1, r1, c1, sStyleName)
    End Sub

    '//*********************************************
    '//機能        ：スタイルを解除します。
    '//引数        ：
    '//                grid:解除するコントロールを設定します。
    '//                r1  :開始行を指定します。
    '//                c1  :開始列を指定します。
    '//                r2  :終了行を指定します。
    '//                c2  :終了列を指定します。(省略可)
    '//戻り値    ：なし
    '//*********************************************
    Public Sub SetGridStyleClear(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                                 ByVal r2 As Integer, ByVal c2 As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim CR As C1FlexGrid.CellRange

        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1

        If r1 > r2 Then
            i = r1
            r1 = r2
            r2 = i
        End If
        If c1 > c2 Then
            j = c1
            c1 = c2
            c2 = j
        End If

        On Error GoTo ErrProc

        For i = r1 To r2
            For j = c1 To c2
                CR = grid.GetCellRange(i, j)
                If CR.Style IsNot Nothing Then
                    ' Drops the cell's style as a whole, removing every token at once. The named
                    ' styles stay in grid.Styles for other cells.
                    CR.Style = Nothing
                End If
            Next
        Next
        Exit Sub

ErrProc:
        Err.Clear()
    End Sub
    Public Sub SetGridStyleClear(ByRef grid As C1FlexGrid.C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer)
        ' Single-cell form of SetGridStyleClear.
        Call SetGridStyleClear(grid, r1, c1, r1, c1)
    End Sub

    '//**********************************************************************
    '//関 数 名  : MakeGridStyle
    '//機能概要  : グリッドのスタイルを作成する
    '//**********************************************************************
    Private Function MakeGridStyle(ByRef gridTarget As C1FlexGrid.C1FlexGrid, ByVal sStyleName As String
                            ) As C1FlexGrid.CellStyle
        ' Builds a fresh CellStyle for a canonical name by reading its tokens. Called only when
        ' the name is missing from grid.Styles, from SetGridStyle or ClearGridStyleToken.
        Dim CS As C1FlexGrid.CellStyle
        Dim i As Integer
        Dim j As Integer
        Dim sStyleCat(-1) As String
        Dim sHead As String
        Dim e As C1FlexGrid.TextAlignEnum
        Dim sType As String
        Dim c1 As Int64

        CS = Nothing

        ' Removes the first style whose name matches regardless of case, so the Add below does not
        ' collide with it.
        For i = 0 To gridTarget.Styles.Count - 1
            If gridTarget.Styles(i).Name.ToUpper = sStyleName.ToUpper Then
                gridTarget.Styles.Remove(i)
                Exit For
            End If
        Next

        CS = gridTarget.Styles.Add(sStyleName)

        ' Tokens are applied in order. LEVEL1 to LEVEL4, NIDAN, unknown tokens and empty tokens
        ' match no branch and set nothing.
        sStyleCat = Split(sStyleName, "_")
        For i = 0 To sStyleCat.Length - 1
            sHead = sStyleCat(i).ToUpper
            ' RED uses the colour held in gcolorWordRed rather than a number in the name.
            If sHead = "RED" Then
                CS.ForeColor = gcolorWordRed
            ElseIf sHead = "NORMAL" OrElse sHead = "" Then
                'すでに設定されていればなにもしない
            ElseIf Left(sStyleCat(i), 3) = "FC:" Then
                ' The text after "FC:" (for "FC:255", the string "255") passes through
                ' ThatsNullNum, and the result is read as an OLE colour.
                c1 = ThatsNullNum(Mid(sStyleCat(i), 4), 0)
                CS.ForeColor = ColorTranslator.FromOle(c1)
            ElseIf Left(sStyleCat(i), 3) = "BC:" Then
                c1 = ThatsNullNum(Mid(sStyleCat(i), 4), 0)
                CS.BackColor = ColorTranslator.FromOle(c1)
            ElseIf Left(sStyleCat(i), 3) = "TA:" Then
                ' Only the two characters after "TA:" are read; they match the codes produced by
                ' SetGridTextAlign.
                Select Case Mid(sStyleCat(i), 4, 2)
                    Case "CB" : e = C1FlexGrid.TextAlignEnum.CenterBottom
                    Case "CC" : e = C1FlexGrid.TextAlignEnum.CenterCenter
                    Case "CT" : e = C1FlexGrid.TextAlignEnum.CenterTop
                    Case "GB" : e = C1FlexGrid.TextAlignEnum.GeneralBottom
                    Case "GC" : e = C1FlexGrid.TextAlignEnum.GeneralCenter
                    Case "GT" : e = C1FlexGrid.TextAlignEnum.GeneralTop
                    Case "LB" : e = C1FlexGrid.TextAlignEnum.LeftBottom
                    Case "LC" : e = C1FlexGrid.TextAlignEnum.LeftCenter
                    Case "LT" : e = C1FlexGrid.TextAlignEnum.LeftTop
                    Case "RB" : e = C1FlexGrid.TextAlignEnum.RightBottom
                    Case "RC" : e = C1FlexGrid.TextAlignEnum.RightCenter
                    Case "RT" : e = C1FlexGrid.TextAlignEnum.RightTop
                    ' Unknown codes leave TextAlign unset through the -1 marker.
                    Case Else : e = -1
                End Select
                If e > -1 Then
                    CS.TextAlign = e
                End If
            ElseIf Left(sStyleCat(i), 5) = "TYPE:" Then
                ' Up to 100 characters after "TYPE:" are read as the type name.
                sType = Mid(sStyleCat(i), 6, 100)

                Select Case sType.ToUpper
                    Case "DECIMAL"
                        CS.DataType = Type.GetType("System.Decimal")
                    Case "DECIMALCOMMA"
                        CS.DataType = Type.GetType("System.Decimal")
                        ' For example, 1234567 shows as 1,234,567, and the integer pattern rounds
                        ' away decimals in the display.
                        CS.Format = "#,##0"
                End Select
            End If

        Next
        Return CS
    End Function
    '//**********************************************************************
    '//関 数 名  : SortStyleName
    '//機能概要  : スタイル名の並び順を整える
    '//**********************************************************************
    Private Function SortStyleName(sStyleName As String, bNormal As Boolean) As String
        ' Puts a style name in canonical form: it keeps the first token of each group, in the
        ' order given, and then lists the kept tokens in a fixed head order.
        Dim sWork() As String
        Dim sHead As String = ""
        Dim sRet As String = ""
        Dim nOrder As Integer
        ' One flag per group: 0 for LEVEL1 to LEVEL4, NIDAN and BC:; 1 for RED and FC:; 2 for TA:;
        ' 3 for TYPE:. A set flag means that group is already taken.
        Dim bp(3) As Boolean

        sWork = Split(sStyleName, "_")

        bp(0) = False
        bp(1) = False
        bp(2) = False
        bp(3) = False
        ' For a NORMAL_ request, groups 0 and 1 start as taken, so those tokens are dropped even
        ' from the request itself.
        If bNormal = True Then
            bp(0) = True
            bp(1) = True
        End If

        Dim i As Integer
        Dim j As Integer
        ' First pass: each token is tested against the heads in turn, and tokens that match no
        ' head are dropped.
        For i = 0 To sWork.Length - 1
            For j = 0 To 100
                Select Case j
                    Case 0
                        sHead = "LEVEL1"
                        nOrder = 0
                    Case 1
                        sHead = "LEVEL2"
                        nOrder = 0
                    Case 2
                        sHead = "LEVEL3"
                        nOrder = 0
                    Case 3
                        sHead = "LEVEL4"
                        nOrder = 0
                    Case 4
                        sHead = "NIDAN"
                        nOrder = 0
                    Case 5
                        sHead = "BC:"
                        nOrder = 0
                    Case 6
                        sHead = "RED"
                        nOrder = 1
                    Case 7
                        sHead = "FC:"
                        nOrder = 1
                    Case 8
                        sHead = "TA:"
                        nOrder = 2
                    Case 9
                        sHead = "TYPE:"
                        nOrder = 3
                    Case Else
                        Exit For
                End Select
                ' A taken group skips only this head; later heads are still tried for the same
                ' token.
                If bp(nOrder) = True Then Continue For
                ' An exact match stores the head itself; a prefix match stores the whole token
                ' uppercased, such as "FC:255".
                If sWork(i).ToUpper = sHead Then
                    sRet += "_" & sHead
                    bp(nOrder) = True
                    Exit For
                ElseIf Left(sWork(i).ToUpper, sHead.Length) = sHead Then
                    sRet += "_" & sWork(i).ToUpper
                    bp(nOrder) = True
                    Exit For
                End If
            Next
        Next
        ' Second pass: the kept tokens are emitted in head order. For example,
        ' "_FC:255_BC:16777215" becomes "BC:16777215_FC:255", so the same combination always
        ' produces the same name.
        sWork = Split(sRet, "_")
        sRet = ""
        For j = 0 To 100
            Select Case j
                Case 0
                    sHead = "LEVEL1"
                Case 1
                    sHead = "LEVEL2"
                Case 2
                    sHead = "LEVEL3"
                Case 3
                    sHead = "LEVEL4"
                Case 4
                    sHead = "NIDAN"
                Case 5
                    sHead = "BC:"
                Case 6
                    sHead = "RED"
                Case 7
                    sHead = "FC:"
                Case 8
                    sHead = "TA:"
                Case 9
                    sHead = "TYPE:"
                Case Else
                    Exit For
            End Select
            For i = 0 To sWork.Length - 1
                If sWork(i).ToUpper = sHead Then
                    sRet += sWork(i) + "_"
                    Exit For
                ElseIf sWork(i).Length > sHead.Length Then
                    If Left(sWork(i).ToUpper, sHead.Length) = sHead Then
                        sRet += sWork(i).ToUpper + "_"
                        Exit For
                    End If
                End If
            Next
        Next
        If sRet.Length > 0 Then
            ' Removes the trailing underscore. An input without any known token returns "".
            sRet = sRet.Substring(0, sRet.Length - 1)
        End If
        Return sRet
    End Function

    '//**********************************************************************
    '//関 数 名  : GetStyleName
    '//機能概要  : スタイル名を取得する
    '//**********************************************************************
    Private Function GetStyleName(ByVal sStyleName As String, ByVal cs As C1FlexGrid.CellStyle, ByRef grid As C1FlexGrid.C1FlexGrid) As String
        ' Gives the name of the cell's current style for merging, or "" when the cell has none.
        If cs Is Nothing Then
            Return ""
        Else
            Return cs.Name
        End If
    End Function

    '//**********************************************************************
    '//関 数 名  : ClearGridStyleToken
    '//機能概要  : セルのスタイル名から指定した項目を除いたスタイルに移す
    '//            （名前に項目がなければ、その要素だけを消す）
    '//**********************************************************************
    Private Sub ClearGridStyleToken(ByVal grid As C1FlexGrid.C1FlexGrid, ByVal CR As C1FlexGrid.CellRange, ByVal eElement As C1FlexGrid.StyleElementFlags, ByVal ParamArray sHeads() As String)
        ' Removes the given heads from the cell's style name and moves the cell to the style the
        ' remaining name describes. Heads are compared in uppercase; a head ending in ":" also
        ' removes any token that starts with it.
        Dim sName As String = ""
        Dim bDrop As Boolean
        For Each sToken As String In Split(CR.Style.Name, "_")
            ' Empty tokens, such as those from a leading or doubled underscore, are always
            ' dropped.
            bDrop = (sToken = "")
            For Each sHead As String In sHeads
                If sToken.ToUpper = sHead OrElse (sHead.EndsWith(":") AndAlso sToken.ToUpper.StartsWith(sHead)) Then bDrop = True
            Next
            If Not bDrop Then sName += "_" & sToken
        Next
        If sName.Length > 0 Then sName = sName.Substring(1)
        ' The name is unchanged only when nothing was dropped. The element is then cleared on the
        ' current style object itself, which other cells given the same named style by
        ' SetGridStyle also use.
        If sName = CR.Style.Name Then
            CR.Style.Clear(eElement)
        ElseIf sName = "" Then
            ' Nothing is left of the name, for example "FC:255" cleared of FC:, so the cell loses
            ' its style entirely.
            CR.Style = Nothing
        Else
            ' The shorter name is reused when it is already registered and is built otherwise. Its
            ' spelling is not re-sorted, because removing tokens keeps the canonical order.
            If grid.Styles(sName) Is Nothing Then MakeGridStyle(grid, sName)
            CR.Style = grid.Styles(sName)
        End If
    End Sub

End Module
