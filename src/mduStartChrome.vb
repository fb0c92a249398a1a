''' <summary>
''' Ensures a browser page for the app is open and can later close browser windows. StartBrowser
''' first looks through running processes for a browser window whose title contains the app name,
''' and returns True if it finds one. Otherwise it opens the local page through the shell.
''' StopBrowser posts a close command to the main window of every matching process, whatever that
''' window shows.
''' </summary>
Friend Module mduStartChrome

    Public gBrowserStart As eSTART_RESULT = eSTART_RESULT.Init
    Public Enum eSTART_RESULT
        Init
        Started         '起動した
        OtherExsists    '起動していた（起動していた状態を返す）
        StartErr        '起動エラー
    End Enum
    Public Function StartBrowser() As Boolean
        Dim bOtherProc As Boolean = False
        Dim proc As Process
        For Each proc In Process.GetProcesses
            Try
                If proc.ProcessName.IndexOf("chrome") >= 0 OrElse proc.ProcessName.IndexOf("msedge") >= 0 Then
                    If proc.MainWindowTitle.IndexOf("Excel聞き取り上手") >= 0 Then
                        bOtherProc = True
                    End If
                End If
            Catch ex As InvalidOperationException
                ' 一覧の取得後に終了したプロセスは飛ばす
            End Try
            ' Each process handle is released before the early return, so even the matching
            ' process is closed.
            proc.Close()
            If bOtherProc Then Return True '他のブラウザで起動済み...
        Next

        Try
            ' Passing a URL opens it with the system's default browser, which need not be one of
            ' the processes checked above.
            Process.Start("http://localhost:8089/index.html")
        Catch ex As Exception
            WriteErr("exception mduStartChrome.StartBrowser: {0}", ex.Message)
            Return False
        End Try
        Return True
    End Function
    'ブラウザーを閉じる
    Private Const cSC_CLOSE As Integer = &HF060
    Private Const cWM_SYSCOMMAND As Integer = &H112
    Public Sub StopBrowser()
        Dim proc As Process
        For Each proc In Process.GetProcesses
            Try
                If proc.ProcessName.IndexOf("chrome") >= 0 Then
                    Dim hWnd As IntPtr = proc.MainWindowHandle
                    If hWnd <> Nothing Then
                        ' PostMessage only queues SC_CLOSE and does not wait for the window to
                        ' close.
                        PostMessage(hWnd, cWM_SYSCOMMAND, cSC_CLOSE, 0)
                    End If
                End If
            Catch ex As InvalidOperationException
                ' 一覧の取得後に終了したプロセスは飛ばす
            End Try
            proc.Close()
        Next
    End Sub
End Module
