' Shows the E-START notes dialog and holds a shared check that decides whether installation should
' be offered. InstallCheck returns True only when the OS product name in the registry starts with
' "Windows 7" or "Windows 10" and neither of two CLSID keys exists under ClassesRoot. On Load the
' notes text is filled in from resources, and on Shown its selection is cleared.
Imports Microsoft.Win32

Public Class dlgInstEStart

    '============================
    '=== E-STARTがインストール可能かどうかチェック
    Public Shared Function InstallCheck() As Boolean
        '   OSがWindows 7または10であることを確認
        Dim subKey As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
        Dim keyValue As String = ""
        Dim canOs As Boolean = False
        Dim canInEStart As Boolean = False
        ' Any registry failure leaves keyValue empty, so the OS test fails and False is returned.
        Try
            Dim regkey As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey(subKey, False)
            keyValue = regkey.GetValue("ProductName").ToString()
            regkey.Close()
        Catch ex As Exception
        End Try
        ' IndexOf = 0 means the name starts with the text. For example, "Windows 10 Pro" matches,
        ' but "Microsoft Windows 7" would not.
        If keyValue.IndexOf("Windows 7") = 0 Then
            canOs = True
        ElseIf keyValue.IndexOf("Windows 10") = 0 Then
            canOs = True
        End If
        If canOs = False Then
            Return False
        End If
        subKey = "CLSID\{B83FC273-3522-4CC6-92EC-75CC86678DA4}"
        Dim regKeyName As String = "InstallRoot"
        Dim installDir As String = ""
        Dim isInstalled As Boolean = False
        ' A missing key makes OpenSubKey return Nothing, so GetValue throws and isInstalled stays
        ' False. An existing key sets isInstalled even when InstallRoot is absent.
        Try
            Dim regkey As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.ClassesRoot.OpenSubKey( _
                    subKey)
            installDir = CType(regkey.GetValue(regKeyName), String)
            isInstalled = True
            regkey.Close()
        Catch ex As Exception
        End Try
        subKey = "CLSID\{2ACECADE-0BC7-4c6f-95CF-A221CC161B52}"
        Try
            Dim regkey As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.ClassesRoot.OpenSubKey( _
                    subKey)
            installDir = CType(regkey.GetValue(regKeyName), String)
            isInstalled = True
            regkey.Close()
        Catch ex As Exception
        End Try
        ' Either key being present means the product is already installed, so installation is not
        ' offered.
        If isInstalled Then
            Return False
        End If
        Return True
    End Function

    Private Sub dlgInstEStart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtNote.Text = My.Resources.E_START_note
    End Sub

    Private Sub dlgInstEStart_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Leaves the caret at the start with nothing selected once the form is visible.
        txtNote.Select(0, 0)
    End Sub
End Class
