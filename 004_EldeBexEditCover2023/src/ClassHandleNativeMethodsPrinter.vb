' Wraps the Windows spooler and global-memory APIs behind shared functions that swallow
' exceptions. A caller opens a printer handle with OpenPrinter, passes it to DocumentProperties to
' read or edit its DEVMODE settings, and releases it with ClosePrinter. GlobalLock and
' GlobalUnlock bracket direct access to a global memory block before GlobalFree releases it.
Imports System.Runtime.InteropServices

Friend NotInheritable Class ClassHandleNativeMethodsPrinter
    ''' <summary>
    ''' These are fMode flags for DocumentProperties and are combined with Or: DM_IN_BUFFER Or
    ''' DM_OUT_BUFFER gives 8 Or 2 = 10, which merges pDevModeIn into the printer's settings and
    ''' writes the result to pDevModeOut. Adding DM_IN_PROMPT gives 14 and also shows the printer's
    ''' properties dialog.
    ''' </summary>
    Friend Const DM_OUT_BUFFER = 2
    Friend Const DM_IN_PROMPT = 4
    Friend Const DM_IN_BUFFER = 8

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' hPrinter is filled in only when the call succeeds, and a nonzero return means success.
    ''' </summary>
    Friend Shared Function OpenPrinter(ByVal pPrinterName As String, ByRef hPrinter As IntPtr,
        ByVal pDefault As IntPtr) As Integer
        Try
            Return NativeMethods.OpenPrinter(pPrinterName, hPrinter, pDefault)
            ' error handling
        Catch ex As Exception
            ' The exception is discarded and execution falls off the end of the function, so it
            ' returns 0, the same value the native call uses for failure.
            Err.Clear()
        End Try
    End Function

    Friend Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Integer
        Try
            Return NativeMethods.ClosePrinter(hPrinter)
            ' error handling
        Catch ex As Exception
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' With fMode 0, the native call returns the DEVMODE size in bytes that the pDevModeOut buffer
    ''' must have.
    ''' </summary>
    Friend Shared Function DocumentProperties(ByVal hwnd As IntPtr, ByVal hPrinter As IntPtr,
        <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String, ByVal pDevModeOut As IntPtr, ByVal pDevModeIn As IntPtr,
        ByVal fMode As Integer) As Integer
        Try
            Return NativeMethods.DocumentProperties(hwnd, hPrinter, pDeviceName, pDevModeOut, pDevModeIn,
                fMode)
            ' error handling
        Catch ex As Exception
            Err.Clear()
        End Try
    End Function

    Friend Shared Function GlobalLock(ByVal hmem As IntPtr) As IntPtr
        Try
            Return NativeMethods.GlobalLock(hmem)
            ' error handling
        Catch ex As Exception
            ' The fall-through here returns IntPtr.Zero, which matches GlobalLock's own failure
            ' result.
            Err.Clear()
        End Try
    End Function

    Friend Shared Function GlobalFree(ByVal hmem As IntPtr) As Integer
        Try
            Return NativeMethods.GlobalFree(hmem)
            ' error handling
        Catch ex As Exception
            Err.Clear()
        End Try
    End Function

    Friend Shared Function GlobalUnlock(ByVal hMem As IntPtr) As Integer
        Try
            Return NativeMethods.GlobalUnlock(hMem)
            ' error handling
        Catch ex As Exception
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' SetLastError:=True lets a caller read Marshal.GetLastWin32Error right after a wrapper
    ''' returns.
    ''' </summary>
    Private Class NativeMethods
        <DllImport("winspool.drv", EntryPoint:="OpenPrinter", CharSet:=CharSet.Auto,
            SetLastError:=True)>
        Friend Shared Function OpenPrinter(<MarshalAs(UnmanagedType.LPTStr)> ByVal pPrinterName As String, ByRef hPrinter As IntPtr,
                ByVal pDefault As IntPtr) As Integer

        End Function

        <DllImport("winspool.drv", EntryPoint:="ClosePrinter", SetLastError:=True)>
        Friend Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Integer

        End Function

        ''' <summary>
        ''' EntryPoint names the Unicode export directly instead of relying on CharSet resolution.
        ''' </summary>
        <DllImport("winspool.drv", EntryPoint:="DocumentPropertiesW", SetLastError:=True)>
        Friend Shared Function DocumentProperties(ByVal hwnd As IntPtr, ByVal hPrinter As IntPtr,
                <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String, ByVal pDevModeOut As IntPtr, ByVal pDevModeIn As IntPtr,
                ByVal fMode As Integer) As Integer

        End Function

        <DllImport("kernel32", EntryPoint:="GlobalLock", SetLastError:=True)>
        Friend Shared Function GlobalLock(ByVal hmem As IntPtr) As IntPtr

        End Function

        <DllImport("kernel32", EntryPoint:="GlobalFree", SetLastError:=True)>
        Friend Shared Function GlobalFree(ByVal hmem As IntPtr) As Integer

        End Function

        ''' <summary>
        ''' The native call returns nonzero while lock references remain and zero once the block is
        ''' fully unlocked.
        ''' </summary>
        <DllImport("kernel32", EntryPoint:="GlobalUnlock", SetLastError:=True)>
        Friend Shared Function GlobalUnlock(ByVal hMem As IntPtr) As Integer

        End Function

        Friend Sub New()
        End Sub
    End Class
End Class
