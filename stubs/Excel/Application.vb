Imports System.Runtime.InteropServices
<ComVisible(True), ProgId("Excel.Application")>
Public Class Application
    Public ReadOnly Property Name As String = "stand-in"
End Class
