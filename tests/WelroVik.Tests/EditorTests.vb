Imports Newtonsoft.Json.Linq

''' <summary>
''' Editor mode (argument editor): phrases posted as the page does are pasted into the Notepad or
''' TeraPad stand-in of stubs/user32 (a document file named by an environment variable), and the
''' trial's 20 minutes a day.
''' </summary>
Public Class EditorTests
    Private Const cNOTEPAD As String = "WELROVIK_NOTEPAD_FILE"
    Private Const cTERAPAD As String = "WELROVIK_TERAPAD_FILE"
    Private mDir As String

    ''' <summary>Runs body in editor mode with no editor open, then restores the mode, the editors, the settings and the trial counter.</summary>
    Private Sub InEditorMode(body As Action)
        AppHarness.Start()
        mDir = Path.Combine(Path.GetTempPath(), "editor-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mDir)
        ' Every setting is read here: under Mono a setting never read and never stored reads as ""
        ' after My.Settings.Save(), which SaveLastTime calls.
        Dim saved = My.Settings.Properties.Cast(Of Configuration.SettingsProperty)().ToDictionary(Function(p) p.Name, Function(p) My.Settings(p.Name))
        Dim savedEnv = {cNOTEPAD, cTERAPAD}.ToDictionary(Function(v) v, Function(v) Environment.GetEnvironmentVariable(v))
        Dim savedCount = cLimitActiveTime.CountSec, savedLast = cLimitActiveTime.LastUpdate, savedAvailable = cLimitActiveTime.Available
        Environment.SetEnvironmentVariable(cNOTEPAD, Nothing)
        Environment.SetEnvironmentVariable(cTERAPAD, Nothing)
        Try
            mduEditorCtl.gCmdArg1 = "editor"
            body()
        Finally
            mduEditorCtl.gCmdArg1 = ""
            For Each kv In savedEnv
                Environment.SetEnvironmentVariable(kv.Key, kv.Value)
            Next
            AppHarness.OnUi(Function()
                                ' tmrWatch counted the trial time (EditCounter) while the mode was on.
                                For Each kv In saved
                                    My.Settings(kv.Key) = kv.Value
                                Next
                                cLimitActiveTime.NowTime = Nothing
                                cLimitActiveTime.Available = savedAvailable
                                cLimitActiveTime.CountSec = savedCount
                                cLimitActiveTime.LastUpdate = savedLast
                                Return 0
                            End Function)
            Directory.Delete(mDir, True)
        End Try
    End Sub

    ''' <summary>Opens an editor stand-in: its empty document, minimized or not.</summary>
    Private Function OpenEditor(envVar As String, Optional minimized As Boolean = False) As String
        Dim doc = Path.Combine(mDir, envVar & ".txt")
        File.WriteAllText(doc, "")
        If minimized Then File.WriteAllText(doc & ".window", "minimized")
        Environment.SetEnvironmentVariable(envVar, doc)
        Return doc
    End Function

    <Test>
    Public Sub Notepad_ReceivesPhrasesWithEndingsAsSettingsSay()
        InEditorMode(Sub()
                         Dim doc = OpenEditor(cNOTEPAD)
                         My.Settings.AppendMaru = True : My.Settings.AppendQuestion = True : My.Settings.AppendCrLf = True
                         Assert.AreEqual("", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("", AppHarness.Say("明日は雨が降るでしょうか"))
                         Assert.AreEqual("", AppHarness.Say("改行"))
                         My.Settings.AppendMaru = False : My.Settings.AppendCrLf = False
                         Assert.AreEqual("", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("", AppHarness.Say("明日は雨が降るでしょうか"))
                         My.Settings.AppendMaru = True : My.Settings.AppendQuestion = False
                         Assert.AreEqual("", AppHarness.Say("明日は雨が降るでしょうか"))
                         Assert.AreEqual("今日はとても良い天気です。" & vbCrLf & "明日は雨が降るでしょうか？" & vbCrLf & vbCrLf &
                                         "今日はとても良い天気です明日は雨が降るでしょうか？明日は雨が降るでしょうか", File.ReadAllText(doc))
                     End Sub)
    End Sub

    <Test>
    Public Sub TeraPad_ReceivesPhrasesWhenNoNotepad()
        InEditorMode(Sub()
                         Dim doc = OpenEditor(cTERAPAD)
                         Assert.AreEqual("", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("", AppHarness.Say("改行"))
                         Assert.AreEqual("今日はとても良い天気です。" & vbCrLf & vbCrLf, File.ReadAllText(doc))
                     End Sub)
    End Sub

    <Test>
    Public Sub NoOrMinimizedEditor_AnswersItsMessage()
        InEditorMode(Sub()
                         Assert.AreEqual("メモ帳, TeraPad のいずれかを起動して下さい", AppHarness.Say("今日はとても良い天気です"))
                         Dim tera = OpenEditor(cTERAPAD, True)
                         Assert.AreEqual("TeraPadが最小化されています", AppHarness.Say("今日はとても良い天気です"))
                         ' Notepad is looked for first.
                         Dim note = OpenEditor(cNOTEPAD, True)
                         Assert.AreEqual("メモ帳が最小化されています", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("", File.ReadAllText(tera) & File.ReadAllText(note))
                     End Sub)
    End Sub

    <Test>
    Public Sub ModeWordsAndInpmodeReq_InEditorMode()
        InEditorMode(Sub()
                         Dim doc = OpenEditor(cNOTEPAD)
                         For Each w In {"小文字モード", "大文字モード", "空白除去", "空白除去しない"}
                             Assert.AreEqual(w, AppHarness.Say(w, mduExcel.eMODE_FLAG.NumberOnly))
                         Next
                         Assert.AreEqual("", File.ReadAllText(doc))
                         My.Settings.KeepCellFormat = False : My.Settings.continuous = False
                         Dim modes = JObject.Parse(AppHarness.Post("inpmode_req="))
                         Assert.AreEqual(0, CInt(modes("Number")))
                         Assert.AreEqual(1, CInt(modes("KeepCellFormat")))
                         Assert.AreEqual(1, CInt(modes("Continuous")))
                     End Sub)
    End Sub

    ''' <summary>Stores the trial counter and waits for tmrWatch's first tick to read it.</summary>
    Private Sub CountFrom(day As DateTime, seconds As Integer)
        AppHarness.OnUi(Function()
                            cLimitActiveTime.SaveLastTime(day, seconds)
                            cLimitActiveTime.NowTime = Nothing
                            Return 0
                        End Function)
        Dim until = DateTime.Now.AddSeconds(30)
        Do Until AppHarness.OnUi(Function() cLimitActiveTime.NowTime <> Nothing)
            Assert.Less(DateTime.Now, until, "tmrWatch did not count the trial time")
            Thread.Sleep(200)
        Loop
    End Sub

    <Test>
    Public Sub TrialLimit_TwentyMinutesADay()
        InEditorMode(Sub()
                         Dim doc = OpenEditor(cNOTEPAD)
                         CountFrom(DateTime.Now, 1200)
                         Assert.AreEqual("お試し版モードでの Notepad,TeraPad 編集時間の制限：1日20分を超えました。", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("", File.ReadAllText(doc))
                         ' Another day starts the count again.
                         CountFrom(DateTime.Now.AddDays(-1), 1200)
                         Assert.Less(cLimitActiveTime.CountSec, 60)
                         Assert.AreEqual("", AppHarness.Say("今日はとても良い天気です"))
                         Assert.AreEqual("今日はとても良い天気です。" & vbCrLf, File.ReadAllText(doc))
                     End Sub)
    End Sub
End Class
