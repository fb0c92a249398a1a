''' <summary>The start path: the first start's agreement and URL reservation, and the PC code.</summary>
<TestFixture, Order(1)>
Public Class StartTests
    Private ReadOnly mFirstStart As String = Path.Combine(Application.StartupPath, "firstStart.dat")
    Private ReadOnly mUrlList As String = Path.Combine(Application.StartupPath, "urlacl.txt")

    ''' <summary>
    ''' Runs before any other test starts the program: the accepted start is the run's first. The
    ''' declined one runs as a second frmMain on its thread (under Mono a form's thread can't be
    ''' started again once one has ended), and puts back what its Load set.
    ''' </summary>
    <Test, Order(1)>
    Public Sub FirstStart_AcceptedReservesUrl_DeclinedCloses()
        Assert.IsNull(AppHarness.MainForm, "the program was started before its first start")
        File.WriteAllText(mFirstStart, "")
        File.Delete(mUrlList)
        ' Accepted: scrolled to the end (which enables the box) and ticked.
        AppHarness.FillDialog = Sub(frm)
                                    Dim dlgAgree = TryCast(frm, dlgLicAgree)
                                    If dlgAgree Is Nothing Then
                                        Return
                                    End If
                                    Dim iEnd As Integer = dlgAgree.txtAgreement.Height - dlgAgree.Panel2.Height
                                    Dim mthScroll = GetType(ScrollableControl).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                    mthScroll.Invoke(dlgAgree.Panel2, {New ScrollEventArgs(ScrollEventType.EndScroll, iEnd)})
                                    dlgAgree.chkAgree.Checked = True
                                End Sub
        Try
            AppHarness.Start(True)
        Finally
            AppHarness.FillDialog = Nothing
        End Try
        Assert.IsFalse(File.Exists(mFirstStart))
        StringAssert.Contains("http://+:8089/" & vbTab & "Everyone", File.ReadAllText(mUrlList))
        Assert.AreEqual(clsWScript.cURL_ALC_OK, My.Settings.UrlAlcOk)
        Assert.That(AppHarness.Messages(), Has.Some.EqualTo("httpサーバーを開始しました"))

        ' Declined: the agreement is closed unticked, the program closes and the file stays.
        File.WriteAllText(mFirstStart, "")
        Dim sts = mduJsonDt.SettingsStatus
        Dim frmDeclined = AppHarness.OnUi(Function()
                                              Dim frm As New frmMain()
                                              frm.Show()
                                              Return frm
                                          End Function)
        Try
            Assert.IsTrue(AppHarness.WaitFor(Function() frmDeclined.IsDisposed), "the program did not close")
            Assert.IsTrue(File.Exists(mFirstStart))
            StringAssert.Contains("使用許諾規定に同意します。", AppHarness.Shown.Last())
        Finally
            File.Delete(mFirstStart)
            SoundInServer.mCtrl = AppHarness.MainForm
            mduEditorCtl.gMainForm = AppHarness.MainForm
            cLimitActiveTime.FMain = AppHarness.MainForm
            mduJsonDt.SettingsStatus = sts
        End Try
    End Sub

    <Test>
    Public Sub PcCode_MatchesThisPcOnly()
        Dim sCode = mduSysInfo.GetSysInfo()
        Dim aryPart = sCode.Split(","c)
        Assert.AreEqual(sCode, mduSysInfo.GetSysInfo(), "the same machine gives the same code")
        ' C and B must match; of D and N one is enough.
        Dim changed = Function(iPart As Integer) String.Join(",", aryPart.Select(Function(sPart, iIndex) If(iPart = iIndex OrElse iPart = 4 AndAlso iIndex >= 2, sPart & "x", sPart)))
        Assert.IsTrue(mduCrypto.IsMatch(sCode, sCode))
        Assert.IsFalse(mduCrypto.IsMatch(sCode, changed(0)), "C differs")
        Assert.IsFalse(mduCrypto.IsMatch(sCode, changed(1)), "B differs")
        Assert.IsTrue(mduCrypto.IsMatch(sCode, changed(2)), "only D differs")
        Assert.IsTrue(mduCrypto.IsMatch(sCode, changed(3)), "only N differs")
        Assert.IsFalse(mduCrypto.IsMatch(sCode, changed(4)), "D and N differ")
    End Sub

    <Test>
    Public Sub CheckAndAddHttpAlc_ReservesPortAndFindsItNextTime()
        AppHarness.Start()
        Dim sSaved = My.Settings.UrlAlcOk
        Try
            ' A list that cannot be written: the add fails as when the user cancels it.
            File.Delete(mUrlList)
            Directory.CreateDirectory(mUrlList)
            My.Settings.UrlAlcOk = ""
            Dim iShown = AppHarness.Shown.Count
            Assert.IsFalse(AppHarness.OnUi(Function() clsWScript.CheckAndAddHttpAlc()))
            Assert.AreEqual("", My.Settings.UrlAlcOk)
            StringAssert.Contains("処理がキャンセルされた", String.Join(vbLf, AppHarness.Shown.Skip(iShown)))
            Directory.Delete(mUrlList)

            ' A fresh list: the port is reserved after the notice and the flag is saved.
            iShown = AppHarness.Shown.Count
            Assert.IsTrue(AppHarness.OnUi(Function() clsWScript.CheckAndAddHttpAlc()))
            Assert.AreEqual(clsWScript.cURL_ALC_OK, My.Settings.UrlAlcOk)
            StringAssert.Contains("http://+:8089/" & vbTab & "Everyone", File.ReadAllText(mUrlList))
            Dim sTexts = String.Join(vbLf, AppHarness.Shown.Skip(iShown))
            StringAssert.Contains("デバイスに変更を加えることを許可", sTexts)
            StringAssert.Contains("httpサーバー機能が有効になりました。", sTexts)

            ' The next time (flag cleared) the reservation is found in the listing, without asking.
            My.Settings.UrlAlcOk = ""
            iShown = AppHarness.Shown.Count
            Assert.IsTrue(AppHarness.OnUi(Function() clsWScript.CheckAndAddHttpAlc()))
            Assert.AreEqual(clsWScript.cURL_ALC_OK, My.Settings.UrlAlcOk)
            Assert.AreEqual(iShown, AppHarness.Shown.Count)
        Finally
            My.Settings.UrlAlcOk = sSaved
            If Directory.Exists(mUrlList) Then
                Directory.Delete(mUrlList)
            End If
            File.Delete(mUrlList)
        End Try
    End Sub

    ''' <summary>A program folder such as Program Files holds a space: the script is still found.</summary>
    <Test>
    Public Sub ExecWsh_RunsScriptInFolderWithSpace()
        Dim sDir = Path.Combine(Application.StartupPath, "with space")
        Directory.CreateDirectory(sDir)
        File.Copy(Path.Combine(Application.StartupPath, clsWScript.cVBS_LIST_ALC), Path.Combine(sDir, clsWScript.cVBS_LIST_ALC), True)
        Try
            Assert.IsTrue(clsWScript.ExecWsh("with space\" & clsWScript.cVBS_LIST_ALC))
            StringAssert.Contains("URL 予約:", clsWScript.mOutStr, clsWScript.mErrStr)
        Finally
            Directory.Delete(sDir, True)
        End Try
    End Sub
End Class
