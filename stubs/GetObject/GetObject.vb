' Stand-in for Visual Basic's GetObject, compiled into the Mono build only (see WelroVik.vbproj).
' Windows hands back the running Excel through COM; Mono has no COM, so an Excel is "running"
' while the stand-in workbook named by WELROVIK_EXCEL_BOOK exists (stubs/Excel). Otherwise it
' fails as Windows does when no Excel runs.
Module GetObjectStandIn
    Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        Dim book As String = Environment.GetEnvironmentVariable("WELROVIK_EXCEL_BOOK")
        If [Class] = "Excel.Application" AndAlso Not String.IsNullOrEmpty(book) AndAlso IO.File.Exists(book) Then
            Return CreateObject([Class])
        End If
        Throw New Runtime.InteropServices.COMException("Cannot create ActiveX component.", &H800A01AD)
    End Function
End Module
