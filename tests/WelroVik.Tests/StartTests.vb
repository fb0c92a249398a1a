''' <summary>The start path: the PC code and the URL reservation of the first start.</summary>
Public Class StartTests
    <Test>
    Public Sub GetSysInfo_GivesPcCodeThatMatchesOnlyThisPc()
        Dim code = mduSysInfo.GetSysInfo()
        Dim parts = code.Split(","c)
        Assert.AreEqual(4, parts.Length, code)
        For i = 0 To 3
            StringAssert.StartsWith("CBDN"(i) & "$", parts(i), code)
            Assert.GreaterOrEqual(parts(i).Length, 3, code)
        Next
        Dim ary = mduSysInfo.GetSysInfoAry(code)
        Assert.AreEqual({parts(0) & "," & parts(1), parts(2), parts(3)}, ary)
        Assert.AreEqual(code, mduSysInfo.GetSysInfo(), "the same machine gives the same code")

        ' C and B must match; of D and N one is enough.
        Assert.IsTrue(mduCrypto.IsMatch(code, code))
        Dim other = Function(i As Integer) String.Join(",", parts.Select(Function(p, j) If(i = j OrElse i = 4 AndAlso j >= 2, p & "x", p)))
        Assert.IsFalse(mduCrypto.IsMatch(code, other(0)), "C differs")
        Assert.IsFalse(mduCrypto.IsMatch(code, other(1)), "B differs")
        Assert.IsTrue(mduCrypto.IsMatch(code, other(2)), "only D differs")
        Assert.IsTrue(mduCrypto.IsMatch(code, other(3)), "only N differs")
        Assert.IsFalse(mduCrypto.IsMatch(code, other(4)), "D and N differ")
    End Sub

    <Test>
    Public Sub CheckAndAddHttpAlc_ReservesPortAndFindsItNextTime()
        AppHarness.Start()
        Dim list = Path.Combine(Application.StartupPath, "urlacl.txt")
        Dim saved = My.Settings.UrlAlcOk
        Try
            ' A list that cannot be written: the add fails as when the user cancels it.
            File.Delete(list)
            Directory.CreateDirectory(list)
            My.Settings.UrlAlcOk = ""
            Dim n = AppHarness.Shown.Count
            Assert.IsFalse(AppHarness.OnUi(Function() clsWScript.CheckAndAddHttpAlc()))
            Assert.AreEqual("", My.Settings.UrlAlcOk)
            StringAssert.Contains("処理がキャンセルされた", String.Join(vbLf, AppHarness.Shown.Skip(n)))
            Directory.Delete(list)

            ' A fresh list: the port is reserved after the notice and the flag is saved.
            n = AppHarness.Shown.Count
            Assert.IsTrue(AppHarness.OnUi(Function() clsWScript.CheckAndAddHttpAlc()))
            Assert.AreEqual(clsWScript.cURL_ALC_OK, My.Settings.UrlAlcOk)
            StringAssert.Contains("http://+:8089/" & vbTab & "Everyone", File.ReadAllText(list))
            Dim texts = String.Join(vbLf, AppHarness.Shown.Skip(n))
            StringAssert.Contains("デバイスに変更を加えることを許可", texts)
            StringAssert.Contains("httpサーバー機能が有効になりました。", texts)

            ' The next time (flag cleared) the reservation is found in the listing, without asking.
            My.Settings.UrlAlcOk = ""
            n = AppHarness.Shown.Count
            Assert.IsTrue(AppHarness.OnUi(Function() clsWScript.CheckAndAddHttpAlc()))
            Assert.AreEqual(clsWScript.cURL_ALC_OK, My.Settings.UrlAlcOk)
            Assert.AreEqual(n, AppHarness.Shown.Count)
        Finally
            My.Settings.UrlAlcOk = saved
            If Directory.Exists(list) Then Directory.Delete(list)
            File.Delete(list)
        End Try
    End Sub
End Class
