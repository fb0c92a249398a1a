''' <summary>
''' Voice input into Excel through SoundInServer, on the Excel stand-in's workbook file (fields
''' written with "|" here for TAB). The program runs in trial mode: cells A1:H8, お試し in the name.
''' </summary>
Public Class ExcelTests
    Private mDir, mBook, mOldBook As String

    <SetUp>
    Public Sub OpenBook()
        AppHarness.Start()
        mOldBook = Environment.GetEnvironmentVariable("WELROVIK_EXCEL_BOOK")
        mDir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(mDir)
        Book("お試しBook.txt", "active|B5", "cell|B1|数量", "cell|C1|単価", "cell|A5|りんご", "cell|A6|みかん")
    End Sub

    <TearDown>
    Public Sub CloseBook()
        Environment.SetEnvironmentVariable("WELROVIK_EXCEL_BOOK", mOldBook)
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>Writes a saved book with these lines, points the stand-ins at it and lets the watch see it.</summary>
    Private Sub Book(name As String, ParamArray lines As String())
        mBook = Path.Combine(mDir, name)
        File.WriteAllLines(mBook, {"saved|2026/12/01 10:00:00", "window|normal", "sheet|Sheet1", "protect|0"}.Concat(lines).Select(Function(l) l.Replace("|", vbTab)))
        Environment.SetEnvironmentVariable("WELROVIK_EXCEL_BOOK", mBook)
        Watch()
    End Sub

    Private Sub Watch()
        AppHarness.OnUi(Function()
                            mduExcel.WatchExcelOpen()
                            Return True
                        End Function)
    End Sub

    ''' <summary>The rest of the book's first line starting with these fields, Nothing if none.</summary>
    Private Function Entry(ParamArray keys As String()) As String
        Dim p As String = String.Join(vbTab, keys) & vbTab
        Return File.ReadAllLines(mBook).Where(Function(l) l.StartsWith(p)).Select(Function(l) l.Substring(p.Length).Replace(vbTab, "|")).FirstOrDefault()
    End Function

    ''' <summary>Replaces the book's line of this kind, as Excel would change it meanwhile.</summary>
    Private Sub Edit(kind As String, value As String)
        File.WriteAllLines(mBook, File.ReadAllLines(mBook).Select(Function(l) If(l.StartsWith(kind & vbTab), kind & vbTab & value, l)))
    End Sub

    ''' <summary>Appends lines to the book (a later active, sheet ... line wins).</summary>
    Private Sub Add(ParamArray lines As String())
        File.AppendAllLines(mBook, lines.Select(Function(l) l.Replace("|", vbTab)))
    End Sub

    <Test>
    Public Sub Write_NumbersInNumberModeAndLettersInTextMode()
        Assert.AreEqual("1234", Say("千二百三十四", mduExcel.eMODE_FLAG.NumberOnly))
        Assert.AreEqual("1234", Entry("cell", "B5"))
        Assert.AreEqual("ABC-12", Say("abc ハイフン 12", mduExcel.eMODE_FLAG.RemoveSpace))
        Assert.AreEqual("ABC-12", Entry("cell", "B5"))
        ' The user dictionary comes first of all.
        Dim dic As String = Path.Combine(Application.StartupPath, "UserDic.txt")
        File.WriteAllText(dic, "えっくすわい" & vbTab & "XY" & vbCrLf)
        dlgUserDic.LoadDictionary()
        Try
            Assert.AreEqual("XY1", Say("えっくすわい1"))
            Assert.AreEqual("XY1", Entry("cell", "B5"))
        Finally
            File.Delete(dic)
            dlgUserDic.LoadDictionary()
        End Try
        ' A spoken formula is written as text.
        Assert.AreEqual("'=1", Say("=1"))
        Assert.AreEqual("'=1", Entry("cell", "B5"))
    End Sub

    <Test>
    Public Sub Move_SpeaksGuideRowAndColumn()
        Dim row As String = My.Settings.guideRow, col As String = My.Settings.guideCol
        My.Settings.guideRow = "1"
        My.Settings.guideCol = "A"
        Try
            ' The move right steps over the merged selection B5:C5.
            Add("merge|B5:C5")
            Assert.AreEqual("右に進む,D", Say("右に進む"))
            Assert.AreEqual("D5", Entry("active"))
            Assert.AreEqual("左に進む,数量", Say("左に進む"))
            Assert.AreEqual("B5|B5:C5", Entry("active") & "|" & Entry("select"))
            Assert.AreEqual("下に下がる,みかん", Say("下に下がる"))
            Assert.AreEqual("上に上がる,りんご", Say("上に上がる"))
            Assert.AreEqual("左に進む,A", Say("左に進む"))
            Assert.AreEqual("セルを移動できません", Say("左に進む"))
            Assert.AreEqual("A5", Entry("active"))
        Finally
            My.Settings.guideRow = row
            My.Settings.guideCol = col
        End Try
    End Sub

    <Test>
    Public Sub Position_GoesToSpokenAddressAndReadsItBack()
        Assert.AreEqual("C列7行に移動します", Say("座標C列7行目"))
        Assert.AreEqual("C7", Entry("active"))
        Assert.AreEqual("C,7", Say("現在の座標を読み上げ"))
        Assert.AreEqual("座標ア列7行目,聞き取れません", Say("座標ア列7行目"))
        Assert.AreEqual("C7", Entry("active"))
    End Sub

    <Test>
    Public Sub ClearAndUndo_RestoreValueFormatAndPlace()
        Add("cell|B5|100", "format|B5|#,##0")
        Assert.AreEqual("200", Say("二百", mduExcel.eMODE_FLAG.NumberOnly))
        Assert.AreEqual("200|", Entry("cell", "B5") & "|" & Entry("format", "B5"))
        Assert.AreEqual("クリア", Say("クリア"))
        Assert.IsNull(Entry("cell", "B5"))
        Say("右に進む")
        Assert.AreEqual("元に戻す", Say("元に戻す"))
        Assert.AreEqual("B5|200", Entry("active") & "|" & Entry("cell", "B5"))
        Assert.AreEqual("元に戻す", Say("元に戻す"))
        Assert.AreEqual("100|#,##0", Entry("cell", "B5") & "|" & Entry("format", "B5"))
        Assert.AreEqual("元に戻す,履歴はありません", Say("元に戻す"))
    End Sub

    <Test>
    Public Sub Shapes_CheckAndCircleMarksOnePerCellThenCleared()
        Add("shape|3,3:shape|9|1,1,1,1|1|0|0|1|1")
        Assert.AreEqual("チェックマーク", Say("チェックマーク"))
        Assert.AreEqual("polyline|66.96,78.12 72,88.2 79.2,73.8|1.5|0|1|1|1", Entry("shape", "5,2:shape"))
        Assert.AreEqual("丸いマーク", Say("丸いマーク"))
        Assert.AreEqual("9|52.8,74.52,38.4,12.96|1.1|0|0|1|1", Entry("shape", "5,2:shape"))
        Assert.AreEqual(2, File.ReadAllLines(mBook).Count(Function(l) l.StartsWith("shape")))
        Assert.AreEqual("図形をクリア", Say("図形をクリア"))
        Assert.IsNull(Entry("shape", "5,2:shape"))
        Assert.IsNotNull(Entry("shape", "3,3:shape"))
        Edit("protect", "1")
        Assert.AreEqual("チェックマーク,保護されたシートには図形を挿入できません", Say("チェックマーク"))
        Assert.IsNull(Entry("shape", "5,2:shape"))
    End Sub

    <Test>
    Public Sub Macro_RunsWithSpokenArgumentOrFails()
        Dim name As String = My.Settings.macroName1, num As Boolean = My.Settings.macroParaNum1
        My.Settings.macroName1 = "集計"
        My.Settings.macroParaNum1 = True
        Try
            Add("macro|集計|集計しました{0}")
            Assert.AreEqual("集計しました", Say("集計"))
            Assert.AreEqual("", Entry("ran", "集計"))
            Assert.AreEqual("集計しました3", Say("集計 三"))
            Assert.AreEqual("ran" & vbTab & "集計" & vbTab & "3", File.ReadAllLines(mBook).Last())
            ' A macro the book does not hold fails in Excel.
            My.Settings.macroName1 = "合計"
            Assert.AreEqual(mduExcel.cER_EXCEL_CTRL, Say("合計"))
        Finally
            My.Settings.macroName1 = name
            My.Settings.macroParaNum1 = num
        End Try
    End Sub

    <Test>
    Public Sub KeepCellFormat_ConvertsByNumberAndDateFormat()
        Dim keep As Boolean = My.Settings.KeepCellFormat
        My.Settings.KeepCellFormat = True
        Try
            Add("format|B5|#,##0", "format|C5|yyyy/m/d")
            Assert.AreEqual("1500", Say("千五百"))
            Assert.AreEqual("1500|#,##0", Entry("cell", "B5") & "|" & Entry("format", "B5"))
            Say("右に進む")
            Assert.AreEqual("2026/12/24 00:00:00", Say("2026/12/24"))
            Assert.AreEqual("2026/12/24|yyyy/m/d", Entry("cell", "C5") & "|" & Entry("format", "C5"))
            Assert.AreEqual("日付時刻として聞き取れません", Say("あした"))
            Assert.AreEqual("2026/12/24", Entry("cell", "C5"))
        Finally
            My.Settings.KeepCellFormat = keep
        End Try
    End Sub

    <Test>
    Public Sub AutoMove_AdvancesAfterWriteButNotAfterUndo()
        Dim autoMove As Integer = My.Settings.autoMove
        Try
            My.Settings.autoMove = 1
            Assert.AreEqual("1", Say("1"))
            Assert.AreEqual("C5", Entry("active"))
            My.Settings.autoMove = 2
            Assert.AreEqual("2", Say("2"))
            Assert.AreEqual("C6|2", Entry("active") & "|" & Entry("cell", "C5"))
            Assert.AreEqual("元に戻す", Say("元に戻す"))
            Assert.AreEqual("C5", Entry("active"))
            Assert.IsNull(Entry("cell", "C5"))
        Finally
            My.Settings.autoMove = autoMove
        End Try
    End Sub

    <Test>
    Public Sub History_ClearedOnOtherSheetOrNewSavedTime()
        Say("1")
        Edit("sheet", "Sheet2")
        Assert.AreEqual("元に戻す,履歴はありません", Say("元に戻す"))
        Assert.AreEqual("1", Entry("cell", "B5"))
        Say("2")
        Edit("saved", "2026/12/01 10:05:00")
        Assert.AreEqual("元に戻す,履歴はありません", Say("元に戻す"))
        Assert.AreEqual("2", Entry("cell", "B5"))
    End Sub

    <Test>
    Public Sub WatchExcelOpen_ClearsHistoryWhenCaptionChanges()
        Dim first As String = mBook
        Say("1")
        File.Copy(first, Path.Combine(mDir, "お試しBook2.txt"))
        Environment.SetEnvironmentVariable("WELROVIK_EXCEL_BOOK", Path.Combine(mDir, "お試しBook2.txt"))
        Watch()
        Environment.SetEnvironmentVariable("WELROVIK_EXCEL_BOOK", first)
        Watch()
        Assert.AreEqual("元に戻す,履歴はありません", Say("元に戻す"))
        Assert.AreEqual("1", Entry("cell", "B5"))
    End Sub

    <Test>
    Public Sub Mistakes_AnswerTheirOwnTexts()
        Assert.IsTrue(mduExcel.gOtameshiMode)
        Add("active|B2", "cell|B3|=B1+B2", "unlocked|B2")
        Assert.AreEqual("数値として聞き取れません", Say("あいう", mduExcel.eMODE_FLAG.NumberOnly))
        Assert.IsNull(Entry("cell", "B2"))
        Say("下に下がる")
        Assert.AreEqual("セルに計算式が存在します", Say("5"))
        Assert.AreEqual("=B1+B2", Entry("cell", "B3"))
        Say("下に下がる")
        Edit("protect", "1")
        Assert.AreEqual("セルは保護されています", Say("5"))
        Assert.IsNull(Entry("cell", "B4"))
        Edit("active", "B2")
        Assert.AreEqual("7", Say("7"))
        Assert.AreEqual("7", Entry("cell", "B2"))
        Say("座標J列9行目")
        Assert.AreEqual("入力できるセルは A1からH8 の範囲内です", Say("8"))
        Edit("window", "minimized")
        Assert.AreEqual(mduExcel.cER_XL_MINIMAIZED, Say("8"))
        Assert.IsNull(Entry("cell", "J9"))
        Book("Book.txt", "active|B5")
        Assert.AreEqual("Excelのファイル名に、お試しが含まれていません", Say("8"))
        Assert.IsNull(Entry("cell", "B5"))
        File.Delete(mBook)
        Assert.AreEqual(mduExcel.cER_NOT_FIND_EXCEL, Say("8"))
    End Sub

    Private Function Say(phrase As String, Optional flags As mduExcel.eMODE_FLAG = mduExcel.eMODE_FLAG.None) As String
        Return AppHarness.Say(phrase, flags)
    End Function
End Class
