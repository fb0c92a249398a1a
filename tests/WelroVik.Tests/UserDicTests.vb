''' <summary>
''' The user dictionary: dlgUserDic.LoadDictionary reads UserDic.txt beside the program, and
''' ReplaceText applies it to every phrase first. Each test puts back the file that was there.
''' </summary>
Public Class UserDicTests
    Private ReadOnly mFile As String = Path.Combine(Application.StartupPath, "UserDic.txt")
    Private mSaved As Byte()

    <SetUp>
    Public Sub SaveFile()
        mSaved = If(File.Exists(mFile), File.ReadAllBytes(mFile), Nothing)
    End Sub

    <TearDown>
    Public Sub RestoreFile()
        If mSaved Is Nothing Then File.Delete(mFile) Else File.WriteAllBytes(mFile, mSaved)
        dlgUserDic.LoadDictionary()
    End Sub

    Private Sub WriteDic(ParamArray lines As String())
        File.WriteAllLines(mFile, lines, Text.Encoding.UTF8)
        dlgUserDic.LoadDictionary()
    End Sub

    <Test>
    Public Sub ReplaceText_ReplacesEveryWordInFileOrder()
        ' The longer word first: both words are replaced, every time they occur.
        WriteDic("せみころん" & vbTab & ";", "ころん" & vbTab & ":")
        Assert.AreEqual(";と:と;", dlgUserDic.ReplaceText("せみころんところんとせみころん"))
        ' The shorter word first eats into the longer one, as the list says.
        WriteDic("ころん" & vbTab & ":", "せみころん" & vbTab & ";")
        Assert.AreEqual("せみ:と:", dlgUserDic.ReplaceText("せみころんところん"))
        ' Each entry works on what the ones above it left.
        WriteDic("あか" & vbTab & "赤", "赤" & vbTab & "レッド")
        Assert.AreEqual("レッド", dlgUserDic.ReplaceText("あか"))
    End Sub

    <Test>
    Public Sub ReplaceText_EmptyOrMissingFile_LeavesTextAsItIs()
        WriteDic("あか" & vbTab & "赤")
        WriteDic()
        Assert.AreEqual("あか", dlgUserDic.ReplaceText("あか"))
        WriteDic("あか" & vbTab & "赤")
        File.Delete(mFile)
        dlgUserDic.LoadDictionary()
        Assert.AreEqual("あか", dlgUserDic.ReplaceText("あか"))
    End Sub

    <Test>
    Public Sub BtnDic_SaveWritesEntries_CancelKeepsThem()
        AppHarness.Start()
        File.Delete(mFile)
        dlgUserDic.LoadDictionary()
        Dim answers = AppHarness.Answers
        Dim entries As String() = {"あか", "赤", "みどり", "緑"}
        ' Types each word and its text into the dialog and presses 追加, before 保存/キャンセル.
        AppHarness.FillDialog = Sub(f)
                                    Dim d = TryCast(f, dlgUserDic)
                                    If d Is Nothing Then Return
                                    For i = 0 To entries.Length - 1 Step 2
                                        d.txtWord.Text = entries(i)
                                        d.txtText.Text = entries(i + 1)
                                        d.btnAdd.PerformClick()
                                    Next
                                End Sub
        Dim open = Function()
                       AppHarness.MainForm.btnDic.PerformClick()
                       Return True
                   End Function
        Try
            AppHarness.Answers = {"保存"}
            AppHarness.OnUi(open)
            Assert.AreEqual({"あか" & vbTab & "赤", "みどり" & vbTab & "緑"}, File.ReadAllLines(mFile, Text.Encoding.UTF8))
            Assert.AreEqual("赤と緑とあお", dlgUserDic.ReplaceText("あかとみどりとあお"))
            entries = {"あお", "青"}
            AppHarness.Answers = {"キャンセル"}
            AppHarness.OnUi(open)
            Assert.AreEqual(2, File.ReadAllLines(mFile).Length)
            Assert.AreEqual("赤と緑とあお", dlgUserDic.ReplaceText("あかとみどりとあお"))
        Finally
            AppHarness.Answers = answers
            AppHarness.FillDialog = Nothing
        End Try
    End Sub
End Class
