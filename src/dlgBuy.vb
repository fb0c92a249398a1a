' Collects the buyer's name for a purchase application and, after confirmation, assigns it to
' mduJsonDt.SettingsShimei and calls My.Settings.Save. Load marks an already-submitted application
' and pre-fills the saved name. The OK handler checks in order: minimum length, halfwidth katakana
' (rejected), other characters (warn and ask), then a final confirmation.
Option Strict On

Public Class dlgBuy

    Private Sub dlgBuy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' SettingsStatus is a bit set, so masking with BuyReq tests that one bit whatever the
        ' other bits are.
        If (mduJsonDt.SettingsStatus And mduJsonDt.eStatus.BuyReq) = mduJsonDt.eStatus.BuyReq Then
            lblPrompt.Text = "購入申込済みです。"
        End If
        txtShiMei.Text = mduJsonDt.SettingsShimei
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        ' Empty or one-character input only returns focus to the box, with no message.
        If txtShiMei.Text.Length < 2 Then
            txtShiMei.Focus()
            Exit Sub
        End If
        If IsHanKatakanaExists(txtShiMei.Text) Then
            MessageBox.Show("カタカナは全角カナで入力して下さい。")
            ' DialogResult None keeps the dialog open so the name can be corrected.
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If
        If Not IsZenKatakanaAll(txtShiMei.Text) Then
            If MessageBox.Show("カタカナ以外が含まれている可能性があります。" & vbCrLf & "続行しますか？", _
                               "確認", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                Me.DialogResult = DialogResult.None
                Exit Sub
            End If
        End If
        If MessageBox.Show("購入を申込します。続行しますか？", _
                               "確認", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            ' Declining here closes the dialog as Cancel without saving, unlike the earlier
            ' checks.
            Me.DialogResult = DialogResult.Cancel
            Exit Sub
        End If
        mduJsonDt.SettingsShimei = txtShiMei.Text
        My.Settings.Save()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub dlgBuy_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        txtShiMei.Focus()
    End Sub
    Private Function IsZenKatakanaAll(ByVal str As String) As Boolean
        IsZenKatakanaAll = True

        For Each c As Char In str
            ' A character passes if it is fullwidth katakana, ASCII or fullwidth Latin, or an
            ' ASCII or ideographic space; the first other character ends the scan, and empty text
            ' returns True.
            If IsFullwidthKatakana(c) = False _
                And IsUpperLatin(c) = False _
                And IsLowerLatin(c) = False _
                And c <> " " _
                And c <> "　" Then

                IsZenKatakanaAll = False
                Exit For
            End If
        Next
    End Function
    Private Function IsHanKatakanaExists(ByVal str As String) As Boolean
        IsHanKatakanaExists = False

        For Each c As Char In str
            If IsHalfwidthKatakana(c) = True Then
                IsHanKatakanaExists = True
                Exit For
            End If
        Next

    End Function
    '半角カタカナの判定
    Private Function IsHalfwidthKatakana(ByVal c As Char) As Boolean
        ' U+FF65 to U+FF9F is the halfwidth katakana range of the Halfwidth and Fullwidth Forms
        ' block.
        Return (c >= ChrW(&HFF65) AndAlso c <= ChrW(&HFF9F))
    End Function

    '全角カタカナ判定(伸ばし棒含む)

    Private Function IsFullwidthKatakana(ByVal c As Char) As Boolean

        ' Covers the Katakana block (including the prolonged sound mark), Katakana Phonetic
        ' Extensions, and the voiced sound marks U+3099 to U+309C.
        Return (c >= ChrW(&H30A0) AndAlso c <= ChrW(&H30FF) OrElse (c >= ChrW(&H31F0) AndAlso c <= ChrW(&H31FF)) OrElse (c >= ChrW(&H3099) AndAlso c <= ChrW(&H309C)))

    End Function

    Public Shared Function IsUpperLatin(ByVal c As Char) As Boolean
        ' Accepts ASCII A to Z and fullwidth A to Z; IsLowerLatin does the same for lowercase.
        Return ((c >= ChrW(&H41) AndAlso c <= ChrW(&H5A)) OrElse (c >= ChrW(&HFF21) AndAlso c <= ChrW(&HFF3A)))
    End Function

    Public Shared Function IsLowerLatin(ByVal c As Char) As Boolean
        Return ((c >= ChrW(&H61) AndAlso c <= ChrW(&H7A)) OrElse (c >= ChrW(&HFF41) AndAlso c <= ChrW(&HFF5A)))
    End Function
End Class
