' Main window of a local speech-processing HTTP server. On load it checks the install folder, runs
' the first-start agreement, starts SoundInServer and registers OnChgBtnEnbl as the license
' client's status callback. Text from the server, the license client and this form all goes
' through OnClntMsg into a short scrolling list. OnChgBtnEnbl turns the license result and eStatus
' flags into trial mode and button visibility. Timer1 handles deferred closing and a repeating
' license cycle, while tmrWatch keeps polling either the workbook watcher or the active-time
' limiter, depending on the command-line mode.
Imports System.Threading

Public Class frmMain
    ''' <summary>
    ''' Marker file appended to StartupPath. While it exists, Load treats the run as a first start,
    ''' and it is deleted only after the agreement is accepted and CheckAndAddHttpAlc returns True.
    ''' </summary>
    Public Const cFIRST_START_F As String = "\firstStart.dat"
    ''' <summary>
    ''' Created when the form is constructed and receives the form. Load calls Start, FormClosed
    ''' calls Stop, and RestartHttp calls both.
    ''' </summary>
    Public server = New SoundInServer(Me)
    ''' <summary>
    ''' Closed from FormClosing when set. Nothing in this form assigns it.
    ''' </summary>
    Public frmLic As frmLicMng = Nothing
    ''' <summary>
    ''' btnReserve_Click creates this modeless dialog once and only reactivates it on later clicks.
    ''' </summary>
    Public dlgReserved As dlgReservedWord = Nothing
    ''' <summary>今までの認証状態</summary>
    Public Shared Property gLastLicense As eAUTHORIZ = 255
    ''' <summary>
    ''' Counted in Timer1 ticks of 5000 ms, so 360 ticks is 1800 s. A full status re-evaluation
    ''' happens about every 30 minutes.
    ''' </summary>
    Private Const cTRIAL_LIM_CHK As Integer = 360
    Private Const CTITLE As String = "Excel聞き取り上手　{0}（音声処理サーバー）"
    ''' <summary>
    ''' Caption compared against btnBuy.Text. When they match, btnBuy imports a license instead of
    ''' requesting a purchase, TransferLic2 is set for the settings dialog, and Timer1 skips its
    ''' registration check.
    ''' </summary>
    Private Const cGET_LIC As String = "ライセンス取得"
    ''' <summary>
    ''' Counts Timer1 ticks, not seconds.
    ''' </summary>
    Private mCountSec As Integer = 0
    ''' <summary>
    ''' Set when startup must abort. Load returns at once and the next Timer1 tick closes the form,
    ''' so Close is never called from inside Load.
    ''' </summary>
    Private mbClosing As Boolean = False
    ''' <summary>
    ''' Keeps GetNotice to once per run, even though mCountSec passes 1 again in every cycle.
    ''' </summary>
    Private mGotNotice As Boolean = False
    ''' <summary>
    ''' Read only in FormClosed to decide whether to launch the restart script. OnQuitMsg and the
    ''' Timer1 closing path clear it.
    ''' </summary>
    Private mRestart As Boolean = False
    ''' <summary>バージョン（メジャーバージョン.マイナーバージョン._.ビルド番号として取得）</summary>
    Public Shared ReadOnly Property gStrVersion As String
        Get
            ' Read from the executing assembly's file on every access; nothing is cached.
            Dim fileinfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Return fileinfo.ProductVersion
        End Get
    End Property

    ''' <summary>
    ''' クライアントからメッセージ受信
    ''' </summary>
    Public Sub OnClntMsg(ByVal msg As String)
        ' Multi-line messages become separate list entries; empty lines are dropped.
        Dim aryStr As String() = msg.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        lstMessage.BeginUpdate()
        For Each line In aryStr
            ' Removes the oldest entry before adding once the count exceeds 20. With 21 items, one
            ' is removed and one added, so the list never grows past 21.
            If 20 < lstMessage.Items.Count Then
                lstMessage.Items.RemoveAt(0)
            End If
            lstMessage.Items.Add(line)
        Next line
        ' Selecting the last item scrolls it into view, and clearing the selection afterwards
        ' removes the highlight.
        lstMessage.SelectedIndex = lstMessage.Items.Count - 1
        lstMessage.EndUpdate()
        lstMessage.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' 終了メッセージ受信
    ''' </summary>
    Public Sub OnQuitMsg(ByVal msg As String)
        MessageBox.Show(msg)
        ' Closes without launching the restart script.
        mRestart = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' ボタンの提示状態を変更
    ''' </summary>
    Private Sub OnChgBtnEnbl(ByVal sts As eStatus)
        ' Queried again on every call, whether it comes from the license client's callback, Load,
        ' SetEventHandlerToMain or Timer1.
        Dim ret = GetLicenseStatus()
        ' A status that claims Permission without a valid license wipes the stored settings and
        ' license.
        If (sts And eStatus.Permission) = eStatus.Permission Then
            If Not (ret = eAUTHORIZ.Licen) Then
                ClearSettingsAndLicense()
            End If
        End If
        lblStatus.Text = LicenceStsString(ret)

        ' Runs only when the license result differs from the last call. The trial notice and the
        ' enabling of buttons and tmrBrowse therefore happen once per change, not on every
        ' periodic check.
        If Not (ret = gLastLicense) Then
            gLastLicense = ret
            If gCmdArg1 = cEDITOR_MODE Then
                OnClntMsg("Excelの代わりに NotePad または TeraPad へ入力します。")
            End If
            If Not (gLastLicense = eAUTHORIZ.Licen) Then
                Dim mes = "プログラムはお試し版モードで実行中です。" & vbCrLf
                If gCmdArg1 = cEDITOR_MODE Then
                    mes = mes & "　1日" & (20).ToString & "分まで利用できます。" & vbCrLf
                Else
                    mes = mes & "　入力できるセルの範囲は A1～ H8 に限られます。" & vbCrLf &
                        "　ExcelBookのファイル名には""お試し""の文字を含む必要があります。" & vbCrLf
                End If
                mes = mes & "　お試し版の制限を解除するにはライセンスを購入願います。"
                OnClntMsg(mes)
                ' Read by tmrWatch_Tick: in editor mode the active-time limiter runs only while
                ' this is True.
                gOtameshiMode = True
            Else
                gOtameshiMode = False
            End If
            btnSettings.Enabled = True
            btnBrowser.Enabled = True
            ' tmrBrowse is one-shot, so each license change launches the browser once.
            tmrBrowse.Enabled = True
        End If
        If ret = eAUTHORIZ.Licen Then
            ' A valid license replaces every other flag with Permission alone, so the purchase and
            ' import buttons below stay hidden.
            sts = eStatus.Permission
        End If

        btnBuyInfo.Visible = False
        btnBuy.Visible = False
        btnImpLic.Visible = False
        btnBuyInfo.Visible = False
        ' Flags are tested in order. For example, a status with both Payment and BuyReq shows
        ' import and info through the Payment branch, and the buy button appears only for statuses
        ' at or below Readied with neither flag.
        If Not (sts And eStatus.Permission) = eStatus.Permission Then
            If (sts And eStatus.Payment) = eStatus.Payment Then
                btnImpLic.Visible = True
                btnBuyInfo.Visible = True
            ElseIf (sts And eStatus.BuyReq) = eStatus.BuyReq Then
                btnImpLic.Visible = True
                btnBuyInfo.Visible = True
            ElseIf sts <= eStatus.Readied Then
                btnBuy.Visible = True
            End If
        End If
        ' Numeric comparison on eStatus. Statuses at or above Payment show the stored user ID.
        If sts >= eStatus.Payment Then
            txtUserId.Text = GetSettingsSerId9()
            lblUserId.Visible = True
            txtUserId.Visible = True
        Else
            lblUserId.Visible = False
            txtUserId.Visible = False
        End If

        Dim aryCmd As String() = System.Environment.GetCommandLineArgs()
        ' A fixed first command-line argument turns on a diagnostic view: the form is tinted and
        ' the license result, status and API URI are written to the list.
        If 2 <= aryCmd.Length Then
            If aryCmd(1) = "1682hohe" Then
                Me.BackColor = Color.MistyRose
                Dim mes = "eAUTHORIZ:" & ret.ToString & ", SettingsStatus:" & SettingsStatus.ToString
                mes = mes & vbCrLf & My.Settings.ApiUri
                OnClntMsg(mes)
            End If
        End If

    End Sub
    ''' <summary>
    ''' フォームの初期化処理
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' When the configured API URI lacks the expected address, Panel1 is tinted as a visible
        ' marker.
        If Not My.Settings.ApiUri.IndexOf("https://vendor.example/sound/index") >= 0 Then
            Panel1.BackColor = Color.LightPink
        End If
        ' Must run before anything below reads gCmdArg1.
        Call GetCmdArg1()
        AddHandler Microsoft.Win32.SystemEvents.PowerModeChanged, Sub() OnPowerModeChange()

        gMainForm = Me
        cLimitActiveTime.FMain = Me
        Call dlgUserDic.LoadDictionary() 'ユーザー辞書の読み込み
        Call CreateLineEndItems(True)

        ' The install is complete only if index.html and the Scripts folder exist under the web
        ' root and Newtonsoft.Json.dll sits beside the executable.
        Dim ok As Boolean = System.IO.File.Exists(SoundInServer.PathWwwRoot() & "\index.html")
        If Not System.IO.Directory.Exists(SoundInServer.PathWwwRoot() & "\Scripts") Then
            ok = False
        End If
        If Not System.IO.File.Exists(Application.StartupPath & "\Newtonsoft.Json.dll") Then
            ok = False
        End If
        ' A startup path containing ".zip" is checked first, so that message wins over the
        ' missing-files one.
        If Application.StartupPath.LastIndexOf(".zip") > 0 Then
            MessageBox.Show("zipファイルの中のexeファイルをダブルクリックして実行しないでください。" & vbCrLf &
                            "WelroVik" & gStrVersion & "フォルダーをzipファイルの外へ解凍" & vbCrLf &
                            "してから実行して下さい。")
            mbClosing = True
            Timer1.Interval = 100
            Timer1.Enabled = True
            Return
        ElseIf Not ok Then
            MessageBox.Show("VoceValue" & gStrVersion & "フォルダーの中からexeファイルのみを取り出して実行しないでください。" & vbCrLf &
                            "WelroVik.exeと同じフォルダーにhtmlファイル、dllファイルその他が必要です。" & vbCrLf &
                            "任意の場所にWelroVik.exeのショートカットを作成して、そこから実行もできます。")
            mbClosing = True
            Timer1.Interval = 100
            Timer1.Enabled = True
            Return
        End If

        Me.Text = String.Format(CTITLE, "")
        ' Keeps the server's mute flag in step with the checkbox's initial state.
        SoundInServer.gvIsMute = Me.chkMute.Checked
        If System.IO.File.Exists(Application.StartupPath & cFIRST_START_F) Then
            SettingsStatus = eStatus.Start
            Using dlg = New dlgLicAgree
                If dlg.ShowDialog() = DialogResult.OK Then
                    ' Settings from a previous install are upgraded once, before the license is
                    ' cleared.
                    If My.Settings.UpdateRequired Then
                        My.Settings.Upgrade()
                        My.Settings.UpdateRequired = False
                    End If
                    Call ClearSettingsAndLicense()
                    Try
                        ' If CheckAndAddHttpAlc returns False, the marker stays and the agreement
                        ' is shown again on the next start.
                        If clsWScript.CheckAndAddHttpAlc() Then
                            System.IO.File.Delete(Application.StartupPath & cFIRST_START_F)
                        End If
                    Catch ex As Exception
                        MessageBox.Show("Delete \firstStart.dat error.")
                        mbClosing = True
                        Timer1.Interval = 100
                        Timer1.Enabled = True
                        Return
                    End Try
                Else
                    lblUserId.Visible = False
                    txtUserId.Visible = False
                    btnBuyInfo.Visible = False
                    btnBuy.Visible = False
                    btnImpLic.Visible = False
                    btnBrowser.Visible = False
                    btnSettings.Visible = False
                    mbClosing = True
                    Timer1.Interval = 100
                    Timer1.Enabled = True
                    Return
                End If
            End Using
            ' Reached only on the accepted path.
            My.Settings.Save()
        End If
        gThrMsg = New delMessage(AddressOf OnClntMsg)
        OnClntMsg(String.Format(CTITLE, gStrVersion))
        Try
            ' Set before any license-client network calls below.
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12 Or Net.SecurityProtocolType.Tls
            gPcCode = GetSysInfo()
            gPcCodeAry = GetSysInfoAry(gPcCode)
            Call clsLicClnt.OnLoadMain(Me)
            SoundInServer.thrMsg = New delMessage(AddressOf OnClntMsg)
            ' The "+" wildcard prefix listens on the server port for any host name.
            server.Start("http://+:" & SoundInServer.cSERVER_PORT & "/")
            OnClntMsg("httpサーバーを開始しました")
            ' Registered after the server starts, so later status changes from the license client
            ' refresh this form.
            clsLicClnt.stsChanged = New degStatusEvent(AddressOf OnChgBtnEnbl)
            If gStatusArg2 IsNot Nothing Then
                ' A status passed on the command line overrides the stored one.
                SettingsStatus = CType(gStatusArg2, eStatus)
            End If
            OnChgBtnEnbl(SettingsStatus)
        Catch ex As Exception
            WriteErr("exception frmMain_Load: {0}", ex.Message)
        End Try
        degCopy = New degMessageEvent(AddressOf OnCopyClipBoard)

        AddHandler My.Computer.Network.NetworkAvailabilityChanged, AddressOf Me.OnNetworkAvailabilityChanged

        ' Because the counter starts at the limit, the first tick (after 100 ms) takes it to 361
        ' and runs a full re-evaluation. The next two ticks, 5 s apart, fetch the notice and check
        ' registration.
        mCountSec = cTRIAL_LIM_CHK
        Timer1.Interval = 100
        Timer1.Enabled = True
        tmrWatch.Enabled = True

    End Sub
    ''' <summary>
    ''' eStart Ver1.02をインストール
    ''' </summary>
    Private Sub InstallEStart()
        If dlgInstEStart.InstallCheck() Then
            Using dlg = New dlgInstEStart
                If dlg.ShowDialog() = DialogResult.OK Then
                    Try
                        ' Runs the installer silently and blocks the UI thread until it exits.
                        Dim prs = Process.Start("ESTARTsetup_insidetype_.exe", "/S CID_PLACEHOLDER CID_PLACEHOLDER__soft """" 0")
                        prs.WaitForExit()
                    Catch ex As Exception
                        WriteErr("exception frmMain.InstallEStart: {0}", ex.Message)
                    End Try
                End If
            End Using
        End If
    End Sub
    Public Sub SetEventHandlerToMain()
        ' Re-attaches the status callback and re-evaluates right away.
        clsLicClnt.stsChanged = New degStatusEvent(AddressOf OnChgBtnEnbl)
        OnChgBtnEnbl(SettingsStatus)
        ' The next tick after 100 ms runs a full re-evaluation. Timer1 is not enabled here, so
        ' this applies only while it is already running.
        mCountSec = cTRIAL_LIM_CHK
        Timer1.Interval = 100
    End Sub
    ''' <summary>
    ''' フォームの後処理
    ''' </summary>
    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' The server is stopped before the optional restart script from the license path is
            ' launched. Failures are only logged.
            server.Stop()
            If mRestart Then
                clsWScript.StartWsh(My.Settings.lisensePath & "Restart.vbs")
            End If
        Catch ex As Exception
            WriteErr("exception frmMain_FormClosed: {0}", ex.Message)
        End Try
    End Sub
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If frmLic IsNot Nothing Then
            frmLic.Close()
        End If
    End Sub
    ''' <summary>
    ''' 各種設定ダイアログの表示
    ''' </summary>
    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        Try
            Using dlg = New dlgRecogPara
                ' These two settings are captured before the dialog opens, so a change to either
                ' one prompts the user to reload the browser page.
                Dim isXLS As Boolean = My.Settings.KeepCellFormat
                Dim isCont As Boolean = My.Settings.continuous
                dlg.TransferLic2 = (btnBuy.Text = cGET_LIC)
                dlg.ShowDialog()
                If Not (isXLS = My.Settings.KeepCellFormat) Or Not (isCont = My.Settings.continuous) Then
                    MessageBox.Show("ブラウザーを再起動するか、" & vbCrLf &
                    "ブラウザーを選択してF5キーを押下、" & vbCrLf &
                    "またはブラウザー上部の回る矢印アイコンを" & vbCrLf &
                    "クリックして下さい。")
                End If
            End Using
        Catch ex As Exception
            WriteErr("exception btnSettings_Click: {0}", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' ブラウザ手動起動ボタンのクリック
    ''' </summary>
    Private Sub btnBrowser_Click(sender As Object, e As EventArgs) Handles btnBrowser.Click
        Try
            If Not StartBrowser() Then
                OnClntMsg("ブラウザを起動できませんでした。")
            End If
        Catch ex As Exception
            WriteErr("exception btnBrowser_Click: {0}", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' ブラウザの自動起動準備
    ''' </summary>
    Private Sub tmrBrowse_Tick(sender As Object, e As EventArgs) Handles tmrBrowse.Tick
        ' Disabled first so each enabling by OnChgBtnEnbl launches the browser only once.
        tmrBrowse.Enabled = False
        If Not StartBrowser() Then
            OnClntMsg("ブラウザを起動できませんでした。")
        End If
    End Sub
    ''' <summary>
    ''' デバック用ボタンのクリック
    ''' </summary>
    Private Sub btnDebug_Click(sender As Object, e As EventArgs) Handles btnDebug.Click
    End Sub
    ''' <summary>
    ''' デバック用ボタンのクリック
    ''' </summary>
    Private Sub btnDebug2_Click(sender As Object, e As EventArgs) Handles btnDebug2.Click
    End Sub
    ''' <summary>
    ''' 購入情報ボタンのクリック
    ''' </summary>
    Private Sub btnBuyInfo_Click(sender As Object, e As EventArgs) Handles btnBuyInfo.Click
        Dim strFurikomi As String = clsLicClnt.CreateFurikomiMsg()
        dlgMsgBox.ShowMsg("銀行振込情報", strFurikomi, False)
    End Sub
    ''' <summary>ネットワークのステータス変化捕捉</summary>
    Private Sub OnNetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Devices.NetworkAvailableEventArgs)
        If e.IsNetworkAvailable = True Then
            OnClntMsg("ネットワーク接続が有効になりました。")
        Else
            OnClntMsg("エラー：ネットワーク接続が無効になりました。")
        End If
    End Sub
    ''' <summary>パワーモード（サスペンドから復帰）変化捕捉</summary>
    Public Sub OnPowerModeChange()
    End Sub
    Private Sub btnReserve_Click(sender As Object, e As EventArgs) Handles btnReserve.Click
        If dlgReserved Is Nothing Then
            dlgReserved = New dlgReservedWord()
            dlgReserved.fMain = Me
            dlgReserved.Show(Me)
        Else
            dlgReserved.Activate()
        End If
    End Sub
    ''' <summary>
    ''' Excelシートのウォッチタイマー処理
    ''' </summary>
    Private Sub tmrWatch_Tick(sender As Object, e As EventArgs) Handles tmrWatch.Tick
        ' Stopped while the work runs so ticks cannot pile up, then restarted at the end.
        tmrWatch.Enabled = False
        If Not gCmdArg1 = cEDITOR_MODE Then
            ' Outside editor mode the workbook watcher runs on every tick, whatever the trial
            ' state.
            WatchExcelOpen()
        ElseIf gOtameshiMode Then
            cLimitActiveTime.OnTimerTick(tmrWatch, sender, e)
        End If
        tmrWatch.Enabled = True
    End Sub
    ''' <summary>
    ''' クリップボードへのコピー
    ''' </summary>
    Public Sub OnCopyClipBoard(ByVal value As String)
        Clipboard.SetDataObject(value)
    End Sub
    Private Sub lstMessage_MouseClick(sender As Object, e As MouseEventArgs) Handles lstMessage.MouseClick
        ' Ctrl+click copies every list line to the clipboard, each followed by CRLF.
        If ((Control.ModifierKeys And Keys.Control) = Keys.Control) Then
            Dim strMsg As String = ""
            For Each ln As String In Me.lstMessage.Items
                strMsg = strMsg & ln & vbCrLf
            Next
            Clipboard.SetDataObject(strMsg)
        End If
    End Sub
    ''' <summary>ユーザー辞書ダイアログ</summary>
    Private Sub btnDic_Click(sender As Object, e As EventArgs) Handles btnDic.Click
        Using dlg = New dlgUserDic()
            dlg.ShowDialog(Me)
        End Using
    End Sub
    ''' <summary>ミュート状態の変化</summary>
    Private Sub chkMute_CheckedChanged(sender As Object, e As EventArgs) Handles chkMute.CheckedChanged
        If chkMute.Checked Then
            chkMute.Text = "再開"
            Panel1.BackColor = SystemColors.ControlDark
            lstMessage.BackColor = SystemColors.ButtonFace
        Else
            chkMute.Text = "一時停止"
            Panel1.BackColor = SystemColors.ButtonFace
            lstMessage.BackColor = SystemColors.Window
        End If
        ' The server reads this shared flag. The colours above only show the paused state.
        SoundInServer.gvIsMute = chkMute.Checked
    End Sub

#Region "http does not respond Kill process"
    Private Async Function RestartHttp() As Task
        If My.Settings.RestartHttp Then
            Try
                ' Stop, start and the browser restart run on a worker thread with short pauses
                ' between them. Failures are logged, and the message below appears only on
                ' success.
                Await Task.Run(Sub()
                                   server.Stop()
                                   Thread.Sleep(100)
                                   server.Start("http://+:" & SoundInServer.cSERVER_PORT & "/")
                                   StopBrowser()
                                   Thread.Sleep(200)
                                   StartBrowser()
                               End Sub)
                OnClntMsg("httpサーバーを再起動しました")
            Catch ex As Exception
                WriteErr("exception frmMain.RestartHttp: {0}", ex.Message)
            End Try
        End If
    End Function
#End Region

#Region "Trial Count 1Sec"
    Private Async Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Disabled for the whole handler so an awaited CheckRegisterd cannot overlap the next
        ' tick, then re-enabled at the end.
        Timer1.Enabled = False
        If mbClosing Then
            mRestart = False
            Me.Close()
            Return
        Else
            ' After the first short tick, every later tick is 5000 ms apart.
            Timer1.Interval = 5000
            mCountSec += 1
            ' Counter 1 fetches the notice and 2 checks registration. Values 3 to 359 do nothing,
            ' and 360 or more resets to 0 with a status refresh and old-log cleanup.
            If mCountSec < cTRIAL_LIM_CHK Then
                If mCountSec = 1 Then
                    If Not mGotNotice Then
                        mGotNotice = True
                        clsLicClnt.GetNotice()
                    End If
                ElseIf mCountSec = 2 Then
                    ' The registration check is skipped when a status came from the command line,
                    ' when the buy button is in license-import mode, or when the status is already
                    ' at or beyond Payment.
                    If gStatusArg2 Is Nothing _
                      AndAlso Not btnBuy.Text = cGET_LIC _
                      AndAlso Not (SettingsStatus >= eStatus.Payment) Then
                        Await clsLicClnt.CheckRegisterd(Nothing)  '第２のライセンスの値を更新
                    End If
                End If
            Else
                mCountSec = 0
                Call OnChgBtnEnbl(SettingsStatus)
                Call mduLog.DeleteOldLogs()
            End If
        End If
        Timer1.Enabled = True
    End Sub
#End Region

#Region "Start Dialog From Start Dialog"
    ''' <summary>
    ''' 購入申し込みボタン
    ''' </summary>
    Private Async Sub btnBuy_Click(sender As Object, e As EventArgs) Handles btnBuy.Click
        Try
            If btnBuy.Text = cGET_LIC Then
                ' A successful import closes the form. mRestart is left unchanged, so the restart
                ' script runs only if it was already True.
                Dim b = Await clsLicClnt.RegImportedLicense()
                If b Then
                    Me.Close()
                End If
            Else
                Await clsLicClnt.BuyRequest(Me)
            End If
        Catch ex As Exception
            WriteErr("exception btnBuy_Click: {0}", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' ライセンスのダウンロード
    ''' </summary>
    Private Async Sub btnImpLic_Click(sender As Object, e As EventArgs) Handles btnImpLic.Click
        Try
            ' Failures from the download are logged, not shown.
            Await clsLicClnt.DownloadLicense()
        Catch ex As Exception
            WriteErr("exception btnImpLic_Click: {0}", ex.Message)
        End Try
    End Sub
#End Region
End Class
