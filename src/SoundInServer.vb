Imports Newtonsoft.Json
' Webサーバー

Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Net.Http
Imports System.Net.WebSockets
Imports System.Threading

Public Class SoundInServer
    Public Const cSERVER_PORT As String = "8089"

    ''' <summary>
    ''' A client that posts parameter1 text starting with this prefix is reporting a recognition
    ''' failure; ProcessPostRequest strips the prefix and maps the rest through ConvertErrMsg.
    ''' </summary>
    Private Const cRECOG_ERR As String = "Speech recognition error :"

    Private listener As HttpListener
    ''' <summary>
    ''' Notify hands messages to this delegate on the thread of mCtrl; while it is Nothing, messages
    ''' are dropped.
    ''' </summary>
    Public Shared thrMsg As delMessage ''thrMsg(メッセージ)をコールする関数

    ''' <summary>
    ''' Shared, so the form passed to the most recently constructed server receives every
    ''' notification.
    ''' </summary>
    Public Shared mCtrl As Windows.Forms.Control

    ''' <summary>
    ''' While True, recognized text posts get a paused reply instead of reaching the editor or
    ''' Excel.
    ''' </summary>
    Public Shared gvIsMute As Boolean = False

    ''' <summary>
    ''' Shared across all requests: each text post replaces every bit from its two hex digits, and
    ''' each inpmode_req only sets or clears Continuous.
    ''' </summary>
    Private Shared modeFlags As mduExcel.eMODE_FLAG = mduExcel.eMODE_FLAG.NumberOnly Or mduExcel.eMODE_FLAG.RemoveSpace

    Private Shared appDirUri As Uri = New Uri(AppDomain.CurrentDomain.BaseDirectory)
    ''' <summary>
    ''' PathWwwRoot returns a full path, so combining it with appDirUri yields that path; LocalPath
    ''' turns the file URI back into a Windows path. Shared initializers run once, so later changes
    ''' to the setting are not seen.
    ''' </summary>
    Private Shared wwwrootUri As Uri = New Uri(appDirUri, PathWwwRoot)
    Private Shared wwwroot As String = wwwrootUri.LocalPath

    Sub New(ctl As Form)
        mCtrl = ctl
    End Sub


    Public Shared Function PathWwwRoot() As String
        ' GetFullPath resolves any ".." in the setting against the startup folder.
        Return Path.GetFullPath(Application.StartupPath & "\" & My.Settings.wwwroot)
    End Function

    ''' <summary>
    ''' Each prefix must follow HttpListener syntax, ending in "/". Start opens the listener and
    ''' queues the first accept; OnRequested keeps the chain going.
    ''' </summary>
    Public Sub Start(ParamArray prefixes As String())
        listener = New HttpListener()

        For Each prefix As String In prefixes
            listener.Prefixes.Add(prefix)
        Next

        listener.Start()
        listener.BeginGetContext(New AsyncCallback(AddressOf OnRequested), Nothing)
    End Sub

    ''' <summary>
    ''' Handlers are tried in order GET, POST, WebSocket; each returns False to pass the request on.
    ''' </summary>
    Private Sub OnRequested(ar As IAsyncResult)
        ' Stop completes the pending accept, so this callback still runs; returning here keeps
        ' EndGetContext off the stopped listener.
        If Not listener.IsListening Then
            Return
        End If

        Dim context As HttpListenerContext = listener.EndGetContext(ar)
        ' Queuing the next accept before handling lets several requests be served at once.
        listener.BeginGetContext(New AsyncCallback(AddressOf OnRequested), listener)

        Try
            If ProcessGetRequest(context) Then
                Return
            End If

            If ProcessPostRequest(context) Then
                Return
            End If

            If ProcessWebSocketRequest(context) Then
                Return
            End If
        Catch ex As Exception
            ' An exception from any handler becomes a 500 response carrying the exception text.
            ReturnInternalError(context.Response, ex)
        End Try
    End Sub

    Private Shared Function CanAccept(expected As HttpMethod, requested As String) As Boolean
        Return String.Equals(expected.Method, requested, StringComparison.CurrentCultureIgnoreCase)
    End Function
    Private Shared Function ProcessGetRequest(context As HttpListenerContext) As Boolean
        Dim request As HttpListenerRequest = context.Request
        Dim httpResponse As HttpListenerResponse = context.Response

        ' WebSocket upgrades also arrive as GET, so they are passed on to ProcessWebSocketRequest.
        If Not CanAccept(HttpMethod.Get, request.HttpMethod) OrElse request.IsWebSocketRequest Then
            Return False
        End If

        httpResponse.StatusCode = HttpStatusCode.OK
        ' RawUrl keeps any query string and escapes, and all of it is used as the file path.
        Dim relativePath As String = request.RawUrl
        If relativePath = "/index.html" Then
            Notify("ブラウザー開始")
        End If
        Try
            ' A missing file or a path outside the root lands in the Catch and becomes a 400
            ' carrying the exception message.
            Dim localPath As String = ResolveLocalPath(relativePath)
            Dim buffer As Byte() = File.ReadAllBytes(localPath)
            httpResponse.StatusCode = HttpStatusCode.OK
            ' Every file is labeled text/html in UTF-8, whatever its extension.
            httpResponse.ContentType = "text/html; charset=UTF-8"
            httpResponse.Headers.Add("Cache-Control", "private")
            httpResponse.ContentLength64 = buffer.Length

            Dim outStream As Stream = httpResponse.OutputStream
            outStream.Write(buffer, 0, buffer.Length)
            outStream.Close()
        Catch ex As Exception
            httpResponse.StatusCode = HttpStatusCode.BadRequest
            Dim buffer As Byte() = Encoding.UTF8.GetBytes(ex.Message)
            httpResponse.OutputStream.Write(buffer, 0, buffer.Length)
        End Try

        httpResponse.Close()

        Return True
    End Function

    ''' <summary>
    ''' Example: with wwwroot "C:\app\www", "/index.html" gives "C:\app\www\index.html", but
    ''' "/../x.txt" gives "C:\app\x.txt", which fails the prefix test and throws. basePath ends in
    ''' "\", so a sibling such as "C:\app\www2" fails too.
    ''' </summary>
    Private Shared Function ResolveLocalPath(relativePath As String) As String
        Dim basePath As String = Path.GetFullPath(wwwroot.TrimEnd("\"c) & "\")
        Dim fullPath As String = Path.GetFullPath(wwwroot + relativePath.Replace("/", "\"))
        If Not fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException()
        End If
        Return fullPath
    End Function

    Private Shared Function ProcessPostRequest(context As HttpListenerContext) As Boolean
        Dim request As HttpListenerRequest = context.Request
        Dim httpResponse As HttpListenerResponse = context.Response

        If Not CanAccept(HttpMethod.Post, request.HttpMethod) Then
            Return False
        End If

        ' The body is one of two forms, "parameter1=" text or "inpmode_req="; any other body gets
        ' the default error reply.
        Dim body As String
        ' Read the entire request body:
        Using reader = New StreamReader(context.Request.InputStream)
            body = reader.ReadToEnd()
        End Using
        Dim rtnMsg As String = "POST DATA エラー"

        If body.IndexOf("parameter1=") = 0 Then
            Dim inputStr As String = body.Substring("parameter1=".Length)
            ' Only %XX escapes are decoded; a "+" stays a plus.
            inputStr = Uri.UnescapeDataString(inputStr)
            inputStr = inputStr.Replace("!", " ")
            If inputStr.IndexOf(cRECOG_ERR) = 0 Then
                ' The added space keeps Substring in range when the text is exactly the prefix.
                ' Example: "Speech recognition error :network" gives "network", which
                ' ConvertErrMsg turns into the network message.
                rtnMsg = (inputStr & " ").Substring(cRECOG_ERR.Length).Trim
                rtnMsg = ConvertErrMsg(rtnMsg)
            ElseIf inputStr.Length >= 3 Then
                ' Text shorter than 3 characters, or without "^" as its third character, keeps the
                ' default error reply.
                If inputStr(2) = "^"c Then
                    ' The first two characters are hex flags; "05^abc" sets modeFlags to 5.
                    ' Non-hex digits make Convert throw, and OnRequested replies 500.
                    modeFlags = CType(Convert.ToInt32(inputStr.Substring(0, 2), 16), mduExcel.eMODE_FLAG)
                    inputStr = inputStr.Replace("。", "")
                    ' "。" is removed first, so a post of only the 3-character header, or one
                    ' holding nothing else, gets an empty reply.
                    If inputStr.Length = 3 Then
                        rtnMsg = ""
                    Else
                        'データ処理
                        If gvIsMute Then
                            rtnMsg = "'一時停止中です。"
                        ElseIf mduEditorCtl.gCmdArg1 = mduEditorCtl.cEDITOR_MODE Then
                            If cLimitActiveTime.Available Then
                                rtnMsg = mduEditorCtl.CopyToEditor(inputStr.Substring(3), modeFlags)
                            Else
                                rtnMsg = "お試し版モードでの Notepad,TeraPad 編集時間の制限：1日" & (20).ToString & "分を超えました。"
                            End If
                        Else
                            ' A non-empty status from XlWindowStatus is returned as is; only an
                            ' empty one lets OperateExcel receive the text after the header.
                            rtnMsg = mduExcel.XlWindowStatus()
                            If rtnMsg = "" Then
                                rtnMsg = mduExcel.OperateExcel(inputStr.Substring(3), modeFlags)
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf body.IndexOf("inpmode_req=") = 0 Then
            ' This change persists in the shared modeFlags until the next text post replaces all
            ' bits.
            If mduEditorCtl.gCmdArg1 = mduEditorCtl.cEDITOR_MODE Or My.Settings.continuous Then
                modeFlags = modeFlags Or mduExcel.eMODE_FLAG.Continuous
            Else
                modeFlags = modeFlags And Not mduExcel.eMODE_FLAG.Continuous
            End If
            Dim inpmode As New InputModes(modeFlags)
            ' Editor mode overrides the flags, always reporting Number 0 and KeepCellFormat 1.
            If mduEditorCtl.gCmdArg1 = mduEditorCtl.cEDITOR_MODE Then
                inpmode.Number = 0
                inpmode.KeepCellFormat = 1
            End If
            ' Example: with the default flags, the KeepCellFormat setting off and neither editor
            ' mode nor the continuous setting, Number and RemoveSpace are 1 and the other fields
            ' 0.
            rtnMsg = JsonConvert.SerializeObject(inpmode)
        End If

        httpResponse.StatusCode = HttpStatusCode.OK
        Using writer = New StreamWriter(httpResponse.OutputStream, Encoding.UTF8)
            writer.WriteLine(rtnMsg)
        End Using

        httpResponse.Close()

        Return True
    End Function

    ''' <summary>
    ''' AcceptWebSocketAsync blocks this thread-pool thread until the handshake ends; the receive
    ''' loop then runs on its own and this returns True at once.
    ''' </summary>
    Private Shared Function ProcessWebSocketRequest(context As HttpListenerContext) As Boolean
        If Not context.Request.IsWebSocketRequest Then
            Return False
        End If

        Dim webSocketContext As HttpListenerWebSocketContext = context.AcceptWebSocketAsync(Nothing).Result
        Dim socket As WebSocket = webSocketContext.WebSocket

        ' onMessage is an Action, so the Task from SendAsync is dropped and each echo is not
        ' awaited.
        ProcessReceivedMessage(socket, Function(message As String)
                                           Return socket.SendAsync(New ArraySegment(Of Byte)(Encoding.UTF8.GetBytes("you have sent message:" & message)), WebSocketMessageType.Text, True, CancellationToken.None)
                                       End Function)

        Return True

    End Function

    ''' <summary>
    ''' As an Async Sub it returns to its caller at the first Await; the rest runs as receives
    ''' complete.
    ''' </summary>
    Private Shared Async Sub ProcessReceivedMessage(socket As WebSocket, onMessage As Action(Of String))
        ' The 1024-byte buffer is reused for every receive, while msData gathers the pieces of one
        ' message.
        Dim buffer As Byte() = New Byte(1024 - 1) {}
        Dim segment As New ArraySegment(Of Byte)(buffer)
        Dim msData As New MemoryStream()

        Try
            While socket.State = WebSocketState.Open
                Dim result As WebSocketReceiveResult = Await socket.ReceiveAsync(segment, CancellationToken.None)

                ' Binary frames are read and discarded; a close frame ends the loop by changing
                ' the socket state.
                If result.MessageType = WebSocketMessageType.Text Then
                    ' A message longer than the buffer comes in several parts; it is decoded once whole.
                    msData.Write(buffer, 0, result.Count)
                    If result.EndOfMessage Then
                        Dim message As String = Encoding.UTF8.GetString(msData.ToArray())
                        ' Resetting the length empties the stream for the next message.
                        msData.SetLength(0)
                        onMessage(message)
                    End If
                End If
            End While
            ' Answering the peer's close frame completes the closing handshake.
            If socket.State = WebSocketState.CloseReceived Then
                Await socket.CloseOutputAsync(WebSocketCloseStatus.NormalClosure, "", CancellationToken.None)
            End If
        Catch ex As WebSocketException
            ' The client went away without closing; the connection just ends.
        Finally
            socket.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The full exception text, stack included, goes to the client as plain text. If writing fails,
    ''' for example because a handler already closed the response, Abort drops the connection.
    ''' </summary>
    Private Shared Sub ReturnInternalError(httpResponse As HttpListenerResponse, cause As Exception)
        Notify(cause.Message)
        httpResponse.StatusCode = HttpStatusCode.InternalServerError
        httpResponse.ContentType = "text/plain"

        Try
            Using writer = New StreamWriter(httpResponse.OutputStream, Encoding.UTF8)
                writer.Write(cause.ToString())
            End Using

            httpResponse.Close()
        Catch ex As Exception
            Notify(ex.Message)
            httpResponse.Abort() ' HttpListener が落ちてしまう場合があるので Abort を呼ぶ
        End Try
    End Sub

    ''' <summary>
    ''' Safe to call before Start; the pending accept callback then meets the IsListening check in
    ''' OnRequested.
    ''' </summary>
    Public Sub [Stop]()
        If listener Is Nothing Then
            Return
        End If

        listener.[Stop]()
        listener.Close()
    End Sub

    ''' <summary>
    ''' BeginInvoke posts the message to the UI thread without waiting; any failure, such as a form
    ''' without a handle, is swallowed and the message is lost.
    ''' </summary>
    Public Shared Sub Notify(msg As String)
        Try
            If thrMsg IsNot Nothing Then
                mCtrl.BeginInvoke(thrMsg, msg)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Two known codes map to fixed Japanese text; any other gets " error" appended, so "abc"
    ''' becomes "abc error".
    ''' </summary>
    Private Shared Function ConvertErrMsg(rtnMsg As String) As String
        If rtnMsg = "network" Then
            rtnMsg = "ネットワークに接続できません"
        ElseIf rtnMsg = "not-allowed" Then
            rtnMsg = "マイクの使用を許可して下さい"
        Else
            rtnMsg &= " error"
        End If
        Return rtnMsg
    End Function

End Class
