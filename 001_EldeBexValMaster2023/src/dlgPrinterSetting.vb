' Lists the installed printers, lets the user choose one and applies the choice to the
' PrinterSettings of the preview pane held in goPreviewPane. The caller must assign goPreviewPane
' before the form loads, because the Load handler, the OK button and the Property button all read
' and write its PrinterSettings. The Property button switches the pane to the selected printer,
' opens that printer's own settings sheet through winspool's OpenPrinter and DocumentProperties,
' and copies the DEVMODE the user confirms back into the pane's settings.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Friend Class dlgPrinterSetting
    Inherits System.Windows.Forms.Form
    '=========================================================
    '= 機能：プリンタード･ライバの設定を行う
    '=========================================================

    Const DM_OUT_BUFFER As Short = 2
    Const DM_IN_PROMPT As Short = 4
    Const DM_IN_BUFFER As Short = 8

    '選択されたプリンタ名
    Friend gsSelectPrinterName As String
    Friend goPrintDoc As PrintDocument
    ''' <summary>
    ''' The Load, cmdOK and cmdProperty handlers all dereference goPreviewPane, so it must be set
    ''' before the dialog is shown.
    ''' </summary>
    Friend goPreviewPane As C1.Win.C1Preview.C1PreviewPane

    Private Declare Auto Function OpenPrinter Lib "winspool.drv" (
            ByVal pPrinterName As String,
            ByRef hPrinter As IntPtr,
            ByVal pDefault As IntPtr) As Integer

    Private Declare Function ClosePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Integer

    Private Declare Function DocumentProperties Lib "winspool.drv" Alias "DocumentPropertiesW" (
            ByVal hwnd As IntPtr,
            ByVal hPrinter As IntPtr,
            <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String,
            ByVal pDevModeOut As IntPtr,
            ByVal pDevModeIn As IntPtr,
            ByVal fMode As Integer) As Integer

    Private Declare Function GlobalLock Lib "kernel32" Alias "GlobalLock" (
            ByVal hmem As IntPtr) As IntPtr

    Private Declare Function GlobalFree Lib "kernel32" Alias "GlobalFree" (
            ByVal hmem As IntPtr) As Integer

    Private Declare Function GlobalUnlock Lib "kernel32" Alias "GlobalUnlock" (
            ByVal hMem As IntPtr) As Integer

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The chosen printer is written to the pane only when it differs from the current name.
        If goPreviewPane.PrinterSettings.PrinterName <> ComboBox1.Text _
        Then : goPreviewPane.PrinterSettings.PrinterName = ComboBox1.Text : End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' On cancel the printer name is cleared, and no other handler in this dialog sets this
        ' field.
        gsSelectPrinterName = ""

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub dlgPrinterSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim buf As String

        Me.ComboBox1.Items.Clear()
        For Each buf In PrinterSettings.InstalledPrinters
            ' Because each printer is inserted at index 0, the list ends up in reverse enumeration
            ' order.
            Me.ComboBox1.Items.Insert(0, buf)
        Next
        ' This preselects the pane's current printer in the list.
        Me.ComboBox1.Text = goPreviewPane.PrinterSettings.PrinterName
    End Sub

    Private Sub cmdProperty_Click(sender As Object, e As EventArgs) Handles cmdProperty.Click
        Dim lsPrinterName As String
        Dim lbRet As Boolean

        ' The current name is kept so it can be put back if the properties sheet cannot be opened.
        lsPrinterName = goPreviewPane.PrinterSettings.PrinterName
        If goPreviewPane.PrinterSettings.PrinterName <> ComboBox1.Text _
        Then : goPreviewPane.PrinterSettings.PrinterName = ComboBox1.Text : End If

        lbRet = ShowPrinterProperty()
        ' The result is False only when OpenPrinter fails, so cancelling the sheet still leaves
        ' the newly chosen printer assigned.
        If lbRet = False Then
            If lsPrinterName <> ComboBox1.Text _
            Then : goPreviewPane.PrinterSettings.PrinterName = lsPrinterName : End If
        End If
    End Sub

    Private Function ShowPrinterProperty() As Boolean
        Dim iRet As Integer
        Dim hPrinter As IntPtr

        hPrinter = IntPtr.Zero

        ' open the printer
        iRet = OpenPrinter(goPreviewPane.PrinterSettings.PrinterName, hPrinter, IntPtr.Zero)
        If iRet = 0 OrElse hPrinter = IntPtr.Zero Then
            Return False
        End If
        Try
            ' With null buffers and fMode 0, the call returns the size in bytes of the full
            ' DEVMODE, which sizes the output buffer allocated below.
            Dim sizeNeeded As Integer = DocumentProperties(IntPtr.Zero, hPrinter, goPreviewPane.PrinterSettings.PrinterName, IntPtr.Zero, IntPtr.Zero, 0)

            ' The DEVMODE handle from GetHdevmode is locked so it can serve as the input DEVMODE,
            ' and the inner Finally unlocks and frees it.
            Dim pHdevmode As IntPtr = goPreviewPane.PrinterSettings.GetHdevmode(goPreviewPane.PrinterSettings.DefaultPageSettings)
            Dim pDevMode As IntPtr = GlobalLock(pHdevmode)
            Dim pNewDevMode As IntPtr = Marshal.AllocHGlobal(sizeNeeded)
            Try
                ' The flags DM_OUT_BUFFER, DM_IN_PROMPT and DM_IN_BUFFER (2 Or 4 Or 8): show the
                ' driver's sheet seeded from pDevMode and write the result to pNewDevMode. A
                ' return of 1 means the user pressed OK.
                iRet = DocumentProperties(Me.Handle, hPrinter, goPreviewPane.PrinterSettings.PrinterName, pNewDevMode, pDevMode, (DM_OUT_BUFFER Or DM_IN_PROMPT Or DM_IN_BUFFER))
                If iRet = 1 Then
                    ' The confirmed DEVMODE goes to both the printer settings and the default page
                    ' settings, so paper and orientation choices reach both.
                    goPreviewPane.PrinterSettings.SetHdevmode(pNewDevMode)
                    goPreviewPane.PrinterSettings.DefaultPageSettings.SetHdevmode(pNewDevMode)
                End If
                Return True
            Finally
                ' This cleanup runs on every path, including after SetHdevmode has read
                ' pNewDevMode.
                GlobalUnlock(pHdevmode)
                GlobalFree(pHdevmode)
                Marshal.FreeHGlobal(pNewDevMode)
            End Try
        Finally
            ' Once OpenPrinter has succeeded, the outer Finally closes the handle even if an
            ' exception is thrown.
            ClosePrinter(hPrinter)
        End Try
    End Function
End Class
