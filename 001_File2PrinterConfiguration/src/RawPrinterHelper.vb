Imports System.Runtime.InteropServices

''' <summary>
''' Sends text unchanged, as one raw print job, to a named printer: through the Windows spooler
''' (winspool.drv) on Windows, through CUPS elsewhere. A failure throws with the spooler's reason.
''' </summary>
Public Class RawPrinterHelper

    ''' <summary>
    ''' Sequential Unicode layout matches DOC_INFO_1W: the three strings in this order, marshalled
    ''' as wide-string pointers. Passed ByVal as a class, a pointer to it reaches StartDocPrinterW.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Class DOCINFO
        Public pDocName As String
        Public pOutputFile As String
        Public pDataType As String
    End Class

    ''' <summary>
    ''' Declare statements imply SetLastError, so a Win32Exception created right after a failed call
    ''' carries that call's error code.
    ''' </summary>
    Private Declare Unicode Function OpenPrinter Lib "winspool.drv" Alias "OpenPrinterW" (ByVal printer As String, ByRef hPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    Private Declare Unicode Function StartDocPrinter Lib "winspool.drv" Alias "StartDocPrinterW" (ByVal hPrinter As IntPtr, ByVal level As Integer, <[In]()> ByVal di As DOCINFO) As Integer
    Private Declare Function StartPagePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Boolean
    Private Declare Function WritePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr, ByVal bytes As Byte(), ByVal count As Integer, ByRef written As Integer) As Boolean
    Private Declare Function EndPagePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Boolean
    Private Declare Function EndDocPrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Boolean
    Private Declare Function ClosePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Boolean

    ''' <summary>
    ''' IntPtr.Zero as http selects the default CUPS server connection, and the length parameter
    ''' below is an IntPtr to match size_t.
    ''' </summary>
    Private Declare Ansi Function cupsCreateJob Lib "libcups.so.2" (ByVal http As IntPtr, ByVal name As String, ByVal title As String, ByVal numOptions As Integer, ByVal options As IntPtr) As Integer
    Private Declare Ansi Function cupsStartDocument Lib "libcups.so.2" (ByVal http As IntPtr, ByVal name As String, ByVal jobId As Integer, ByVal docName As String, ByVal format As String, ByVal last As Integer) As Integer
    Private Declare Function cupsWriteRequestData Lib "libcups.so.2" (ByVal http As IntPtr, ByVal buffer As Byte(), ByVal length As IntPtr) As Integer
    Private Declare Ansi Function cupsFinishDocument Lib "libcups.so.2" (ByVal http As IntPtr, ByVal name As String) As Integer
    Private Declare Function cupsLastErrorString Lib "libcups.so.2" () As IntPtr

    Public Shared Sub SendStringToPrinter(ByVal printerName As String, ByVal text As String)
        ' Encoding.Default decides the bytes: the system ANSI code page on .NET Framework, UTF-8
        ' on .NET Core and later.
        Dim bytes As Byte() = System.Text.Encoding.Default.GetBytes(text)
        Const docName As String = "File2Printer - Configuration"

        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Dim hPrinter As IntPtr
            If Not OpenPrinter(printerName, hPrinter, IntPtr.Zero) Then Throw New ComponentModel.Win32Exception()
            Try
                Dim written As Integer
                ' Level 1 selects the DOCINFO layout. The RAW data type passes the bytes to the
                ' printer without rendering, and a Nothing pOutputFile sends them to the printer
                ' rather than to a file. A return of 0 is failure.
                If StartDocPrinter(hPrinter, 1, New DOCINFO With {.pDocName = docName, .pDataType = "RAW"}) = 0 Then Throw New ComponentModel.Win32Exception()
                StartPagePrinter(hPrinter)
                ' The write result is kept and checked only after the page and document are ended,
                ' so the job is closed before any throw. A short write, such as 80 of 100 bytes,
                ' also counts as failure.
                Dim ok As Boolean = WritePrinter(hPrinter, bytes, bytes.Length, written)
                EndPagePrinter(hPrinter)
                EndDocPrinter(hPrinter)
                If Not ok OrElse written <> bytes.Length Then Throw New ComponentModel.Win32Exception()
            Finally
                ' Runs on every path once OpenPrinter has succeeded.
                ClosePrinter(hPrinter)
            End Try
        Else
            ' 100 = HTTP "continue", an IPP status below 0x400 is a success.
            Dim job As Integer = cupsCreateJob(IntPtr.Zero, printerName, docName, 0, IntPtr.Zero)
            ' OrElse stops at the first failed step, so no later CUPS call follows a failure. The
            ' raw format skips CUPS filtering, and last = 1 makes this the job's only document.
            If job = 0 OrElse cupsStartDocument(IntPtr.Zero, printerName, job, docName, "application/vnd.cups-raw", 1) <> 100 OrElse
               cupsWriteRequestData(IntPtr.Zero, bytes, New IntPtr(bytes.Length)) <> 100 OrElse
               cupsFinishDocument(IntPtr.Zero, printerName) >= &H400 Then
                Throw New Exception(Marshal.PtrToStringAnsi(cupsLastErrorString()))
            End If
        End If
    End Sub
End Class
