Imports Newtonsoft.Json.Linq

''' <summary>
''' Editor mode (argument editor): phrases posted as the page does are pasted into the Notepad or
''' TeraPad stand-in of stubs/user32 (a document file named by an environment variable), and the
''' trial's 20 minutes a day.
''' </summary>
Public Class EditorTests
    Private Const cNOTEPAD As String = "WELROVIK_NOTEPAD_FILE"
    ''' <summary>
    ''' TeraPad's variable, looked up only after Notepad's, as NoOrMinimizedEditor_AnswersItsMessage
    ''' shows.
    ''' </summary>
    Private Const cTERAPAD As String = "WELROVIK_TERAPAD_FILE"
    ''' <summary>
    ''' A fresh temporary folder per InEditorMode call, holding the editors' documents, deleted in
    ''' its Finally.
    ''' </summary>
    Private mDir As String

    ''' <summary>Runs body in editor mode with no editor open, then restores the mode, the editors, the settings and the trial counter.</summary>
    Private Sub InEditorMode(body As Action)
        AppHarness.Start()
        mDir = Path.Combine(Path.GetTempPath(), "editor-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mDir)
        ' Every setting is read here: under Mono a setting never read and never stored reads as ""
        ' after My.Settings.Save(), which SaveLastTime calls.
        Dim dicSaved = My.Settings.Properties.Cast(Of Configuration.SettingsProperty)().ToDictionary(Function(objProp) objProp.Name, Function(objProp) My.Settings(objProp.Name))
        ' The variables are restored afterwards, so an editor set up outside the tests is found
        ' again.
        Dim dicEnv = {cNOTEPAD, cTERAPAD}.ToDictionary(Function(sVar) sVar, Function(sVar) Environment.GetEnvironmentVariable(sVar))
        ' The trial counter is saved too, since tmrWatch adds seconds to it while editor mode is
        ' on and TrialLimit_TwentyMinutesADay overwrites it.
        Dim iSavedCount = cLimitActiveTime.CountSec
        Dim dtSavedLast = cLimitActiveTime.LastUpdate
        Dim bSavedAvailable = cLimitActiveTime.Available
        ' Each test starts with no editor and opens only those it needs; the no-editor message
        ' depends on both variables being unset.
        Environment.SetEnvironmentVariable(cNOTEPAD, Nothing)
        Environment.SetEnvironmentVariable(cTERAPAD, Nothing)
        Try
            ' Switches the program into editor mode as its editor argument would; phrases then go
            ' to an editor instead of Excel.
            mduEditorCtl.gCmdArg1 = mduEditorCtl.cEDITOR_MODE
            body()
        Finally
            mduEditorCtl.gCmdArg1 = ""
            For Each kvEnv In dicEnv
                Environment.SetEnvironmentVariable(kvEnv.Key, kvEnv.Value)
            Next
            ' Restored on frmMain's thread, where tmrWatch's ticks also read and write these
            ' values, so a tick cannot fall between the writes.
            AppHarness.OnUi(Function()
                                ' tmrWatch counted the trial time (EditCounter) while the mode was on.
                                For Each kvSetting In dicSaved
                                    My.Settings(kvSetting.Key) = kvSetting.Value
                                Next
                                ' Cleared as CountFrom does, so tmrWatch reads the restored
                                ' counter afresh on its next tick.
                                cLimitActiveTime.NowTime = Nothing
                                cLimitActiveTime.Available = bSavedAvailable
                                cLimitActiveTime.CountSec = iSavedCount
                                cLimitActiveTime.LastUpdate = dtSavedLast
                                Return 0
                            End Function)
            Directory.Delete(mDir, True)
        End Try
    End Sub

    ''' <summary>Opens an editor stand-in: its empty document, minimized or not.</summary>
    Private Function OpenEditor(sEnvVar As String, Optional bMinimized As Boolean = False) As String
        ' The document is named after the variable, e.g. WELROVIK_NOTEPAD_FILE.txt in mDir.
        Dim sDoc = Path.Combine(mDir, sEnvVar & ".txt")
        ' Empty, so each assert on the file sees only the text the program pasted.
        File.WriteAllText(sDoc, "")
        If bMinimized Then
            File.WriteAllText(sDoc & ".window", "minimized")
        End If
        ' Setting the variable last is what makes the editor count as open.
        Environment.SetEnvironmentVariable(sEnvVar, sDoc)
        Return sDoc
    End Function

    <Test>
    Public Sub Notepad_ReceivesPhrasesWithEndingsAsSettingsSay()
        InEditorMode(Sub()
                         Dim sDoc = OpenEditor(cNOTEPAD)
                         My.Settings.AppendMaru = True
                         My.Settings.AppendQuestion = True
                         My.Settings.AppendCrLf = True
                         ' An empty answer means the phrase was pasted with no message.
                         Assert.AreEqual("", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("", AppHarness.Say("明日は雨が降るでしょうか"))
                         Assert.AreEqual("", AppHarness.Say("改行"))
                         My.Settings.AppendMaru = False
                         My.Settings.AppendCrLf = False
                         Assert.AreEqual("", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("", AppHarness.Say("明日は雨が降るでしょうか"))
                         My.Settings.AppendMaru = True
                         My.Settings.AppendQuestion = False
                         ' Maru on, Question off: a phrase ending in か then gets neither 。 nor ？,
                         ' as the last part of the expected text shows.
                         Assert.AreEqual("", AppHarness.Say("明日は雨が降るでしょうか"))
                         ' Traced: all three on give "天気です。" CRLF, "でしょうか？" CRLF, and 改行 a bare
                         ' CRLF; Maru and CrLf off give "天気です" and "でしょうか？" run together; the last
                         ' phrase adds plain "でしょうか".
                         Assert.AreEqual("今日はとても良い天気です。" & vbCrLf & "明日は雨が降るでしょうか？" & vbCrLf & vbCrLf &
                                         "今日はとても良い天気です明日は雨が降るでしょうか？明日は雨が降るでしょうか", File.ReadAllText(sDoc))
                     End Sub)
    End Sub

    <Test>
    Public Sub TeraPad_ReceivesPhrasesWhenNoNotepad()
        InEditorMode(Sub()
                         Dim sDoc = OpenEditor(cTERAPAD)
                         Assert.AreEqual("", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("", AppHarness.Say("改行"))
                         Assert.AreEqual("今日はとても良い天気です。" & vbCrLf & vbCrLf, File.ReadAllText(sDoc))
                     End Sub)
    End Sub

    <Test>
    Public Sub NoOrMinimizedEditor_AnswersItsMessage()
        InEditorMode(Sub()
                         ' With no editor open, the phrase only gets this message back.
                         Assert.AreEqual("メモ帳, TeraPad のいずれかを起動して下さい", AppHarness.Say("今日はとても良い天気です"))
                         Dim sTera = OpenEditor(cTERAPAD, True)
                         Assert.AreEqual("TeraPadが最小化されています", AppHarness.Say("今日はとても良い天気です"))
                         ' Notepad is looked for first.
                         Dim sNote = OpenEditor(cNOTEPAD, True)
                         ' With both editors minimized, Notepad's message is the one answered.
                         Assert.AreEqual("メモ帳が最小化されています", AppHarness.Say("今日はとても良い天気です"))
                         ' Neither minimized editor received any text.
                         Assert.AreEqual("", File.ReadAllText(sTera) & File.ReadAllText(sNote))
                     End Sub)
    End Sub

    <Test>
    Public Sub ModeWordAndInpmodeReq_InEditorMode()
        InEditorMode(Sub()
                         Dim sDoc = OpenEditor(cNOTEPAD)
                         ' A mode word is answered back as itself and not pasted, even in editor
                         ' mode.
                         Assert.AreEqual("空白除去", AppHarness.Say("空白除去", mduExcel.eMODE_FLAG.NumberOnly))
                         Assert.AreEqual("", File.ReadAllText(sDoc))
                         ' Both settings are switched off first, so the 1s expected below for
                         ' KeepCellFormat and Continuous do not come from these settings.
                         My.Settings.KeepCellFormat = False
                         My.Settings.continuous = False
                         ' inpmode_req= is answered with a JSON object of the current input modes.
                         Dim objModes = JObject.Parse(AppHarness.Post("inpmode_req="))
                         Assert.AreEqual(0, CInt(objModes("Number")))
                         Assert.AreEqual(1, CInt(objModes("KeepCellFormat")))
                         Assert.AreEqual(1, CInt(objModes("Continuous")))
                     End Sub)
    End Sub

    ''' <summary>Stores the trial counter and waits for tmrWatch's first tick to read it.</summary>
    Private Sub CountFrom(dtDay As DateTime, iSeconds As Integer)
        AppHarness.OnUi(Function()
                            cLimitActiveTime.SaveLastTime(dtDay, iSeconds)
                            cLimitActiveTime.NowTime = Nothing
                            Return 0
                        End Function)
        Dim dtUntil = DateTime.Now.AddSeconds(30)
        ' NowTime becomes non-Nothing once tmrWatch has ticked; the 30-second cap fails the test
        ' rather than hanging it.
        Do Until AppHarness.OnUi(Function() cLimitActiveTime.NowTime <> Nothing)
            Assert.Less(DateTime.Now, dtUntil, "tmrWatch did not count the trial time")
            Thread.Sleep(200)
        Loop
    End Sub

    <Test>
    Public Sub TrialLimit_TwentyMinutesADay()
        InEditorMode(Sub()
                         Dim sDoc = OpenEditor(cNOTEPAD)
                         ' 1200 seconds is exactly the 20 minutes, recorded for today, so the next
                         ' phrase is refused.
                         CountFrom(DateTime.Now, 1200)
                         Assert.AreEqual("お試し版モードでの Notepad,TeraPad 編集時間の制限：1日20分を超えました。", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("", File.ReadAllText(sDoc))
                         ' Another day starts the count again.
                         CountFrom(DateTime.Now.AddDays(-1), 1200)
                         Assert.Less(cLimitActiveTime.CountSec, 60)
                         Assert.AreEqual("", AppHarness.Say("今日はとても良い天気です"))
                         ' Once the count restarts, the phrase is pasted, with the 。 and line
                         ' break that InEditorMode's restored settings give.
                         Assert.AreEqual("今日はとても良い天気です。" & vbCrLf, File.ReadAllText(sDoc))
                     End Sub)
    End Sub
End Class
