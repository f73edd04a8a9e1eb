' Lets the user choose an installed printer for the shared preview pane and optionally edit that
' printer's driver settings. On load the combo box is filled from the installed printer list and
' shows the pane's current printer. OK writes the chosen name back to the pane's PrinterSettings,
' and Cancel clears gsSelectPrinterName. The property button switches the pane to the chosen
' printer and opens the driver's own properties dialog through winspool. It copies the edited
' DEVMODE back into the settings, or restores the old name if the printer cannot be opened.
' goPreviewPane must be assigned before the form loads.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Friend Class dlgPrinterSetting

    Private Declare Auto Function OpenPrinter Lib "winspool.drv" ( _
        ByVal pPrinterName As String, _
        ByRef hPrinter As IntPtr, _
        ByVal pDefault As IntPtr _
        ) As Integer

    Private Declare Function ClosePrinter Lib "winspool.drv" ( _
        ByVal hPrinter As IntPtr _
        ) As Integer

    Private Declare Auto Function DocumentProperties Lib "winspool.drv" Alias "DocumentPropertiesW" ( _
        ByVal hwnd As IntPtr, _
        ByVal hPrinter As IntPtr, _
        ByVal pDeviceName As String, _
        ByVal pDevModeOut As IntPtr, _
        ByVal pDevModeIn As IntPtr, _
        ByVal fMode As Integer _
        ) As Integer

    Private Declare Function GlobalLock Lib "kernel32" ( _
        ByVal hmem As IntPtr _
        ) As IntPtr

    Private Declare Function GlobalFree Lib "kernel32" ( _
        ByVal hmem As IntPtr _
        ) As Integer

    Private Declare Function GlobalUnlock Lib "kernel32" ( _
        ByVal hMem As IntPtr _
        ) As Integer

    ''' <summary>
    ''' Out buffer makes the driver write the result to pDevModeOut, in buffer merges pDevModeIn
    ''' first, and in prompt shows the driver dialog.
    ''' </summary>
    Const DM_OUT_BUFFER As Integer = 2
    Const DM_IN_PROMPT As Integer = 4
    Const DM_IN_BUFFER As Integer = 8

    Friend gsSelectPrinterName As String
    Friend goPrintDoc As PrintDocument
    Friend goPreviewPane As C1.Win.C1Preview.C1PreviewPane

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click

        ' プリンター名を選択するため
        If goPreviewPane.PrinterSettings.PrinterName <> cboPrinter.Text Then
            goPreviewPane.PrinterSettings.PrinterName = cboPrinter.Text
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        gsSelectPrinterName = ""

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub dlgPrinterSetting_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        'インストールされているプリンターを登録
        Me.cboPrinter.Items.Clear()
        For Each vPrinterName As String In PrinterSettings.InstalledPrinters
            ' Inserting each name at index 0 lists printers in reverse of the installed order.
            Me.cboPrinter.Items.Insert(0, vPrinterName)
        Next
        'Default プリンターを設定
        Me.cboPrinter.Text = goPreviewPane.PrinterSettings.PrinterName
    End Sub

    Private Sub cmdProperty_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdProperty.Click

        Dim sOldPrinterName As String = goPreviewPane.PrinterSettings.PrinterName
        ' The name is switched first so the driver dialog opens for the combo box choice; on
        ' success the new name stays on the pane even if this dialog is later cancelled.
        If goPreviewPane.PrinterSettings.PrinterName <> cboPrinter.Text Then
            goPreviewPane.PrinterSettings.PrinterName = cboPrinter.Text
        End If
        Dim bSuccess As Boolean = ShowPrinterProperty()

        If bSuccess = False Then
            ' プロパティページが表示できない場合、以前のプリンターに戻る
            If goPreviewPane.PrinterSettings.PrinterName <> sOldPrinterName Then
                goPreviewPane.PrinterSettings.PrinterName = sOldPrinterName
            End If
        End If
    End Sub

    Private Function ShowPrinterProperty() As Boolean

        Dim pi As Integer
        Dim hPrinter As IntPtr = IntPtr.Zero
        pi = OpenPrinter(goPreviewPane.PrinterSettings.PrinterName, hPrinter, IntPtr.Zero)
        If pi = 0 OrElse hPrinter = IntPtr.Zero Then
            Return False
        Else
            Try
                ' With null buffers and mode 0, the call returns the DEVMODE size in bytes the
                ' driver needs, which sizes ptbuffer.
                Dim i As Integer = DocumentProperties(IntPtr.Zero, hPrinter, goPreviewPane.PrinterSettings.PrinterName, IntPtr.Zero, IntPtr.Zero, 0)

                ' GetHdevmode gives a global handle to a new DEVMODE copy; it is locked for a
                ' pointer and freed here by the caller.
                Dim hDevMode As IntPtr = goPreviewPane.PrinterSettings.GetHdevmode(goPreviewPane.PrinterSettings.DefaultPageSettings)
                Dim pDevMode As IntPtr = GlobalLock(hDevMode)

                Dim ptbuffer As IntPtr = Marshal.AllocHGlobal(i)
                Try
                    pi = DocumentProperties(MyBase.Handle, hPrinter, goPreviewPane.PrinterSettings.PrinterName, ptbuffer, pDevMode, DM_OUT_BUFFER Or DM_IN_BUFFER Or DM_IN_PROMPT)
                    ' 1 means the user confirmed the driver dialog; otherwise the settings are
                    ' left unchanged.
                    If (pi = 1) Then
                        ' 更新されたプリンタ情報
                        goPreviewPane.PrinterSettings.SetHdevmode(ptbuffer)
                        goPreviewPane.PrinterSettings.DefaultPageSettings.SetHdevmode(ptbuffer)
                    End If

                    ' True even when the user cancelled the driver dialog; False only comes from a
                    ' failed OpenPrinter.
                    Return True

                Finally
                    ' Runs on every path, including exceptions, releasing the DEVMODE handle and
                    ' output buffer before the printer handle closes.
                    GlobalUnlock(hDevMode)
                    GlobalFree(hDevMode)
                    Marshal.FreeHGlobal(ptbuffer)
                End Try
            Finally
                ClosePrinter(hPrinter)
            End Try
        End If
    End Function
End Class
