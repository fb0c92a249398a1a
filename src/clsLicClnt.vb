Public Class clsLicClnt
    Public Shared stsChanged As degStatusEvent
    Public Shared Sub OnLoadMain(frm As frmMain)
    End Sub
    Public Shared Sub NotifyStatus(sts As eStatus)
    End Sub
    Public Shared Sub GetNotice()
    End Sub
    Public Shared Async Function CheckRegisterd(owner As Form) As Task(Of Boolean)
        Return False
    End Function
    Public Shared Async Function BuyRequest(owner As Form) As Task(Of Boolean)
        Return False
    End Function
    Public Shared Async Function RegImportedLicense() As Task(Of Boolean)
        Return False
    End Function
    Public Shared Async Function DownloadLicense() As Task(Of Boolean)
        Return False
    End Function
    Public Shared Function CreateFurikomiMsg() As String
        Return ""
    End Function
End Class
