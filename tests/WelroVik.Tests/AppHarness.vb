Imports System.Net

''' <summary>
''' Starts frmMain once per test run as the program does (Application.Run on an STA thread, so
''' frmMain_Load starts the HTTP server), posts phrases to it as the browser page does, and answers
''' the modal dialogs and message boxes the program shows, recording their texts.
''' </summary>
Friend Module AppHarness
    Public MainForm As frmMain
    ''' <summary>Texts of the dialogs answered so far (title, then every control's text).</summary>
    Public ReadOnly Shown As New List(Of String)
    ''' <summary>Button texts to press, in order of preference, when a dialog is up.</summary>
    Public Answers As String() = {"OK", "はい", "Yes", "閉じる"}
    ''' <summary>Set to fill a dialog (a Form other than frmMain) before its buttons are pressed.</summary>
    Public FillDialog As Action(Of Form) = Nothing

    Public Sub Start()
        If MainForm IsNot Nothing Then Return
        ' The first start has its own test; here the program starts as on any later day.
        File.Delete(Path.Combine(Application.StartupPath, "firstStart.dat"))
        Dim ready As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 Dim f As New frmMain()
                                 ' Runs after frmMain_Load: no browser is opened by the tests.
                                 AddHandler f.Load, Sub() f.tmrBrowse.Enabled = False
                                 AddHandler f.Shown, Sub() ready.Set()
                                 MainForm = f
                                 Application.Run(f)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        Assert.IsTrue(ready.WaitOne(60000), "frmMain did not start")
        Dim answerer As New Thread(AddressOf AnswerDialogs) With {.IsBackground = True}
        answerer.Start()
    End Sub

    ''' <summary>Runs f on frmMain's thread and returns its result.</summary>
    Public Function OnUi(Of T)(f As Func(Of T)) As T
        Return CType(MainForm.Invoke(f), T)
    End Function

    ''' <summary>Posts a request body to the program's HTTP server and returns the answer.</summary>
    Public Function Post(body As String) As String
        Using c As New WebClient With {.Encoding = Text.Encoding.UTF8}
            c.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded; charset=UTF-8"
            Return c.UploadString("http://localhost:" & SoundInServer.cSREVER_PORT & "/", body).TrimEnd()
        End Using
    End Function

    ''' <summary>Posts a phrase as the page does: parameter1= and "XX^phrase", XX the mode flags.</summary>
    Public Function Say(phrase As String, Optional flags As mduExcel.eMODE_FLAG = mduExcel.eMODE_FLAG.None) As String
        Return Post("parameter1=" & Uri.EscapeDataString(CInt(flags).ToString("X2") & "^" & phrase))
    End Function

    Private Sub AnswerDialogs()
        Do
            Thread.Sleep(150)
            Try
                MainForm.Invoke(New Action(AddressOf AnswerOnce))
            Catch ex As Exception
            End Try
        Loop
    End Sub

    Private Sub AnswerOnce()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f Is MainForm OrElse Not f.Visible OrElse Not f.Modal Then Continue For
            Dim texts As New List(Of String) From {f.Text}
            Dim buttons As New List(Of Button)
            ' Mono's MessageBox draws its text itself and keeps it in a private field.
            Dim msg = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If msg IsNot Nothing Then texts.Add(CStr(msg.GetValue(f)))
            Collect(f, texts, buttons)
            SyncLock Shown
                Shown.Add(String.Join(vbLf, texts))
            End SyncLock
            If FillDialog IsNot Nothing Then FillDialog(f)
            For Each a In Answers
                Dim b = buttons.FirstOrDefault(Function(x) x.Text = a AndAlso x.Visible AndAlso x.Enabled)
                If b IsNot Nothing Then
                    b.PerformClick()
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub Collect(c As Control, texts As List(Of String), buttons As List(Of Button))
        For Each child As Control In c.Controls
            If TypeOf child Is Button Then buttons.Add(CType(child, Button))
            If Not String.IsNullOrEmpty(child.Text) Then texts.Add(child.Text)
            Collect(child, texts, buttons)
        Next
    End Sub
End Module
