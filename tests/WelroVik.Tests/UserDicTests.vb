''' <summary>
''' The user dictionary: dlgUserDic (btnDic) edits UserDic.txt beside the program, LoadDictionary
''' reads it and ReplaceText applies it to every phrase first. The test puts back the file that was there.
''' </summary>
Public Class UserDicTests
    Private ReadOnly mFile As String = Path.Combine(Application.StartupPath, "UserDic.txt")
    Private mSaved As Byte()

    <SetUp>
    Public Sub SaveFile()
        ' Nothing records that no file existed, so RestoreFile deletes the file instead of
        ' rewriting it.
        mSaved = If(File.Exists(mFile), File.ReadAllBytes(mFile), Nothing)
    End Sub

    <TearDown>
    Public Sub RestoreFile()
        If mSaved Is Nothing Then
            File.Delete(mFile)
        Else
            File.WriteAllBytes(mFile, mSaved)
        End If
        ' Reloads so the dictionary in memory matches the restored file for the tests that follow.
        dlgUserDic.LoadDictionary()
    End Sub

    <Test>
    Public Sub BtnDic_SaveWritesEntries_CancelKeepsThem()
        AppHarness.Start()
        ' Starts from no file, so the saved file can hold only the entries this test adds.
        File.Delete(mFile)
        dlgUserDic.LoadDictionary()
        Dim arySaved = AppHarness.Answers
        Dim aryEntry As String() = {"あか", "赤", "みどり", "緑"}
        ' Types each word and its text into the dialog and presses 追加, before 保存/キャンセル.
        AppHarness.FillDialog = Sub(frm)
                                    Dim dlgDic = TryCast(frm, dlgUserDic)
                                    If dlgDic Is Nothing Then
                                        Return
                                    End If
                                    ' The array holds pairs: each word at an even index, with its
                                    ' text right after it.
                                    For iEntry = 0 To aryEntry.Length - 1 Step 2
                                        dlgDic.txtWord.Text = aryEntry(iEntry)
                                        dlgDic.txtText.Text = aryEntry(iEntry + 1)
                                        dlgDic.btnAdd.PerformClick()
                                    Next
                                End Sub
        Dim openDic = Function()
                       AppHarness.MainForm.btnDic.PerformClick()
                       Return True
                   End Function
        Try
            AppHarness.Answers = {"保存"}
            AppHarness.OnUi(openDic)
            ' Each entry is saved as word, tab, text, in the order added.
            Assert.AreEqual({"あか" & vbTab & "赤", "みどり" & vbTab & "緑"}, File.ReadAllLines(mFile, Text.Encoding.UTF8))
            Assert.AreEqual("赤と緑とあお", dlgUserDic.ReplaceText("あかとみどりとあお"))
            ' FillDialog captures this variable, not its value, so the second opening types only
            ' あお and 青.
            aryEntry = {"あお", "青"}
            AppHarness.Answers = {"キャンセル"}
            AppHarness.OnUi(openDic)
            ' Cancel leaves the file with its two saved lines, so あお is still not replaced.
            Assert.AreEqual(2, File.ReadAllLines(mFile).Length)
            Assert.AreEqual("赤と緑とあお", dlgUserDic.ReplaceText("あかとみどりとあお"))
        Finally
            AppHarness.Answers = arySaved
            AppHarness.FillDialog = Nothing
        End Try
    End Sub
End Class
