''' <summary>
''' Voice input into Excel through SoundInServer, on the Excel stand-in's workbook file (fields
''' written with "|" here for TAB). The program runs in trial mode: cells A1:H8, お試し in the name.
''' </summary>
Public Class ExcelTests
    ''' <summary>
    ''' A per-test temporary folder holding the book files, deleted in CloseBook.
    ''' </summary>
    Private mDir As String
    Private mBook As String
    ''' <summary>
    ''' The variable's value before the test, put back in CloseBook.
    ''' </summary>
    Private mOldBook As String

    <SetUp>
    Public Sub OpenBook()
        AppHarness.Start()
        mOldBook = Environment.GetEnvironmentVariable("WELROVIK_EXCEL_BOOK")
        mDir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(mDir)
        ' The name holds お試し, which the trial mode requires. B5 is active, B1 and C1 are row-1
        ' headings, and A5 and A6 hold the column-A labels that the guide tests speak.
        Book("お試しBook.txt", "active|B5", "cell|B1|数量", "cell|C1|単価", "cell|A5|りんご", "cell|A6|みかん")
    End Sub

    <TearDown>
    Public Sub CloseBook()
        Environment.SetEnvironmentVariable("WELROVIK_EXCEL_BOOK", mOldBook)
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>Writes a saved book with these lines, points the stand-ins at it and lets the watch see it.</summary>
    Private Sub Book(sName As String, ParamArray aryLine As String())
        mBook = Path.Combine(mDir, sName)
        File.WriteAllLines(mBook, {"saved|2026/12/01 10:00:00", "window|normal", "sheet|Sheet1", "protect|0"}.Concat(aryLine).Select(Function(sLine) sLine.Replace("|", vbTab)))
        Environment.SetEnvironmentVariable("WELROVIK_EXCEL_BOOK", mBook)
        ' Without the watch the program would not see the newly named book.
        Watch()
    End Sub

    Private Sub Watch()
        AppHarness.OnUi(Function()
                            ' WatchExcelOpen runs on frmMain's thread, as the program's own calls
                            ' to it do; a changed caption clears the undo history (see
                            ' WatchExcelOpen_ClearsHistoryWhenCaptionChanges).
                            mduExcel.WatchExcelOpen()
                            Return True
                        End Function)
    End Sub

    ''' <summary>The rest of the book's first line starting with these fields, Nothing if none.</summary>
    Private Function Entry(ParamArray aryKey As String()) As String
        ' The trailing TAB keeps "cell|B5" from also matching a line for B50.
        Dim sPrefix As String = String.Join(vbTab, aryKey) & vbTab
        ' Nothing when no line matches, which the IsNull asserts rely on; fields come back joined
        ' by "|".
        Return File.ReadAllLines(mBook).Where(Function(sLine) sLine.StartsWith(sPrefix)).Select(Function(sLine) sLine.Substring(sPrefix.Length).Replace(vbTab, "|")).FirstOrDefault()
    End Function

    ''' <summary>Replaces the book's line of this kind, as Excel would change it meanwhile.</summary>
    Private Sub Edit(sKind As String, sValue As String)
        ' Replaces every line of that kind in place, keeping the order of the other lines.
        File.WriteAllLines(mBook, File.ReadAllLines(mBook).Select(Function(sLine) If(sLine.StartsWith(sKind & vbTab), sKind & vbTab & sValue, sLine)))
    End Sub

    ''' <summary>Appends lines to the book (a later active, sheet ... line wins).</summary>
    Private Sub Add(ParamArray aryLine As String())
        File.AppendAllLines(mBook, aryLine.Select(Function(sLine) sLine.Replace("|", vbTab)))
    End Sub

    <Test>
    Public Sub Write_NumbersInNumberModeAndLettersInTextMode()
        ' Number mode turns spoken kanji numerals into digits: 千二百三十四 gives 1234.
        Assert.AreEqual("1234", Say("千二百三十四", mduExcel.eMODE_FLAG.NumberOnly))
        Assert.AreEqual("1234", Entry("cell", "B5"))
        ' RemoveSpace drops the spaces, capitalises the letters and turns ハイフン into "-".
        Assert.AreEqual("ABC-12", Say("abc ハイフン 12", mduExcel.eMODE_FLAG.RemoveSpace))
        Assert.AreEqual("ABC-12", Entry("cell", "B5"))
        ' The user dictionary comes first of all.
        Dim sDic As String = Path.Combine(Application.StartupPath, "UserDic.txt")
        File.WriteAllText(sDic, "えっくすわい" & vbTab & "XY" & vbCrLf)
        ' LoadDictionary rereads UserDic.txt; the Finally deletes it and reloads, so later tests
        ' have no entries.
        dlgUserDic.LoadDictionary()
        Try
            ' The dictionary entry is replaced before the rest of the phrase: えっくすわい1 gives XY1.
            Assert.AreEqual("XY1", Say("えっくすわい1"))
            Assert.AreEqual("XY1", Entry("cell", "B5"))
        Finally
            File.Delete(sDic)
            dlgUserDic.LoadDictionary()
        End Try
        ' A spoken formula is written as text.
        Assert.AreEqual("'=1", Say("=1"))
        Assert.AreEqual("'=1", Entry("cell", "B5"))
    End Sub

    <Test>
    Public Sub Mute_AnswersPausedAndWritesNothing()
        Dim setMute = Function(bMute As Boolean)
                          ' chkMute is a control, so it is only set through OnUi on frmMain's
                          ' thread.
                          AppHarness.MainForm.chkMute.Checked = bMute
                          Return 0
                      End Function
        AppHarness.OnUi(Function() setMute(True))
        Try
            ' While muted, the answer starts with an apostrophe and B5 is left untouched.
            Assert.AreEqual("'一時停止中です。", Say("5"))
            Assert.IsNull(Entry("cell", "B5"))
        Finally
            AppHarness.OnUi(Function() setMute(False))
        End Try
        Assert.AreEqual("5", Say("5"))
        Assert.AreEqual("5", Entry("cell", "B5"))
    End Sub

    <Test>
    Public Sub Move_SpeaksGuideRowAndColumn()
        Dim sRow As String = My.Settings.guideRow
        Dim sCol As String = My.Settings.guideCol
        ' Guide row 1 and column A: a sideways move speaks the row-1 cell of the new column (its
        ' letter when empty), and an up or down move speaks the column-A cell of the new row.
        My.Settings.guideRow = "1"
        My.Settings.guideCol = "A"
        Try
            ' The move right steps over the merged selection B5:C5.
            Add("merge|B5:C5")
            ' Traced from B5: right skips the merge to D5, whose D1 is empty, so "D"; left goes
            ' back to B5 and speaks B1's 数量 with the whole merge selected; down to B6 speaks A6's
            ' みかん, up to B5 speaks A5's りんご, and left to A5 speaks "A".
            Assert.AreEqual("右に進む,D", Say("右に進む"))
            Assert.AreEqual("D5", Entry("active"))
            Assert.AreEqual("左に進む,数量", Say("左に進む"))
            Assert.AreEqual("B5|B5:C5", Entry("active") & "|" & Entry("select"))
            Assert.AreEqual("下に下がる,みかん", Say("下に下がる"))
            Assert.AreEqual("上に上がる,りんご", Say("上に上がる"))
            Assert.AreEqual("左に進む,A", Say("左に進む"))
            ' Column A is the first column, so a further left move is refused and A5 stays active.
            Assert.AreEqual("セルを移動できません", Say("左に進む"))
            Assert.AreEqual("A5", Entry("active"))
        Finally
            My.Settings.guideRow = sRow
            My.Settings.guideCol = sCol
        End Try
    End Sub

    <Test>
    Public Sub Position_GoesToSpokenAddressAndReadsItBack()
        ' A spoken column and row move the active cell there; 現在の座標を読み上げ reads it back as "C,7".
        Assert.AreEqual("C列7行に移動します", Say("座標C列7行目"))
        Assert.AreEqual("C7", Entry("active"))
        Assert.AreEqual("C,7", Say("現在の座標を読み上げ"))
        ' An unreadable column echoes the phrase with 聞き取れません and leaves C7 active.
        Assert.AreEqual("座標ア列7行目,聞き取れません", Say("座標ア列7行目"))
        Assert.AreEqual("C7", Entry("active"))
    End Sub

    <Test>
    Public Sub ClearAndUndo_RestoreValueFormatAndPlace()
        Add("cell|B5|100", "format|B5|#,##0")
        ' Writing in number mode drops B5's #,##0 format, so the format part is empty.
        Assert.AreEqual("200", Say("二百", mduExcel.eMODE_FLAG.NumberOnly))
        Assert.AreEqual("200|", Entry("cell", "B5") & "|" & Entry("format", "B5"))
        ' Clearing empties the cell in number mode too.
        Assert.AreEqual("クリア", Say("クリア", mduExcel.eMODE_FLAG.NumberOnly))
        Assert.IsNull(Entry("cell", "B5"))
        Say("右に進む")
        ' Undo also moves back: the first undo returns to B5 and restores 200, the second restores
        ' 100 with its format, and the third finds no history.
        Assert.AreEqual("元に戻す", Say("元に戻す"))
        Assert.AreEqual("B5|200", Entry("active") & "|" & Entry("cell", "B5"))
        Assert.AreEqual("元に戻す", Say("元に戻す"))
        Assert.AreEqual("100|#,##0", Entry("cell", "B5") & "|" & Entry("format", "B5"))
        Assert.AreEqual("元に戻す,履歴はありません", Say("元に戻す"))
    End Sub

    <Test>
    Public Sub Shapes_CheckAndCircleMarksOnePerCellThenCleared()
        ' A shape already at row 3, column 3 must outlive 図形をクリア; shape keys are row,column, so
        ' the marks at B5 appear under 5,2.
        Add("shape|3,3:shape|9|1,1,1,1|1|0|0|1|1")
        Assert.AreEqual("チェックマーク", Say("チェックマーク"))
        Assert.AreEqual("polyline|66.96,78.12 72,88.2 79.2,73.8|1.5|0|1|1|1", Entry("shape", "5,2:shape"))
        Assert.AreEqual("丸いマーク", Say("丸いマーク"))
        ' The circle replaces the check mark, so B5 still holds one shape line and the book two
        ' shape lines in all.
        Assert.AreEqual("9|52.8,74.52,38.4,12.96|1.1|0|0|1|1", Entry("shape", "5,2:shape"))
        Assert.AreEqual(2, File.ReadAllLines(mBook).Count(Function(sLine) sLine.StartsWith("shape")))
        Assert.AreEqual("図形をクリア", Say("図形をクリア"))
        Assert.IsNull(Entry("shape", "5,2:shape"))
        Assert.IsNotNull(Entry("shape", "3,3:shape"))
        Edit("protect", "1")
        ' On a protected sheet the command is answered with its refusal and no shape is added.
        Assert.AreEqual("チェックマーク,保護されたシートには図形を挿入できません", Say("チェックマーク"))
        Assert.IsNull(Entry("shape", "5,2:shape"))
    End Sub

    <Test>
    Public Sub Macro_RunsWithSpokenArgumentOrFails()
        Dim sName As String = My.Settings.macroName1
        Dim bNum As Boolean = My.Settings.macroParaNum1
        My.Settings.macroName1 = "集計"
        My.Settings.macroParaNum1 = True
        Try
            Add("macro|集計|集計しました{0}")
            Assert.AreEqual("集計しました", Say("集計"))
            ' An empty argument is recorded as the ran line's value.
            Assert.AreEqual("", Entry("ran", "集計"))
            Assert.AreEqual("集計しました3", Say("集計 三"))
            Assert.AreEqual("ran" & vbTab & "集計" & vbTab & "3", File.ReadAllLines(mBook).Last())
            ' A name stored in capitals runs when recognised in small letters.
            Add("macro|CALC|計算しました{0}")
            My.Settings.macroName1 = "CALC"
            ' "calc" runs the macro stored as CALC.
            Assert.AreEqual("計算しました", Say("calc"))
            ' A macro the book does not hold fails in Excel.
            My.Settings.macroName1 = "合計"
            ' A macro the book does not hold is answered with cER_EXCEL_CTRL.
            Assert.AreEqual(mduExcel.cER_EXCEL_CTRL, Say("合計"))
        Finally
            My.Settings.macroName1 = sName
            My.Settings.macroParaNum1 = bNum
        End Try
    End Sub

    <Test>
    Public Sub KeepCellFormat_ConvertsByNumberAndDateFormat()
        Dim bKeep As Boolean = My.Settings.KeepCellFormat
        ' With KeepCellFormat on, a number goes into a #,##0 cell with its format kept, unlike
        ' ClearAndUndo's number mode, where the format was dropped.
        My.Settings.KeepCellFormat = True
        Try
            Add("format|B5|#,##0", "format|C5|yyyy/m/d", "format|D5|0.00")
            Assert.AreEqual("1500", Say("千五百"))
            Assert.AreEqual("1500|#,##0", Entry("cell", "B5") & "|" & Entry("format", "B5"))
            ' Clearing a number cell leaves it empty, and its format.
            Assert.AreEqual("クリア", Say("クリア"))
            ' The value is emptied but the format line stays.
            Assert.AreEqual("|#,##0", Entry("cell", "B5") & "|" & Entry("format", "B5"))
            Say("右に進む")
            ' A yyyy/m/d cell takes a date: the answer shows date and time, while the cell holds
            ' 2026/12/24.
            Assert.AreEqual("2026/12/24 00:00:00", Say("2026/12/24"))
            Assert.AreEqual("2026/12/24|yyyy/m/d", Entry("cell", "C5") & "|" & Entry("format", "C5"))
            ' A phrase that is no date is refused, and C5 keeps its earlier date.
            Assert.AreEqual("日付時刻として聞き取れません", Say("あした"))
            Assert.AreEqual("2026/12/24", Entry("cell", "C5"))
            ' A format that starts with 0.0 is a number format too.
            Say("右に進む")
            Assert.AreEqual("12", Say("十二"))
            Assert.AreEqual("12|0.00", Entry("cell", "D5") & "|" & Entry("format", "D5"))
        Finally
            My.Settings.KeepCellFormat = bKeep
        End Try
    End Sub

    <Test>
    Public Sub AutoMove_AdvancesAfterWriteButNotAfterUndo()
        Dim iAutoMove As Integer = My.Settings.autoMove
        Try
            ' autoMove 1 moves right after a write (B5 to C5), 2 moves down (C5 to C6).
            My.Settings.autoMove = 1
            Assert.AreEqual("1", Say("1"))
            Assert.AreEqual("C5", Entry("active"))
            My.Settings.autoMove = 2
            Assert.AreEqual("2", Say("2"))
            Assert.AreEqual("C6|2", Entry("active") & "|" & Entry("cell", "C5"))
            ' Undo puts the cell back to C5 and empties it; no auto move follows the undo.
            Assert.AreEqual("元に戻す", Say("元に戻す"))
            Assert.AreEqual("C5", Entry("active"))
            Assert.IsNull(Entry("cell", "C5"))
        Finally
            My.Settings.autoMove = iAutoMove
        End Try
    End Sub

    ''' <summary>btnSettings opens dlgRecogPara: what 保存 stores, the next phrase follows; a refused entry stores nothing.</summary>
    <Test>
    Public Sub SettingsDialog_SavedValuesTakeEffect_NonNumericRowRefused()
        Dim iAutoMove As Integer = My.Settings.autoMove
        Dim sRow As String = My.Settings.guideRow
        Dim arySaved = AppHarness.Answers
        ' "x" is refused as a row; the second pass sets "1", which is stored.
        Dim sGuideRow As String = "x"
        ' 保存 with the row filled in, after the answerer's call (a refusal is another modal box); a
        ' dialog still open after that was refused, and is cancelled.
        AppHarness.FillDialog = Sub(frm)
                                    Dim dlgPara = TryCast(frm, dlgRecogPara)
                                    If dlgPara Is Nothing Then
                                        Return
                                    End If
                                    If dlgPara.txtGuideRow.Text = sGuideRow Then
                                        AppHarness.Answers = {"キャンセル", "OK"}
                                    Else
                                        dlgPara.txtGuideRow.Text = sGuideRow
                                        dlgPara.rdoMoveLower.Checked = True
                                        AppHarness.Answers = {"OK"}
                                        dlgPara.BeginInvoke(New Action(AddressOf dlgPara.btnOk.PerformClick))
                                    End If
                                End Sub
        Dim openSettings = Function()
                               AppHarness.MainForm.btnSettings.PerformClick()
                               Return 0
                           End Function
        Try
            AppHarness.OnUi(openSettings)
            ' The refusal box's text was recorded by the answerer.
            Assert.That(AppHarness.Shown, Has.Some.Contains("数字を入力して下さい。"))
            Assert.AreEqual(iAutoMove, My.Settings.autoMove)
            Assert.AreEqual(sRow, My.Settings.guideRow)

            sGuideRow = "1"
            AppHarness.OnUi(openSettings)
            ' A new MySettings instance reads the stored settings, so this shows 保存 persisted
            ' autoMove and did not merely change it in memory.
            Assert.AreEqual(CInt(dlgRecogPara.eAUTO_MOVE.Bottom), New My.MySettings().autoMove)
            Assert.AreEqual("1", My.Settings.guideRow)
            Assert.AreEqual("1", Say("1"))
            ' The stored move-down setting takes B5 to B6 after the write.
            Assert.AreEqual("B6", Entry("active"))
        Finally
            AppHarness.Answers = arySaved
            AppHarness.FillDialog = Nothing
            My.Settings.autoMove = iAutoMove
            My.Settings.guideRow = sRow
            ' Saved again so the restored values, not the dialog's, are what is stored.
            My.Settings.Save()
        End Try
    End Sub

    <Test>
    Public Sub History_ClearedOnOtherSheetOrNewSavedTime()
        Say("1")
        ' Another sheet clears the undo history, but the value written stays.
        Edit("sheet", "Sheet2")
        Assert.AreEqual("元に戻す,履歴はありません", Say("元に戻す"))
        Assert.AreEqual("1", Entry("cell", "B5"))
        Say("2")
        ' A new saved time clears the history too.
        Edit("saved", "2026/12/01 10:05:00")
        Assert.AreEqual("元に戻す,履歴はありません", Say("元に戻す"))
        Assert.AreEqual("2", Entry("cell", "B5"))
    End Sub

    <Test>
    Public Sub WatchExcelOpen_ClearsHistoryWhenCaptionChanges()
        ' Going to another book and back clears the history even though the first book is
        ' unchanged.
        Dim sFirst As String = mBook
        Say("1")
        File.Copy(sFirst, Path.Combine(mDir, "お試しBook2.txt"))
        Environment.SetEnvironmentVariable("WELROVIK_EXCEL_BOOK", Path.Combine(mDir, "お試しBook2.txt"))
        Watch()
        Environment.SetEnvironmentVariable("WELROVIK_EXCEL_BOOK", sFirst)
        Watch()
        Assert.AreEqual("元に戻す,履歴はありません", Say("元に戻す"))
        Assert.AreEqual("1", Entry("cell", "B5"))
    End Sub

    <Test>
    Public Sub Mistakes_AnswerTheirOwnTexts()
        ' The refusals below are the trial mode's, so the test first checks that the mode is on.
        Assert.IsTrue(mduExcel.gOtameshiMode)
        ' B2 is the one unlocked cell, and B3 holds a formula.
        Add("active|B2", "cell|B3|=B1+B2", "unlocked|B2")
        Assert.AreEqual("数値として聞き取れません", Say("あいう", mduExcel.eMODE_FLAG.NumberOnly))
        Assert.IsNull(Entry("cell", "B2"))
        Say("下に下がる")
        ' B3's formula is not overwritten.
        Assert.AreEqual("セルに計算式が存在します", Say("5"))
        Assert.AreEqual("=B1+B2", Entry("cell", "B3"))
        Say("下に下がる")
        Edit("protect", "1")
        ' With the sheet protected, locked B4 refuses the write while unlocked B2 takes 7.
        Assert.AreEqual("セルは保護されています", Say("5"))
        Assert.IsNull(Entry("cell", "B4"))
        Edit("active", "B2")
        Assert.AreEqual("7", Say("7"))
        Assert.AreEqual("7", Entry("cell", "B2"))
        Say("座標J列9行目")
        ' J9 lies outside the trial's A1:H8.
        Assert.AreEqual("入力できるセルは A1からH8 の範囲内です", Say("8"))
        Edit("window", "minimized")
        Assert.AreEqual(mduExcel.cER_XL_MINIMIZED, Say("8"))
        Assert.IsNull(Entry("cell", "J9"))
        ' A book whose name lacks お試し is refused in trial mode.
        Book("Book.txt", "active|B5")
        Assert.AreEqual("Excelのファイル名に、お試しが含まれていません", Say("8"))
        Assert.IsNull(Entry("cell", "B5"))
        File.Delete(mBook)
        ' With the book file gone, no Excel is found.
        Assert.AreEqual(mduExcel.cER_NOT_FIND_EXCEL, Say("8"))
    End Sub

    Private Function Say(sPhrase As String, Optional modeFlags As mduExcel.eMODE_FLAG = mduExcel.eMODE_FLAG.None) As String
        Return AppHarness.Say(sPhrase, modeFlags)
    End Function
End Class
