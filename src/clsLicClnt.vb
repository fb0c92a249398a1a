Imports System.Net.Http
Imports Newtonsoft.Json

''' <summary>
''' ライセンス・販売サーバー（My.Settings.ApiUri）のクライアント。
''' 要求は method と users（この利用者）を持つ Response、応答は Response を JSON で POST する。
''' 応答の error か exception が空でなければ拒否で、その理由を利用者に示す（owner が無ければログへ）。
''' </summary>
Public Class clsLicClnt
    ''' <summary>
    ''' The price text appears only in the transfer message built by CreateFurikomiMsg.
    ''' </summary>
    Private Const cPRICE As String = "3,300円"
    ''' <summary>
    ''' One shared client serves every Request, so connections are reused across calls.
    ''' </summary>
    Private Shared ReadOnly mHttp As New HttpClient()
    ''' <summary>
    ''' Stays Nothing until OnLoadMain runs. Until then NotifyStatus does nothing, and GetLicense
    ''' has no owner, so its errors go to the log.
    ''' </summary>
    Private Shared mFrm As frmMain = Nothing
    ''' <summary>状態の変化の通知先（frmMain.OnChgBtnEnbl）</summary>
    Public Shared stsChanged As degStatusEvent

    ''' <summary>メイン画面を覚える（通知はそのスレッドで行う）</summary>
    Public Shared Sub OnLoadMain(frm As frmMain)
        mFrm = frm
    End Sub

    ''' <summary>新しい状態をメイン画面のスレッドで stsChanged へ渡す（呼び出し元の処理が終わってから）</summary>
    Public Shared Sub NotifyStatus(sts As eStatus)
        ' Without a handler or a form to marshal onto, the change is dropped. Callers have already
        ' saved SettingsStatus, so only the notice is lost.
        If stsChanged Is Nothing OrElse mFrm Is Nothing Then Return
        ' BeginInvoke queues the call on the form's UI thread and returns at once, so the caller
        ' finishes before the handler runs.
        mFrm.BeginInvoke(stsChanged, sts)
    End Sub

    ''' <summary>お知らせ（1行ずつ "NNNN 本文"）を取得し、新しいものをメッセージ欄へ出す</summary>
    Public Shared Async Sub GetNotice()
        Try
            ' Request throws on a rejection, so the Catch handles server refusals as well as
            ' connection failures.
            Dim res = Await Request("notice")
            ' Appending "" turns a Nothing result into an empty string. Lines may end in CRLF or
            ' LF, and blank lines are dropped.
            For Each line In (res.result & "").Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                ' A line of 5 characters or fewer cannot hold "NNNN " plus text. SaveNewNotice
                ' runs for every longer line, even when gThrMsg is Nothing.
                If line.Length > 5 AndAlso SaveNewNotice(line) AndAlso gThrMsg IsNot Nothing Then
                    ' Substring(5) drops the number and its space, so "0012 Maintenance" shows as
                    ' "Maintenance".
                    mFrm.Invoke(gThrMsg, line.Substring(5))
                End If
            Next
        Catch ex As Exception
            Report(Nothing, ex)
        End Try
    End Sub

    ''' <summary>サーバーに記録されたこの利用者の状態を SettingsStatus に保存して通知する</summary>
    ''' <param name="owner">メッセージの親画面。Nothing ならメッセージはログへ</param>
    Public Shared Async Function CheckRegisterd(owner As Form) As Task(Of Boolean)
        Try
            Dim res = Await Request("status")
            ' The status comes from the first user entry, read as an integer flag set.
            SettingsStatus = CType(CInt(res.users(0).status), eStatus)
            ' 購入申込の後なら、BuyRequest と同じく利用者番号と振込口座も保存する
            If Not String.IsNullOrEmpty(res.seri_id) Then
                SettingsSerId = res.seri_id
            End If
            If Not String.IsNullOrEmpty(res.users(0).koza_bango) Then
                My.Settings.KozaBango = res.users(0).koza_bango
            End If
            ' Saving before NotifyStatus means the handler sees settings that are already
            ' persisted.
            My.Settings.Save()
            NotifyStatus(SettingsStatus)
            Return True
        Catch ex As Exception
            Report(owner, ex)
            Return False
        End Try
    End Function

    ''' <summary>購入申込（dlgBuy で氏名を入力）。利用者番号と振込口座を保存し、状態に BuyReq を加える</summary>
    Public Shared Async Function BuyRequest(owner As Form) As Task(Of Boolean)
        Using dlg As New dlgBuy
            ' On Cancel the server is never contacted.
            If dlg.ShowDialog(owner) <> DialogResult.OK Then Return False
        End Using
        Try
            Dim res = Await Request("buy")
            ' Unlike CheckRegisterd, these are overwritten unconditionally.
            SettingsSerId = res.seri_id
            My.Settings.KozaBango = res.users(0).koza_bango
            ' Or adds the flag and keeps the other status bits.
            SettingsStatus = SettingsStatus Or eStatus.BuyReq
            My.Settings.Save()
            NotifyStatus(SettingsStatus)
            Return True
        Catch ex As Exception
            Report(owner, ex)
            Return False
        End Try
    End Function

    ''' <summary>移行したライセンスを登録する。True なら画面を閉じる</summary>
    Public Shared Function RegImportedLicense() As Task(Of Boolean)
        Return GetLicense("import")
    End Function

    ''' <summary>このPCのライセンスを取得する。許可された時だけライセンスファイルを保存する</summary>
    Public Shared Function DownloadLicense() As Task(Of Boolean)
        Return GetLicense("license")
    End Function

    ''' <summary>銀行振込情報の文</summary>
    Public Shared Function CreateFurikomiMsg() As String
        Return "下記の口座へ " & cPRICE & " をお振込み下さい。" & vbCrLf &
            "振込先：" & My.Settings.KozaBango & vbCrLf &
            "ご依頼人名：" & GetSettingsSerId9() & " " & SettingsShimei & vbCrLf &
            "（お名前の前にユーザーIDを付けて下さい。）"
    End Function

    Private Shared Async Function GetLicense(method As String) As Task(Of Boolean)
        Try
            ' The reply body is discarded; only a rejection, raised as an exception, matters here.
            Await Request(method)
            ' If the file is not saved, Permission is not added and nothing is saved.
            If Not SaveLicFile() Then Return False
            SettingsStatus = SettingsStatus Or eStatus.Permission
            My.Settings.Save()
            NotifyStatus(SettingsStatus)
            Return True
        Catch ex As Exception
            Report(mFrm, ex)
            Return False
        End Try
    End Function

    ''' <summary>要求を送り応答を返す。拒否は理由をメッセージとする例外になる</summary>
    Private Shared Async Function Request(method As String) As Task(Of Response)
        ' Every request carries exactly one user entry, built from the settings.
        Dim req As New Response With {.method = method, .users = {UserDtFromSettings()}}
        Dim body As New StringContent(JsonConvert.SerializeObject(req), Text.Encoding.UTF8, "application/json")
        Using ans = Await mHttp.PostAsync(My.Settings.ApiUri, body)
            Dim res = JsonConvert.DeserializeObject(Of Response)(Await ans.Content.ReadAsStringAsync())
            ' error and exception are joined, so either one being non-empty rejects the call, and
            ' the message shows both.
            If Not String.IsNullOrEmpty(res.error & res.exception) Then Throw New Exception(res.error & res.exception)
            Return res
        End Using
    End Function

    Private Shared Sub Report(owner As Form, ex As Exception)
        Dim msg = ex.Message
        ' Connection failures and timeouts get a fixed text plus the URI. Server rejections keep
        ' their own message.
        If TypeOf ex Is HttpRequestException OrElse TypeOf ex Is TaskCanceledException Then
            msg = "ライセンスサーバーに接続できませんでした。" & vbCrLf & My.Settings.ApiUri
        End If
        If owner Is Nothing Then
            WriteErr("clsLicClnt: {0}", msg)
        Else
            MessageBox.Show(owner, msg, "ライセンス")
        End If
    End Sub
End Class
