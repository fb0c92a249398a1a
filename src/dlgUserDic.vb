Public Class dlgUserDic
    Inherits Form
    Public Shared Sub LoadDictionary()
    End Sub
    Public Shared Function ReplaceText(value As String) As String
        Return value
    End Function
End Class
