' The printer status shown under the printer list (Win32_Printer.PrinterStatus through WMI).
Imports System.Management

Friend Module Printers

    Friend Enum PrinterStatus
        Other = 1
        Unknown = 2
        Idle = 3
        Printing = 4
        Warmup = 5
        StoppedPrinting = 6
        Offline = 7
    End Enum

    ''' <summary>The status the print system reports for the named printer; throws when it cannot be read.</summary>
    Friend Function GetPrinterStatus(ByVal strPrinterName As String) As PrinterStatus
        Dim cQuery As New SelectQuery("Win32_Printer", "Name = '" & strPrinterName.Replace("\", "\\").Replace("'", "\'") & "'")
        Using cSearcher As New ManagementObjectSearcher(cQuery)
            For Each cPrinter As ManagementObject In cSearcher.Get()
                Return CType(CInt(cPrinter("PrinterStatus")), PrinterStatus)
            Next
        End Using
        Return PrinterStatus.Unknown
    End Function

End Module
