''' <summary>
''' A modal message dialog: ShowMsg fills in the prompt and message, optionally shows the don't-show
''' button, disposes the form, and returns its DialogResult.
''' </summary>
Public Class dlgMsgBox

    Public Shared Function ShowMsg(sTitle As String, sMsg As String, Optional notShow As Boolean = False) As DialogResult
        Dim dlgRc As DialogResult = DialogResult.Cancel
        Using objF As New dlgMsgBox
            If notShow Then
                objF.btnDontShow.Visible = True
            End If
            objF.lblPrompt.Text = sTitle
            objF.txtMsg.Text = sMsg
            dlgRc = objF.ShowDialog()
        End Using
        Return dlgRc
    End Function
End Class
