Module LicenseServer
    Function Main(args As String()) As Integer
        Return 0
    End Function
End Module
