''' <summary>frmMain as the program loads it: its start, its list, buttons and page, its log.</summary>
Public Class MainFormTests
    ''' <summary>
    ''' Marker argument. Its presence in the process's arguments selects the inner run of the
    ''' diagnostic test.
    ''' </summary>
    Private Const cDIAG_ARG As String = "1682hohe"

    <Test>
    Public Sub Start_ShowsTitleServerAndTrialNotice()
        AppHarness.Start()
        Dim lstLine = AppHarness.Messages()
        ' Built from gStrVersion, so a version change does not break the title check.
        Assert.That(lstLine, Has.Some.EqualTo("Excel聞き取り上手　" & frmMain.gStrVersion & "（音声処理サーバー）"))
        Assert.That(lstLine, Has.Some.EqualTo("httpサーバーを開始しました"))
        Assert.That(lstLine, Has.Some.EqualTo("プログラムはお試し版モードで実行中です。"))
        Assert.AreEqual(mduCrypto.LicenceStsString(mduCrypto.eAUTHORIZ.None), AppHarness.OnUi(Function() AppHarness.MainForm.lblStatus.Text))
        Assert.IsNotNull(AppHarness.OnUi(Function() AppHarness.MainForm.btnReserve.Image))
        Assert.IsTrue(mduExcel.gOtameshiMode)
    End Sub

    ''' <summary>
    ''' The arguments are the process's own, so the test starts the runner again with them, in a
    ''' network of its own (port 8089) and a HOME of its own; the runner then runs this test alone,
    ''' whose name holds the first argument.
    ''' </summary>
    <Test>
    Public Sub StartArguments_1682hohe_ShowsDiagnosticView_StatusSetsButtons()
        ' Outer run: relaunch the runner and check only its summary.
        If Not Environment.GetCommandLineArgs().Contains(cDIAG_ARG) Then
            Dim sHome = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Directory.CreateDirectory(sHome)
            ' Mono's Windows Forms wakes its loop through the loopback card.
            Dim psi As New ProcessStartInfo("unshare", "-n sh -c 'ip link set lo up && exec mono ""$0"" ""$@""' """ & Reflection.Assembly.GetExecutingAssembly().Location & """ " & cDIAG_ARG & " status:4")
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            ' The child gets its own HOME, so what it writes under HOME lands in the temporary
            ' directory, not the outer run's.
            psi.EnvironmentVariables("HOME") = sHome
            Using proc = Process.Start(psi)
                Dim sOut = proc.StandardOutput.ReadToEnd()
                proc.WaitForExit()
                ' Passing sOut as the message prints the whole child output on failure.
                StringAssert.Contains("1 passed, 0 failed", sOut, sOut)
            End Using
            Directory.Delete(sHome, True)
            Return
        End If
        ' Inner run: the program started with the extra arguments.
        AppHarness.Start()
        Dim frmApp = AppHarness.MainForm
        Assert.That(AppHarness.Messages(), Has.Some.EqualTo("eAUTHORIZ:None, SettingsStatus:BuyReq"))
        Assert.That(AppHarness.Messages(), Has.Some.EqualTo(My.Settings.ApiUri))
        Assert.IsTrue(AppHarness.OnUi(Function() frmApp.btnImpLic.Visible AndAlso frmApp.btnBuyInfo.Visible AndAlso Not frmApp.btnBuy.Visible))
    End Sub

    ''' <summary>Only where tests/run.sh made the run a network of its own, with its card eth0-eth1.</summary>
    <Test>
    Public Sub NetworkCardDownAndUp_ShowsMessages()
        ' Set by tests/run.sh; elsewhere the test is ignored rather than taking the host's cards
        ' down.
        If Environment.GetEnvironmentVariable("WELROVIK_TEST_NETNS") <> "1" Then
            Assert.Ignore("the test run has no network of its own")
        End If
        AppHarness.Start()
        ' Finally brings the cards up again even if the down message never comes.
        Try
            SetCards("down")
            Assert.IsTrue(AppHarness.WaitFor(Function() AppHarness.MainForm.lstMessage.Items.Contains("エラー：ネットワーク接続が無効になりました。")))
        Finally
            SetCards("up")
        End Try
        Assert.IsTrue(AppHarness.WaitFor(Function() AppHarness.MainForm.lstMessage.Items.Contains("ネットワーク接続が有効になりました。")))
    End Sub

    Private Sub SetCards(sState As String)
        ' Each card is set in turn, waiting for each ip call.
        For Each sCard In {"eth0", "eth1"}
            Using proc = Process.Start("ip", "link set " & sCard & " " & sState)
                proc.WaitForExit()
            End Using
        Next
    End Sub

    <Test>
    Public Sub ReservedWords_OneWindowHoldingEveryWord_ScrollsToTheLast()
        AppHarness.Start()
        Dim frmApp = AppHarness.MainForm
        ' Returns dlgReserved after the click so two clicks can be compared by reference.
        Dim clickReserve = Function()
                               frmApp.btnReserve.PerformClick()
                               Return frmApp.dlgReserved
                           End Function
        Dim dlgWords = AppHarness.OnUi(clickReserve)
        Try
            ' A second click brings back the same window instead of opening another.
            Assert.AreSame(dlgWords, AppHarness.OnUi(clickReserve))
            Dim lstBox = dlgWords.ListBox1
            ' The items are objects with a field named word, read by reflection.
            Dim fldWord = lstBox.Items(0).GetType().GetField("word")
            Dim lstWord = AppHarness.OnUi(Function() lstBox.Items.Cast(Of Object).Select(Function(objItem) CStr(fldWord.GetValue(objItem))).ToList())
            Assert.AreEqual(37, lstWord.Count)
            Assert.AreEqual({"固定コマンド", "元に戻す"}, lstWord.Take(2))
            Assert.AreEqual(".", lstWord.Last())
            ' The last row, ぴりおど, can be scrolled into view.
            Dim bLastShown = AppHarness.OnUi(Function()
                                                 ' With the last row at the top, a bottom edge within
                                                 ' the client height means the row is fully visible.
                                                 lstBox.TopIndex = lstBox.Items.Count - 1
                                                 Return lstBox.GetItemRectangle(lstBox.Items.Count - 1).Bottom <= lstBox.ClientSize.Height
                                             End Function)
            Assert.IsTrue(bLastShown)
        Finally
            AppHarness.OnUi(Function()
                                dlgWords.Close()
                                Return 0
                            End Function)
        End Try
        ' Closing the window sets dlgReserved back to Nothing.
        Assert.IsNull(AppHarness.OnUi(Function() frmApp.dlgReserved))
    End Sub

    ''' <summary>Clicks the message list with the mouse, as the user does (xdotool), Ctrl held or not.</summary>
    Private Sub ClickMessages(bCtrl As Boolean)
        ' Point (20, 20) in the list's client area, turned into screen coordinates for xdotool.
        Dim ptCenter = AppHarness.OnUi(Function() AppHarness.MainForm.lstMessage.PointToScreen(New Drawing.Point(20, 20)))
        Dim sCmd = "mousemove " & ptCenter.X & " " & ptCenter.Y & If(bCtrl, " keydown ctrl click 1 keyup ctrl", " click 1")
        Using proc = Process.Start("xdotool", sCmd)
            proc.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' Reads the X clipboard through xclip, outside the program.
    ''' </summary>
    Private Function ClipboardText() As String
        Dim psi As New ProcessStartInfo("xclip", "-o -selection clipboard")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using proc = Process.Start(psi)
            Dim sText = proc.StandardOutput.ReadToEnd()
            proc.WaitForExit()
            Return sText
        End Using
    End Function

    <Test>
    Public Sub MessageList_CtrlClickCopiesEveryLine()
        AppHarness.Start()
        AppHarness.OnUi(Function()
                            Clipboard.SetDataObject("前の内容")
                            Return 0
                        End Function)
        ' A plain click must leave the clipboard as it was; 500 ms gives a copy time to happen
        ' before reading.
        ClickMessages(False)
        Thread.Sleep(500)
        Assert.AreEqual("前の内容", ClipboardText())
        ClickMessages(True)
        ' Expected copy: every line joined by CRLF, with a CRLF after the last.
        Dim sAll = String.Join(vbCrLf, AppHarness.Messages()) & vbCrLf
        Dim sCopied As String = Nothing
        ' Polls the clipboard up to 10 s; the last text read is the failure message.
        Assert.IsTrue(SpinWait.SpinUntil(Function()
                                             sCopied = ClipboardText()
                                             Return sCopied = sAll
                                         End Function, 10000), sCopied)
    End Sub

    ''' <summary>Sends a request as it stands (a client would drop "..") and returns the whole answer.</summary>
    Private Function RawGet(sPath As String) As String
        ' Raw TCP, so ".." reaches the server unchanged.
        Using objTcp As New Net.Sockets.TcpClient("localhost", CInt(SoundInServer.cSERVER_PORT))
            Dim objStream = objTcp.GetStream()
            ' HTTP/1.0, so the server can close the connection after its answer and ReadToEnd
            ' ends.
            Dim aryRequest = Text.Encoding.ASCII.GetBytes("GET " & sPath & " HTTP/1.0" & vbCrLf & "Host: localhost" & vbCrLf & vbCrLf)
            objStream.Write(aryRequest, 0, aryRequest.Length)
            Using objReader As New StreamReader(objStream, Text.Encoding.UTF8)
                Return objReader.ReadToEnd()
            End Using
        End Using
    End Function

    <Test>
    Public Sub BrowserPage_FilesOfWwwrootOnly()
        AppHarness.Start()
        Dim sRoot = Path.Combine(Application.StartupPath, "wwwroot")
        Dim sAnswer = RawGet("/index.html")
        StringAssert.StartsWith("HTTP/1.1 200", sAnswer)
        ' EndsWith skips the headers: the body must equal the file.
        StringAssert.EndsWith(File.ReadAllText(Path.Combine(sRoot, "index.html")), sAnswer)
        StringAssert.EndsWith(File.ReadAllText(Path.Combine(sRoot, "Scripts", "voice.js")), RawGet("/Scripts/voice.js"))
        ' A path leading out of wwwroot to the config file must get 400 and none of its content.
        sAnswer = RawGet("/../WelroVik.exe.config")
        StringAssert.StartsWith("HTTP/1.1 400", sAnswer)
        StringAssert.DoesNotContain("<configuration>", sAnswer)
    End Sub

    <Test>
    Public Sub ErrorLog_WrittenByDay_OldLogsDeleted()
        Dim sLogDir = Path.Combine(Application.StartupPath, "Log")
        mduLog.WriteErr("exception test: {0}, {1}", "エラー", 5)
        ' One log per day, named E plus today's yyyyMMdd.
        Dim sToday = Path.Combine(sLogDir, "E" & DateTime.Now.ToString("yyyyMMdd") & ".log")
        StringAssert.Contains(" exception test: エラー, 5" & Environment.NewLine, File.ReadAllText(sToday))
        ' Logs are kept five days.
        Dim sOld = Path.Combine(sLogDir, "E20000101.log")
        Dim sRecent = Path.Combine(sLogDir, "E20000102.log")
        File.WriteAllText(sOld, "")
        File.SetLastWriteTime(sOld, DateTime.Now.AddDays(-6))
        File.WriteAllText(sRecent, "")
        File.SetLastWriteTime(sRecent, DateTime.Now.AddDays(-4))
        Try
            mduLog.DeleteOldLogs()
            Assert.IsFalse(File.Exists(sOld))
            Assert.IsTrue(File.Exists(sRecent))
            Assert.IsTrue(File.Exists(sToday))
        Finally
            ' Deletes whichever file is left.
            File.Delete(sOld)
            File.Delete(sRecent)
        End Try
    End Sub
End Class
