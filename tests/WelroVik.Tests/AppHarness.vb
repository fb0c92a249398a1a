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

    ''' <summary>Starts the program unless it runs. Only the first start's test passes bFirstStart: then firstStart.dat stays.</summary>
    Public Sub Start(Optional bFirstStart As Boolean = False)
        If MainForm IsNot Nothing Then
            Return
        End If
        If Not bFirstStart Then
            File.Delete(Path.Combine(Application.StartupPath, "firstStart.dat"))
        End If
        Dim evtReady As New ManualResetEvent(False)
        Dim thrUi As New Thread(Sub()
                                    ' The default instance, as the program's start makes it (dlgReservedWord uses it).
                                    Dim frm As frmMain = My.MyProject.Forms.frmMain
                                    ' Runs after frmMain_Load: no browser is opened by the tests.
                                    AddHandler frm.Load, Sub() frm.tmrBrowse.Enabled = False
                                    AddHandler frm.Shown, Sub() evtReady.Set()
                                    MainForm = frm
                                    Application.Run(frm)
                                End Sub)
        thrUi.SetApartmentState(ApartmentState.STA)
        thrUi.IsBackground = True
        thrUi.Start()
        ' The first start's agreement is up before frmMain is shown, so the answerer runs first.
        Dim thrAnswerer As New Thread(AddressOf AnswerDialogs)
        thrAnswerer.IsBackground = True
        thrAnswerer.Start()
        Assert.IsTrue(evtReady.WaitOne(60000), "frmMain did not start")
    End Sub

    ''' <summary>Runs func on frmMain's thread and returns its result.</summary>
    Public Function OnUi(Of T)(func As Func(Of T)) As T
        Return CType(MainForm.Invoke(func), T)
    End Function

    ''' <summary>Waits up to 20 seconds for cond, tested on frmMain's thread.</summary>
    Public Function WaitFor(cond As Func(Of Boolean)) As Boolean
        For iTry = 1 To 200
            If OnUi(cond) Then
                Return True
            End If
            Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>The lines of frmMain's message list.</summary>
    Public Function Messages() As List(Of String)
        Return OnUi(Function() MainForm.lstMessage.Items.Cast(Of String).ToList())
    End Function

    ''' <summary>Posts a request body to the program's HTTP server and returns the answer.</summary>
    Public Function Post(sBody As String) As String
        Using objClient As New WebClient With {.Encoding = Text.Encoding.UTF8}
            objClient.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded; charset=UTF-8"
            Return objClient.UploadString("http://localhost:" & SoundInServer.cSERVER_PORT & "/", sBody).TrimEnd()
        End Using
    End Function

    ''' <summary>Posts a phrase as the page does: parameter1= and "XX^phrase", XX the mode flags.</summary>
    Public Function Say(sPhrase As String, Optional modeFlags As mduExcel.eMODE_FLAG = mduExcel.eMODE_FLAG.None) As String
        Return Post("parameter1=" & Uri.EscapeDataString(CInt(modeFlags).ToString("X2") & "^" & sPhrase))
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
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If frm Is MainForm OrElse Not frm.Visible OrElse Not frm.Modal Then
                Continue For
            End If
            Dim lstText As New List(Of String) From {frm.Text}
            Dim lstButton As New List(Of Button)
            ' Mono's MessageBox draws its text itself and keeps it in a private field.
            Dim fldMsg = frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If fldMsg IsNot Nothing Then
                lstText.Add(CStr(fldMsg.GetValue(frm)))
            End If
            Collect(frm, lstText, lstButton)
            SyncLock Shown
                Shown.Add(String.Join(vbLf, lstText))
            End SyncLock
            If FillDialog IsNot Nothing Then
                FillDialog(frm)
            End If
            For Each sAnswer In Answers
                Dim btnFound = lstButton.FirstOrDefault(Function(btn) btn.Text = sAnswer AndAlso btn.Visible AndAlso btn.Enabled)
                If btnFound IsNot Nothing Then
                    btnFound.PerformClick()
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub Collect(ctlParent As Control, lstText As List(Of String), lstButton As List(Of Button))
        For Each ctlChild As Control In ctlParent.Controls
            If TypeOf ctlChild Is Button Then
                lstButton.Add(CType(ctlChild, Button))
            End If
            If Not String.IsNullOrEmpty(ctlChild.Text) Then
                lstText.Add(ctlChild.Text)
            End If
            Collect(ctlChild, lstText, lstButton)
        Next
    End Sub
End Module
