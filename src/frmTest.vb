Imports Microsoft.Win32

Public Class frmTest
    ''' <summary>
    ''' Runs OperateExcel on the typed text with no mode flags set, so no lowercase or space-removal
    ''' option applies, and shows the returned string in the result label.
    ''' </summary>
    Private Sub btnOprXls_Click(sender As Object, e As EventArgs) Handles btnOprXls.Click
        Dim sltFlag As mduExcel.eMODE_FLAG = mduExcel.eMODE_FLAG.None
        lblResult.Text = mduExcel.OperateExcel(txtInpStr.Text, sltFlag)
    End Sub

    Private Sub txtInpStr_DoubleClick(sender As Object, e As EventArgs) Handles txtInpStr.DoubleClick
        ' Double-clicking the box puts its whole text on the clipboard.
        Clipboard.SetDataObject(txtInpStr.Text)
    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        ' Any exception while creating or showing the dialog is logged and swallowed, so the form
        ' stays open.
        Try
            Using dlg As New dlgRecogPara
                dlg.TransferLic2 = False
                dlg.ShowDialog()
            End Using
        Catch ex As Exception
            mduLog.WriteErr("exception btnSettings_Click: {0}", ex.Message, Nothing, Nothing)
        End Try
    End Sub
    Private Sub btnDic_Click(sender As Object, e As EventArgs) Handles btnDic.Click
        Using dlg As New dlgUserDic
            dlg.ShowDialog(Me)
        End Using
    End Sub

    Private Sub cmbInpStr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbInpStr.SelectedIndexChanged
        ' SelectedItem is an Object and is converted to a string implicitly here.
        txtInpStr.Text = cmbInpStr.SelectedItem
    End Sub
    Private Function IsWebView2Installed() As Boolean
        Dim bRet As Boolean = False
        ' On a 64-bit system the key is read from the WOW6432Node branch, otherwise from the plain
        ' SOFTWARE branch. Either way the "pv" value is shown in a message box and True is
        ' returned. When the key or value is absent, "no runtime" is shown and False is returned.
        If Environment.Is64BitOperatingSystem Then
            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}")
                If regKey Is Nothing OrElse regKey.GetValue("pv") Is Nothing Then
                    MsgBox("no runtime")
                    Return bRet
                Else
                    MsgBox(regKey.GetValue("pv").ToString)
                    bRet = True
                End If
            End Using
        Else
            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}")
                If regKey Is Nothing OrElse regKey.GetValue("pv") Is Nothing Then
                    MsgBox("no runtime")
                    Return bRet
                Else
                    MsgBox(regKey.GetValue("pv").ToString)
                    bRet = True
                End If
            End Using
        End If
        Return bRet
    End Function
    Private Sub btnText_Click(sender As Object, e As EventArgs) Handles btnText.Click

    End Sub
End Class
