Imports System.Configuration

''' <summary>
''' The licence and purchase client against the licence server stand-in (stubs/LicenseServer), which
''' the test config's ApiUri points at, and the trial rule resting on the status.
''' </summary>
Public Class LicenceTests
    Private mSrv As Process
    Private mDir As String
    Private mSaved As Dictionary(Of String, Object)

    <SetUp>
    Public Sub SaveState()
        AppHarness.Start()
        mSaved = My.Settings.Properties.Cast(Of SettingsProperty).ToDictionary(Function(p) p.Name, Function(p) My.Settings(p.Name))
        mDir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(mDir)
    End Sub

    <TearDown>
    Public Sub RestoreState()
        If mSrv IsNot Nothing Then
            mSrv.Kill()
            mSrv.WaitForExit()
            mSrv = Nothing
        End If
        Directory.Delete(mDir, True)
        AppHarness.FillDialog = Nothing
        AppHarness.OnUi(Function()
                            For Each kv In mSaved
                                My.Settings(kv.Key) = kv.Value
                            Next
                            clsLicClnt.NotifyStatus(mduJsonDt.SettingsStatus)
                            Return 0
                        End Function)
    End Sub

    ''' <summary>Starts the stand-in on ApiUri's port in mDir (where it records), serving these notices.</summary>
    Private Sub StartStandIn(ParamArray notices As String())
        File.WriteAllLines(Path.Combine(mDir, "notice.txt"), notices)
        Dim api As New Uri(My.Settings.ApiUri)
        Dim exe = Path.Combine(Application.StartupPath, "LicenseServer.exe")
        mSrv = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & api.Port & " notice.txt") With {.WorkingDirectory = mDir, .UseShellExecute = False})
        For i = 1 To 100
            Try
                Using c As New Net.Sockets.TcpClient(api.Host, api.Port)
                End Using
                Return
            Catch ex As Exception
                Thread.Sleep(100)
            End Try
        Next
    End Sub

    Private Function WaitFor(cond As Func(Of Boolean)) As Boolean
        For i = 1 To 200
            If AppHarness.OnUi(cond) Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    Private Function LastShown(part As String) As String
        Dim s As String = Nothing
        WaitFor(Function()
                    s = AppHarness.Shown.LastOrDefault(Function(x) x.Contains(part))
                    Return s IsNot Nothing
                End Function)
        Return s
    End Function

    ''' <summary>
    ''' Fills dlgBuy with a katakana name and presses 購入申込 once, after the answerer's call: its
    ''' confirmation is another modal box, which the answerer answers.
    ''' </summary>
    Private Sub FillBuyDialog()
        Dim pressed = False
        AppHarness.FillDialog = Sub(f)
                                    Dim d = TryCast(f, dlgBuy)
                                    If d Is Nothing OrElse pressed Then Return
                                    pressed = True
                                    d.txtShiMei.Text = "ヤマダ　タロウ"
                                    d.BeginInvoke(New Action(AddressOf d.btnOk.PerformClick))
                                End Sub
    End Sub

    <Test>
    Public Sub BuyRequest_StoresSerialAndAccount_ShowsTransferInfo()
        StartStandIn()
        FillBuyDialog()
        Dim m = AppHarness.MainForm
        AppHarness.OnUi(Function()
                            m.btnBuy.PerformClick()
                            Return 0
                        End Function)
        Assert.IsTrue(WaitFor(Function() m.txtUserId.Visible), "no user id after the purchase request")
        Dim row = File.ReadAllLines(Path.Combine(mDir, "purchases.tsv")).Single().Split(vbTab)
        Assert.AreEqual(row(0), mduJsonDt.SettingsSerId)
        Assert.AreEqual(row(3), My.Settings.KozaBango)
        Assert.AreEqual("ヤマダ　タロウ", row(2))
        Assert.AreEqual(mduJsonDt.eStatus.BuyReq, mduJsonDt.SettingsStatus And mduJsonDt.eStatus.BuyReq)
        Assert.AreEqual(mduJsonDt.GetSettingsSerId9(), AppHarness.OnUi(Function() m.txtUserId.Text))
        Assert.IsTrue(AppHarness.OnUi(Function() m.btnBuyInfo.Visible AndAlso m.btnImpLic.Visible AndAlso Not m.btnBuy.Visible))

        AppHarness.OnUi(Function()
                            m.btnBuyInfo.PerformClick()
                            Return 0
                        End Function)
        Dim info = LastShown("銀行振込情報")
        StringAssert.Contains(row(3), info)
        StringAssert.Contains(mduJsonDt.GetSettingsSerId9() & " ヤマダ　タロウ", info)
        StringAssert.Contains("3,300円", info)
    End Sub

    <Test>
    Public Sub DownloadLicense_Refused_ChangesNothing()
        StartStandIn()
        Dim sts = mduJsonDt.SettingsStatus
        Assert.IsFalse(AppHarness.OnUi(Function() clsLicClnt.DownloadLicense()).Result)
        Assert.IsNotNull(LastShown("購入申込の記録がありません。"))
        Assert.AreEqual(sts, mduJsonDt.SettingsStatus)
        Assert.IsFalse(File.Exists(mduCrypto.cLICFILE_PATH))
        Assert.AreEqual(mduCrypto.LicenceStsString(mduCrypto.eAUTHORIZ.None), AppHarness.OnUi(Function() AppHarness.MainForm.lblStatus.Text))
    End Sub

    <Test>
    Public Sub GetNotice_ShowsANewNoticeOnce()
        Dim list = Path.Combine(Application.StartupPath, "Log", "NotityList.csv")
        Dim saved = If(File.Exists(list), File.ReadAllBytes(list), Nothing)
        Dim count = Function(s As String) AppHarness.MainForm.lstMessage.Items.Cast(Of String).Count(Function(x) x = s)
        Try
            File.Delete(list)
            StartStandIn("9001 お知らせその一")
            AppHarness.OnUi(Function()
                                clsLicClnt.GetNotice()
                                Return 0
                            End Function)
            Assert.IsTrue(WaitFor(Function() count("お知らせその一") = 1))
            ' The second notice marks the end of the second fetch.
            File.AppendAllLines(Path.Combine(mDir, "notice.txt"), {"9002 お知らせその二"})
            AppHarness.OnUi(Function()
                                clsLicClnt.GetNotice()
                                Return 0
                            End Function)
            Assert.IsTrue(WaitFor(Function() count("お知らせその二") = 1))
            Assert.AreEqual(1, AppHarness.OnUi(Function() count("お知らせその一")))
        Finally
            If saved Is Nothing Then File.Delete(list) Else File.WriteAllBytes(list, saved)
        End Try
    End Sub

    <Test>
    Public Sub StandInStopped_GivesMessages_ProgramGoesOn()
        FillBuyDialog()
        Dim m = AppHarness.MainForm
        Dim sts = mduJsonDt.SettingsStatus
        Assert.IsFalse(AppHarness.OnUi(Function() clsLicClnt.BuyRequest(m)).Result)
        Dim n = AppHarness.OnUi(Function() AppHarness.Shown.Count)
        StringAssert.Contains("接続できませんでした", LastShown("ライセンスサーバー"))
        Assert.IsFalse(AppHarness.OnUi(Function() clsLicClnt.DownloadLicense()).Result)
        Assert.AreEqual(n + 1, AppHarness.OnUi(Function() AppHarness.Shown.Count))
        ' Without an owner (the start's check) it goes to the log only.
        Assert.IsFalse(AppHarness.OnUi(Function() clsLicClnt.CheckRegisterd(Nothing)).Result)
        Assert.AreEqual(n + 1, AppHarness.OnUi(Function() AppHarness.Shown.Count))
        Assert.AreEqual(sts, mduJsonDt.SettingsStatus)
        Assert.AreEqual("", mduJsonDt.SettingsSerId)
        Assert.IsTrue(AppHarness.OnUi(Function() m.btnBuy.Visible))
    End Sub

    <Test>
    Public Sub PermissionWithoutLicence_ClearsSettings()
        ' A status claiming Permission without a licence file clears the purchase and shows the buy button again.
        Dim m = AppHarness.MainForm
        mduJsonDt.SettingsStatus = mduJsonDt.eStatus.Permission
        mduJsonDt.SettingsSerId = "7"
        My.Settings.KozaBango = "口座"
        AppHarness.OnUi(Function()
                            clsLicClnt.NotifyStatus(mduJsonDt.SettingsStatus)
                            Return 0
                        End Function)
        Assert.AreEqual(mduJsonDt.eStatus.Start, mduJsonDt.SettingsStatus)
        Assert.AreEqual("", My.Settings.SeriId)
        Assert.AreEqual("", My.Settings.KozaBango)
        Assert.AreEqual(mduCrypto.LicenceStsString(mduCrypto.eAUTHORIZ.None), AppHarness.OnUi(Function() m.lblStatus.Text))
        Assert.IsTrue(AppHarness.OnUi(Function() m.btnBuy.Visible AndAlso Not m.txtUserId.Visible))
    End Sub
End Class
