' Shows the license text and returns OK only if the agree box, enabled by scrolling near the end,
' is ticked.
Option Strict On

Public Class dlgLicAgree

    Private Sub dlgLicAgree_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        chkAgree.Enabled = False
        txtAgreement.Text = My.Resources.LicenseAgreement
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If chkAgree.Checked Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Cancel
        End If

    End Sub

    Private Sub Panel2_Scroll(sender As Object, e As ScrollEventArgs) Handles Panel2.Scroll
        ' Enables within 16 pixels of the bottom; scrolling back up disables it again.
        If e.NewValue >= (txtAgreement.Height - Panel2.Height - 16) Then
            chkAgree.Enabled = True
        Else
            chkAgree.Enabled = False
        End If
    End Sub
End Class
