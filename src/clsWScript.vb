' Runs VBScript files through CScript.exe and checks the URL reservation for the local http server
' port. ExecWsh starts the script, drains standard output and standard error on two reader
' threads, and leaves the text in the shared mOutStr and mErrStr. CheckAndAddHttpAlc lists the
' reservations and searches the output for the port. If the port is missing, it runs the add
' script, waits, and lists again, then stores the result in settings. The process and result
' strings are shared fields, so calls to ExecWsh must not overlap.
Imports System.Diagnostics
Imports System.IO
Imports System.Threading

Public Class clsWScript
    Public Const cVBS_LIST_ALC As String = "listAlc.vbs"
    Public Const cVBS_ADD_ALC As String = "addAlc.vbs"
    Public Const cVBS_DEL_ALC As String = "delAlc.vbs"
    Public Const cURL_ALC_OK As String = "OK"
    Public Shared mOutStr As String
    Public Shared mErrStr As String
    Private Shared mPro As Process

    '=============================
    '=== ＵＲＬ予約実行権を追加するWSHを実行して実行を確認
    Public Shared Function CheckAndAddHttpAlc() As Boolean
        Dim bRc As Boolean = False
        ' A stored OK flag skips running any script on later starts.
        If My.Settings.UrlAlcOk = cURL_ALC_OK Then
            Return True
        End If
        ' ｈｔｔｐ.ｓｙｓのポート８０８９の実行権限が有効かどうかを確認
        ExecWsh(cVBS_LIST_ALC)
        ' This is a plain substring search. A failed ExecWsh leaves mOutStr empty, so a failed run
        ' counts the same as an absent port.
        If mOutStr.IndexOf(SoundInServer.cSERVER_PORT) < 0 Then
            MessageBox.Show("本ソフトウェアを使用するにはローカルhttpサーバー機能を有効にする必要かあります。" & vbCrLf & "次の画面でデバイスに変更を加えることを許可して下さい。")
            ' ｈｔｔｐ.ｓｙｓのポート８０８９に実行権限を設定
            ExecWsh(cVBS_ADD_ALC)
            Thread.Sleep(2000)
            ExecWsh(cVBS_LIST_ALC)
            If mOutStr.IndexOf(SoundInServer.cSERVER_PORT) < 0 Then
                MessageBox.Show("処理がキャンセルされたかまたはエラーが発生しました。" & vbCrLf & "エラーが発生する場合はセキュリティーソフトを停止してから" & _
                                vbCrLf & "本ソフトを再起動してみて下さい。")
                ' Clearing the flag makes the next call repeat the whole check and prompt.
                My.Settings.UrlAlcOk = ""
            Else
                MessageBox.Show("httpサーバー機能が有効になりました。")
                My.Settings.UrlAlcOk = cURL_ALC_OK
                bRc = True
            End If
        Else
            My.Settings.UrlAlcOk = cURL_ALC_OK
            bRc = True
        End If
        Return bRc
    End Function

    '=== WSHを実行して結果を取得
    Public Shared Function ExecWsh(wshFile As String) As Boolean
        mOutStr = ""
        mErrStr = ""
        Dim filePath = Path.GetFullPath(Application.StartupPath & "\" & wshFile)
        Dim psi As New ProcessStartInfo("CScript.exe")
        psi.Arguments = """" & filePath & """"  ' 引数（空白を含むパスのため引用符で囲む）

        ' 標準出力を得る設定
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True

        ' コンソール・ウィンドウを開かない設定
        psi.WindowStyle = ProcessWindowStyle.Minimized
        psi.CreateNoWindow = True

        ' シェル実行指定（これを指定しないと標準入出力が取得できない）
        psi.UseShellExecute = False

        ' Each stream is read on its own thread so that neither pipe can fill up and block the
        ' script. The Joins return only after both streams reach end of output.
        Dim thdOut As New Thread(AddressOf WaitingOutput)
        Dim thdErr As New Thread(AddressOf WaitingErrout)
        Try
            ' プロセス実行と終了待ち
            mPro = Process.Start(psi)
            thdErr.Start()
            thdOut.Start()
            thdErr.Join()
            thdOut.Join()

        Catch ex As Exception
            mErrStr = ex.Message
            Return False
        Finally
            If mPro IsNot Nothing Then
                mPro.Close()
                mPro.Dispose()
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Starts the file without waiting or capturing output. It returns False only if starting
    ''' throws, and disposing the Process object does not stop the script.
    ''' </summary>
    Public Shared Function StartWsh(fileName As String) As Boolean
        Try
            Using Proc = New System.Diagnostics.Process()
                Proc.StartInfo.FileName = Application.StartupPath & "\" & fileName
                Proc.StartInfo.CreateNoWindow = True
                Proc.Start()
            End Using

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs on a reader thread and blocks until the script closes its standard output.
    ''' </summary>
    Public Shared Sub WaitingOutput()
        mOutStr = mPro.StandardOutput.ReadToEnd()
    End Sub

    Public Shared Sub WaitingErrout()
        mErrStr = mPro.StandardError.ReadToEnd()
    End Sub

End Class
