''' <summary>The start: frmMain loaded as the program loads it, with its settings and resources.</summary>
Public Class MainFormTests
    <Test>
    Public Sub Start_ShowsTitleServerAndTrialNotice()
        AppHarness.Start()
        Dim lines = AppHarness.OnUi(Function() AppHarness.MainForm.lstMessage.Items.Cast(Of String).ToList())
        Assert.That(lines, Has.Some.EqualTo("Excel聞き取り上手　" & frmMain.gStrVersion & "（音声処理サーバー）"))
        Assert.That(lines, Has.Some.EqualTo("httpサーバーを開始しました"))
        Assert.That(lines, Has.Some.EqualTo("プログラムはお試し版モードで実行中です。"))
        Assert.AreEqual(mduCrypto.LicenceStsString(mduCrypto.eAUTHORIZ.None), AppHarness.OnUi(Function() AppHarness.MainForm.lblStatus.Text))
        Assert.IsNotNull(AppHarness.OnUi(Function() AppHarness.MainForm.btnReserve.Image))
        Assert.IsTrue(mduExcel.gOtameshiMode)
    End Sub

    <Test>
    Public Sub Settings_SaveKeepsDefaults()
        Dim settings As New My.MySettings()
        settings.Save()
        Assert.AreEqual("クリア", settings.clearCell)
        settings = New My.MySettings()
        Assert.AreEqual("wwwroot", settings.wwwroot)
    End Sub
End Class
