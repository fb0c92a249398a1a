Imports System.Configuration

''' <summary>
''' The licence and purchase client against the licence server stand-in (stubs/LicenseServer), which
''' the test config's ApiUri points at, and the trial rule resting on the status.
''' </summary>
Public Class LicenceTests
    ''' <summary>
    ''' Licence server process started by StartStandIn, or Nothing when a test never starts one
    ''' (StandInStopped_GivesMessages_ProgramGoesOn and PermissionWithoutLicence_ClearsSettings rely
    ''' on nothing answering on ApiUri's port).
    ''' </summary>
    Private mServer As Process
    ''' <summary>
    ''' Fresh temporary directory for each test. It is the server's working directory, so notice.txt
    ''' is read from it and purchases.tsv is read back from it.
    ''' </summary>
    Private mDir As String
    ''' <summary>
    ''' Every settings property by name, taken before the test and written back in RestoreState,
    ''' because the tests change status, serial id and account number directly.
    ''' </summary>
    Private mSaved As Dictionary(Of String, Object)

    <SetUp>
    Public Sub SaveState()
        AppHarness.Start()
        ' Properties is a non-generic collection, hence the Cast. The indexer reads each value as
        ' it stands now, so the restore covers whatever a test changes.
        mSaved = My.Settings.Properties.Cast(Of SettingsProperty).ToDictionary(Function(objProp) objProp.Name, Function(objProp) My.Settings(objProp.Name))
        ' A random name per test keeps a purchases.tsv from an earlier test out of this one, so
        ' Single() in the purchase test sees only its own row.
        mDir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(mDir)
    End Sub

    <TearDown>
    Public Sub RestoreState()
        If mServer IsNot Nothing Then
            ' WaitForExit after Kill lets the process end before the next test starts a server on
            ' the same port.
            mServer.Kill()
            mServer.WaitForExit()
            mServer = Nothing
        End If
        ' Recursive delete, since the directory also holds what the server wrote.
        Directory.Delete(mDir, True)
        ' Clears the handler so modal boxes in later tests are left alone.
        AppHarness.FillDialog = Nothing
        ' The restore runs on the UI thread, and NotifyStatus with the restored status makes the
        ' form's buttons and label follow it again, as PermissionWithoutLicence_ClearsSettings
        ' shows NotifyStatus does.
        AppHarness.OnUi(Function()
                            For Each kvSetting In mSaved
                                My.Settings(kvSetting.Key) = kvSetting.Value
                            Next
                            clsLicClnt.NotifyStatus(mduJsonDt.SettingsStatus)
                            Return 0
                        End Function)
    End Sub

    ''' <summary>Starts the stand-in on ApiUri's port in mDir (where it records), serving these notices.</summary>
    Private Sub StartStandIn(ParamArray aryNotice As String())
        ' One notice per line; with no arguments the file is empty and the server serves no
        ' notices.
        File.WriteAllLines(Path.Combine(mDir, "notice.txt"), aryNotice)
        Dim objApi As New Uri(My.Settings.ApiUri)
        Dim sExe = Path.Combine(Application.StartupPath, "LicenseServer.exe")
        ' Port comes from ApiUri and the notice file name is relative to the working directory
        ' mDir.
        mServer = Process.Start(New ProcessStartInfo("mono", """" & sExe & """ " & objApi.Port & " notice.txt") With {.WorkingDirectory = mDir, .UseShellExecute = False})
        ' Probes up to 100 times at 100 ms (about 10 s) until a TCP connect succeeds; if it never
        ' does, the method just returns and the test fails at its own asserts.
        For iTry = 1 To 100
            Try
                ' The empty Using only opens and closes a connection, which proves the server is
                ' listening.
                Using objTcp As New Net.Sockets.TcpClient(objApi.Host, objApi.Port)
                End Using
                Return
            Catch ex As Exception
                Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Waits until a shown message contains sPart and returns the latest such one. If WaitFor gives
    ''' up, sFound keeps its last value, Nothing.
    ''' </summary>
    Private Function LastShown(sPart As String) As String
        Dim sFound As String = Nothing
        AppHarness.WaitFor(Function()
                               sFound = AppHarness.Shown.LastOrDefault(Function(sText) sText.Contains(sPart))
                               Return sFound IsNot Nothing
                           End Function)
        Return sFound
    End Function

    ''' <summary>
    ''' Fills dlgBuy with a katakana name and presses 購入申込 once, after the answerer's call: its
    ''' confirmation is another modal box, which the answerer answers.
    ''' </summary>
    Private Sub FillBuyDialog()
        ' The handler runs for every modal form. bPressed limits filling to the first dlgBuy, so
        ' the confirmation box and any later dlgBuy pass through untouched.
        Dim bPressed = False
        AppHarness.FillDialog = Sub(frm)
                                    Dim dlgForm = TryCast(frm, dlgBuy)
                                    If dlgForm Is Nothing OrElse bPressed Then
                                        Return
                                    End If
                                    bPressed = True
                                    dlgForm.txtShiMei.Text = "ヤマダ　タロウ"
                                    ' BeginInvoke queues the click, so it runs after the handler
                                    ' has returned.
                                    dlgForm.BeginInvoke(New Action(AddressOf dlgForm.btnOk.PerformClick))
                                End Sub
    End Sub

    ''' <summary>The transfer information as 振込情報 shows it.</summary>
    Private Function TransferInfo() As String
        ' 振込情報 puts its text in the shown messages, where LastShown picks it up.
        AppHarness.OnUi(Function()
                            AppHarness.MainForm.btnBuyInfo.PerformClick()
                            Return 0
                        End Function)
        Return LastShown("銀行振込情報")
    End Function

    <Test>
    Public Sub BuyRequest_StoresSerialAndAccount_StateCheckRestoresThem()
        StartStandIn()
        FillBuyDialog()
        Dim frmApp = AppHarness.MainForm
        AppHarness.OnUi(Function()
                            frmApp.btnBuy.PerformClick()
                            Return 0
                        End Function)
        ' btnBuyInfo turning visible marks the end of the purchase request.
        Assert.IsTrue(AppHarness.WaitFor(Function() frmApp.btnBuyInfo.Visible), "no transfer information after the purchase request")
        ' Exactly one recorded purchase is required. Column 0 is compared with the serial id, 2
        ' with the name, 3 with the account number.
        Dim aryRow = File.ReadAllLines(Path.Combine(mDir, "purchases.tsv")).Single().Split(vbTab)
        Assert.AreEqual(aryRow(0), mduJsonDt.SettingsSerId)
        Assert.AreEqual(aryRow(3), My.Settings.KozaBango)
        Assert.AreEqual("ヤマダ　タロウ", aryRow(2))
        ' The mask ignores any other status bits; after the state check the status is compared
        ' exactly.
        Assert.AreEqual(mduJsonDt.eStatus.BuyReq, mduJsonDt.SettingsStatus And mduJsonDt.eStatus.BuyReq)
        ' The user id box shows only from Payment on; until then the id is in 振込情報.
        Assert.IsTrue(AppHarness.OnUi(Function() frmApp.btnImpLic.Visible AndAlso Not frmApp.btnBuy.Visible AndAlso Not frmApp.txtUserId.Visible))
        Dim sInfo = TransferInfo()
        StringAssert.Contains(aryRow(3), sInfo)
        ' The 9-form of the serial id, a space, then the name.
        StringAssert.Contains(mduJsonDt.GetSettingsSerId9() & " ヤマダ　タロウ", sInfo)
        StringAssert.Contains("3,300円", sInfo)

        ' Settings cleared (as by a first start): the state check brings back the id and the account.
        AppHarness.OnUi(Function()
                            mduJsonDt.ClearSettingsAndLicense()
                            Return 0
                        End Function)
        Assert.AreEqual("", My.Settings.KozaBango)
        ' Nothing as owner is the start's check path, which per the later test shows no message
        ' boxes; it must fetch id and account back from the server.
        Assert.IsTrue(AppHarness.OnUi(Function() clsLicClnt.CheckRegisterd(Nothing)).Result)
        Assert.AreEqual(mduJsonDt.eStatus.BuyReq, mduJsonDt.SettingsStatus)
        Assert.AreEqual(aryRow(0), mduJsonDt.SettingsSerId)
        Assert.IsTrue(AppHarness.WaitFor(Function() frmApp.btnBuyInfo.Visible))
        sInfo = TransferInfo()
        StringAssert.Contains("振込先：" & aryRow(3), sInfo)
        StringAssert.Contains("ご依頼人名：" & mduJsonDt.GetSettingsSerId9(), sInfo)
    End Sub

    <Test>
    Public Sub DownloadLicense_Refused_ChangesNothing()
        StartStandIn()
        Dim sts = mduJsonDt.SettingsStatus
        ' The server has no purchase for this serial id, so it refuses; status, licence file and
        ' label must stay as they were.
        Assert.IsFalse(AppHarness.OnUi(Function() clsLicClnt.DownloadLicense()).Result)
        Assert.IsNotNull(LastShown("購入申込の記録がありません。"))
        Assert.AreEqual(sts, mduJsonDt.SettingsStatus)
        Assert.IsFalse(File.Exists(mduCrypto.cLICFILE_PATH))
        Assert.AreEqual(mduCrypto.LicenceStsString(mduCrypto.eAUTHORIZ.None), AppHarness.OnUi(Function() AppHarness.MainForm.lblStatus.Text))
    End Sub

    <Test>
    Public Sub GetNotice_ShowsANewNoticeOnce()
        ' The program's notice list lives outside mDir, so it is saved here and put back in
        ' Finally. Deleting it makes 9001 count as new.
        Dim sList = Path.Combine(Application.StartupPath, "Log", "NotityList.csv")
        Dim arySaved = If(File.Exists(sList), File.ReadAllBytes(sList), Nothing)
        ' Counts exact matches in lstMessage; the number in front of each notice in notice.txt is
        ' not part of the shown line.
        Dim countOf = Function(sLine As String) AppHarness.MainForm.lstMessage.Items.Cast(Of String).Count(Function(sItem) sItem = sLine)
        Dim getNotice = Function()
                            clsLicClnt.GetNotice()
                            Return 0
                        End Function
        Try
            File.Delete(sList)
            StartStandIn("9001 お知らせその一")
            AppHarness.OnUi(getNotice)
            Assert.IsTrue(AppHarness.WaitFor(Function() countOf("お知らせその一") = 1))
            ' The second notice marks the end of the second fetch.
            File.AppendAllLines(Path.Combine(mDir, "notice.txt"), {"9002 お知らせその二"})
            AppHarness.OnUi(getNotice)
            Assert.IsTrue(AppHarness.WaitFor(Function() countOf("お知らせその二") = 1))
            ' The second fetch served both notices, yet the first must still appear once.
            Assert.AreEqual(1, AppHarness.OnUi(Function() countOf("お知らせその一")))
        Finally
            If arySaved Is Nothing Then
                File.Delete(sList)
            Else
                File.WriteAllBytes(sList, arySaved)
            End If
        End Try
    End Sub

    <Test>
    Public Sub StandInStopped_GivesMessages_ProgramGoesOn()
        ' No server is started, so every connection to ApiUri fails.
        FillBuyDialog()
        Dim frmApp = AppHarness.MainForm
        Dim sts = mduJsonDt.SettingsStatus
        Assert.IsFalse(AppHarness.OnUi(Function() clsLicClnt.BuyRequest(frmApp)).Result)
        ' Taken before the owner-less check, so any box that check showed would change the count.
        Dim iShown = AppHarness.OnUi(Function() AppHarness.Shown.Count)
        StringAssert.Contains("接続できませんでした", LastShown("ライセンスサーバー"))
        ' Without an owner (the start's check) it goes to the log only.
        Assert.IsFalse(AppHarness.OnUi(Function() clsLicClnt.CheckRegisterd(Nothing)).Result)
        Assert.AreEqual(iShown, AppHarness.OnUi(Function() AppHarness.Shown.Count))
        Assert.AreEqual(sts, mduJsonDt.SettingsStatus)
        ' Nothing is stored on failure, and the buy button stays.
        Assert.AreEqual("", mduJsonDt.SettingsSerId)
        Assert.IsTrue(AppHarness.OnUi(Function() frmApp.btnBuy.Visible))
    End Sub

    <Test>
    Public Sub PermissionWithoutLicence_ClearsSettings()
        ' A status claiming Permission without a licence file clears the purchase and shows the buy button again.
        Dim frmApp = AppHarness.MainForm
        ' Status claims Permission while no licence file exists; RestoreState puts all three
        ' settings back.
        mduJsonDt.SettingsStatus = mduJsonDt.eStatus.Permission
        mduJsonDt.SettingsSerId = "7"
        My.Settings.KozaBango = "口座"
        AppHarness.OnUi(Function()
                            clsLicClnt.NotifyStatus(mduJsonDt.SettingsStatus)
                            Return 0
                        End Function)
        Assert.IsTrue(AppHarness.WaitFor(Function() frmApp.btnBuy.Visible AndAlso Not frmApp.txtUserId.Visible))
        Assert.AreEqual(mduJsonDt.eStatus.Start, mduJsonDt.SettingsStatus)
        Assert.AreEqual("", My.Settings.SeriId)
        Assert.AreEqual("", My.Settings.KozaBango)
        Assert.AreEqual(mduCrypto.LicenceStsString(mduCrypto.eAUTHORIZ.None), AppHarness.OnUi(Function() frmApp.lblStatus.Text))
    End Sub
End Class
