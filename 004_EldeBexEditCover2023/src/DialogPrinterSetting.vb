' Lets the user pick the printer used by a C1PreviewPane and edit that printer's driver settings.
' PreviewPane must be assigned before the form loads, because Load, OK and the properties button
' all read and write moPreviewPane.PrinterSettings. Load fills the combo with installed printers
' and selects the pane's current one, and OK copies the chosen name into the pane. The properties
' button applies the chosen name first, opens the driver's own properties dialog through native
' printer calls, and writes any accepted DEVMODE back into the pane's settings.
Imports C1.Win.C1Preview
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports LpHandleDao

Public Class DialogPrinterSetting
    ' --------------------------------------
    ' プリントページの設定
    ' --------------------------------------
    ' PreviewPaneに対するインスタンスを生成する
    ' --------------------------------------
    '      トレインイベントが無くなったため
    ' --------------------------------------
    Private moPreviewPane As C1PreviewPane
    ''' <summary>
    ''' The form changes the PrinterSettings of this pane directly, so every change lands on the
    ''' caller's pane.
    ''' </summary>
    Friend WriteOnly Property PreviewPane() As C1PreviewPane
        Set(ByVal value As C1PreviewPane)
            moPreviewPane = value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' ------------------------------------------
        ' プリントボタンのダイアログボックスのOK処理
        ' ・指定したプリンターに変更する
        ' -----------------------------------------
        If moPreviewPane.PrinterSettings.PrinterName <> ComboBox1.Text Then
            moPreviewPane.PrinterSettings.PrinterName = ComboBox1.Text
        End If

        ' ------------------------------------------------------
        ' 印刷プレビューを呼び出した画面を更新するのを
        ' C1PreviewPaneのトレインイベントから、
        ' デフォルトプリンターの印刷用紙を更新することに変更した
        '   20078.08.29
        ' ------------------------------------------------------

        ' 新しいプリンターに更新する
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' ----------------------------
        ' キャンセル
        ' ----------------------------
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    Private Sub DialogPrinterSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' --------------------------------
        ' 画面表示
        ' --------------------------------

        ' Help対応
        hlp.HelpNamespace = gsAppPath & "Help\EditCover.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.ePrinterSetting).ToString)

        ' コンボボックス内の値をすべてClear
        ComboBox1.Items.Clear()

        ' Inserting each name at index 0 lists the printers in reverse of their enumeration order.
        For Each strPrinterName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            ' アイテムを追加
            ComboBox1.Items.Insert(0, strPrinterName)
        Next

        ' ------------------------------------------------------
        ' PreviewPaneにコピー先としてにセットされているプリンタ名を表示
        ComboBox1.Text = moPreviewPane.PrinterSettings.PrinterName
        ' ------------------------------------------------------
    End Sub


    Private Sub cmdProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProperty.Click
        ' --------------------------------
        ' プリンターのプロパティ画面を
        ' ダイアログ表示する
        ' --------------------------------
        Dim sPrinterName As String

        ' プリンター名をここで記録する
        sPrinterName = moPreviewPane.PrinterSettings.PrinterName

        ' The selection is applied before the dialog opens, because ShowPrinterProperty opens
        ' whichever printer the pane currently names.
        If moPreviewPane.PrinterSettings.PrinterName <> ComboBox1.Text Then
            moPreviewPane.PrinterSettings.PrinterName = ComboBox1.Text
        End If

        Dim lRes As Boolean = ShowPrinterProperty()
        ' False means the printer could not be opened, so the name recorded before the change is
        ' put back.
        If lRes = False Then
            If moPreviewPane.PrinterSettings.PrinterName <> sPrinterName Then
                ' 失敗したら、元に戻す
                moPreviewPane.PrinterSettings.PrinterName = sPrinterName
            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns False only when the printer cannot be opened. Otherwise it returns True whether the
    ''' user accepted or cancelled the driver dialog, and the pane's settings change only on
    ''' acceptance.
    ''' </summary>
    Private Function ShowPrinterProperty() As Boolean
        ' プリンタの設定をダイアログ表示する
        Dim hPrinter As IntPtr = IntPtr.Zero
        Dim hDevMode As IntPtr = IntPtr.Zero
        Dim DevModeIn As IntPtr = IntPtr.Zero
        Dim nRetCode As Integer
        Dim size As Integer

        ' プリンタを開く
        nRetCode = ClassHandleNativeMethodsPrinter.OpenPrinter(moPreviewPane.PrinterSettings.PrinterName, hPrinter, IntPtr.Zero)

        ' 失敗
        If nRetCode = 0 OrElse hPrinter = IntPtr.Zero Then
            Return False
        End If

        Try
            ' DEVMODEのサイズを取得する
            size = ClassHandleNativeMethodsPrinter.DocumentProperties(IntPtr.Zero, hPrinter, moPreviewPane.PrinterSettings.PrinterName, IntPtr.Zero, IntPtr.Zero, 0)

            ' DEVMODEを取得する
            hDevMode = moPreviewPane.PrinterSettings.GetHdevmode(moPreviewPane.PrinterSettings.DefaultPageSettings)

            ' GlobalLockでロックしてポインタを取得
            DevModeIn = ClassHandleNativeMethodsPrinter.GlobalLock(hDevMode)

            ' DEVMODEを入れるメモリを確保
            Dim pDevMode As IntPtr = Marshal.AllocHGlobal(size)

            Try
                ' プロパティダイアログを表示する
                nRetCode = ClassHandleNativeMethodsPrinter.DocumentProperties(Me.Handle, hPrinter, moPreviewPane.PrinterSettings.PrinterName, _
                    pDevMode, DevModeIn, 14)
                ' Mode 14 combines DM_IN_BUFFER, DM_IN_PROMPT and DM_OUT_BUFFER, so the dialog
                ' starts from DevModeIn, is owned by this form and writes its result into
                ' pDevMode. A return of 1 means the user pressed OK.
                If nRetCode = 1 Then
                    '設定が変更されたときは変更を書き戻す
                    moPreviewPane.PrinterSettings.SetHdevmode(pDevMode)

                    'DefaultPageSettingsにも設定する(自動切替によってPreviewPaneからPrinterSettingsに設定される)
                    moPreviewPane.PrinterSettings.DefaultPageSettings.SetHdevmode(pDevMode)
                End If
                Return True
            Finally
                ' DEVMODEのメモリを解放
                ClassHandleNativeMethodsPrinter.GlobalUnlock(hDevMode)
                ' The handle is unlocked before GlobalFree. The AllocHGlobal buffer is released
                ' separately with FreeHGlobal, which matches the way it was allocated.
                ClassHandleNativeMethodsPrinter.GlobalFree(hDevMode)
                Marshal.FreeHGlobal(pDevMode)
            End Try
        Finally
            ' プリンタを閉じる
            ClassHandleNativeMethodsPrinter.ClosePrinter(hPrinter)
        End Try

    End Function

End Class
