Imports System.Threading


Public Class clsBatch
    '***************************************************
    'Description MS-DOSのバッチファイル処理
    '***************************************************
    Public Const cBAT_LIST_ALC As String = "listAlc.bat" ' Httpアクセス権一覧
    Public Const cBAT_ADD_ALC As String = "addAlc.bat" ' Httpアクセス権追加
    Public Const cBAT_DEL_ALC As String = "delAlc.bat" ' Httpアクセス権削除


    Public Const cURL_ALC_OK As String = "OK" ' アクセス許可をした場合

    ''' <summary>
    ''' Filled by WaitingOutput during ExecBatch and read by CheckHttpAlc afterwards, so it holds
    ''' only the output of the most recent run.
    ''' </summary>
    Public Shared mOutStr As String ' 出力文字列
    Public Shared mErrStr As String ' エラー文字列
    ''' <summary>
    ''' Shared by ExecBatch and both reader threads, so only one ExecBatch run can be in progress at
    ''' a time.
    ''' </summary>
    Private Shared mPro As Process

    Public Shared Function CheckHttpAlc() As Boolean

        Dim bFound As Boolean = False
        ' Once the setting holds "OK" the listing is skipped and the function returns False, so
        ' True comes back only on the run that first finds the rule.
        If My.Settings.UrlAlcOk <> cURL_ALC_OK Then
            ExecBatch(cBAT_LIST_ALC, "")
            '        Netsh http show urlacl 
            'URL 予約:
            '-----------------
            '    URL : http://+:80/
            '    ユーザー: BUILTIN\Administrators
            '        :許可: 所有権
            '    ユーザー: NT AUTHORITY\NETWORK SERVICE
            '        :許可: 全登録
            'URL : http://+:8089/
            '    ユーザー: Everyone
            '        :許可: 全登録       

            Dim lines() As String = mOutStr.Replace(vbCr, "").Split(vbLf)
            ' Set only when an Everyone entry directly follows the port 8089 reservation.
            Dim OkF As Boolean = False
            ' Index of the line holding the port 8089 URL.
            Dim addrLine As Integer = -1
            Dim cnt As Integer = 0
            '' 改行ごとに処理を行う
            For Each line As String In lines
                '' 処理を行う
                If (line.IndexOf(" URL") >= 0 And line.IndexOf(": http://+:8089/") > 0) Then
                    addrLine = cnt
                ElseIf cnt = addrLine + 1 And line.IndexOf("Everyone") > 0 Then
                    OkF = True
                    Exit For
                End If
                cnt = cnt + 1
            Next

            If OkF = False Then
                MessageBox.Show("本ソフトウェアを実行する前にローカルhttpサーバー機能を有効にする必要かあります。" & vbCrLf _
                                & String.Format("本ソフトウェアを終了後、フォルダー WelroVik{0} 内の addAlc.bat ", frmMain.gStrVersion) & vbCrLf _
                                & "ファイルを管理者として実行して下さい。" & vbCrLf _
                                & "その後本ソフトウェアを起動しても本メッセージが出る場合は addAlc.bat が正常に完了していません。" & vbCrLf _
                                & "ウィルス対策ソフトを停止してから addAlc.bat を実行してみて下さい。", "注意")
                ' Clearing the setting makes the check run again at the next call.
                My.Settings.UrlAlcOk = ""
            Else
                My.Settings.UrlAlcOk = cURL_ALC_OK
                MessageBox.Show("httpサーバー機能が有効になりました。")
                bFound = True
            End If
        End If
        Return bFound
    End Function

    ''' <summary>
    ''' Runs the file from the startup folder and blocks until its standard output and standard
    ''' error are read to the end, then leaves them in mOutStr and mErrStr.
    ''' </summary>
    Public Shared Sub ExecBatch(ByVal fileNm As String, ByVal arg As String)

        mOutStr = ""
        mErrStr = ""

        mPro = New System.Diagnostics.Process

        '非同期で出力を読み取れるようにする
        mPro.StartInfo.UseShellExecute = False
        mPro.StartInfo.RedirectStandardOutput = True
        mPro.StartInfo.RedirectStandardError = True

        '文字コードをoutput.txtと合わせる
        mPro.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        mPro.StartInfo.StandardErrorEncoding = System.Text.Encoding.UTF8

        mPro.StartInfo.FileName = fileNm
        mPro.StartInfo.Arguments = arg
        mPro.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
        mPro.StartInfo.WorkingDirectory = Application.StartupPath
        mPro.StartInfo.CreateNoWindow = True


        ' Each stream is drained on its own thread, so the child cannot stall on a full pipe while
        ' the other stream is being read.
        Dim thdOut As New Thread(AddressOf WaitingOutput)
        Dim thdErr As New Thread(AddressOf WaitingErrout)
        Try
            mPro.Start()
            thdErr.Start()
            thdOut.Start()
            thdErr.Join()
            thdOut.Join()
        Catch ex As Exception
            ' If Start throws, mOutStr stays empty, and CheckHttpAlc then finds no matching line.
            mErrStr = ex.Message
        Finally
            ' Runs after both joins, so the streams are fully read before the process object is
            ' released.
            mPro.Close()
            mPro.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as Start succeeds, without waiting for the program to finish. Disposing
    ''' the Process only frees this object.
    ''' </summary>
    Public Shared Function StartWsh(ByVal fileName As String) As Boolean
        Try
            Using ps As New Process()
                ps.StartInfo.FileName = Application.StartupPath & "\" & fileName
                ps.StartInfo.CreateNoWindow = True
                ps.Start()
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Sub WaitingOutput()
        ' Threadで待機する処理
        '出力を読み取り、表示する
        mOutStr = mPro.StandardOutput.ReadToEnd()
    End Sub

    Public Shared Sub WaitingErrout()
        ' Threadで待機する処理
        mErrStr = mPro.StandardError.ReadToEnd()
    End Sub
End Class
