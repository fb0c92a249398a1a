''' <summary>The conversion rules every voice input rests on.</summary>
Public Class RuleTests
    <Test>
    Public Sub ConvertToNumStr_ReadsSpokenNumbers()
        Assert.AreEqual("12345", mduExcel.ConvertToNumStr("一万二千三百四十五"))
        Assert.AreEqual("300", mduExcel.ConvertToNumStr("三百"))
        Assert.AreEqual("15", mduExcel.ConvertToNumStr("十五"))
        Assert.AreEqual("-3.5", mduExcel.ConvertToNumStr("マイナス3点5"))
        Assert.AreEqual("200000003", mduExcel.ConvertToNumStr("2億3"))
        Assert.AreEqual("80000", mduExcel.ConvertToNumStr("八幡"))
        ' Anything that is not a number reads as "".
        Assert.AreEqual("", mduExcel.ConvertToNumStr("りんご"))
    End Sub

    <Test>
    Public Sub ConvertToAlphaStr_SymbolsBracketsCaseAndSpaces()
        ' Symbol words in table order: セミコロン is not read as セミ + コロン.
        Assert.AreEqual("A;B", mduExcel.ConvertToAlphaStr("aセミコロンb", False, False))
        ' Every second bracket of a kind closes it.
        Assert.AreEqual("( X [ Y ) ]", mduExcel.ConvertToAlphaStr("丸括弧 x 角括弧 y 丸括弧 角括弧", False, False))
        Assert.AreEqual("abc@d", mduExcel.ConvertToAlphaStr("A B C アットマーク D", True, True))
        ' A space next to Japanese text stays.
        Assert.AreEqual("AB 東京", mduExcel.ConvertToAlphaStr("a b 東京", False, True))
    End Sub

    <Test>
    Public Sub ConvertToAlphaStr_RemovesCodePrefix()
        Dim saved = My.Settings.CodePrefix
        Try
            My.Settings.CodePrefix = "code="
            mduExcel.SetCodePrefix()
            Assert.AreEqual("X1", mduExcel.ConvertToAlphaStr("CODE = X1", False, True))
            Assert.AreEqual("X1", mduExcel.ConvertToAlphaStr("code=X1", False, True))
        Finally
            My.Settings.CodePrefix = saved
            mduExcel.SetCodePrefix()
        End Try
    End Sub

    <Test>
    Public Sub CheckXlsAddrStr_ReadsSpokenAddresses()
        Dim sPos As String = ""
        Assert.AreEqual(mduExcel.eMOVE_DIR.Position, mduExcel.CheckXlsAddrStr("座標B列5行目", sPos))
        Assert.AreEqual("B,5", sPos)
        ' Misheard words are mended and a leading K of two letters reads as A.
        mduExcel.CheckXlsAddrStr("座標猛烈12行目", sPos)
        Assert.AreEqual("O,12", sPos)
        mduExcel.CheckXlsAddrStr("座標KB列3行目", sPos)
        Assert.AreEqual("AB,3", sPos)
        ' A column that is no letters is still a position, with no address.
        Assert.AreEqual(mduExcel.eMOVE_DIR.Position, mduExcel.CheckXlsAddrStr("座標あ列5行目", sPos))
        Assert.AreEqual("", sPos)
        Assert.AreEqual(mduExcel.eMOVE_DIR.None, mduExcel.CheckXlsAddrStr("右に進む", sPos))
    End Sub

    <Test>
    Public Sub AppendMaruQuestion_EndsSentences()
        mduEditorCtl.CreateLineEndItems(True)
        ' Eight characters or fewer are left alone.
        Assert.AreEqual("そうですね", mduEditorCtl.AppendMaruQuestion("そうですね"))
        Assert.AreEqual("今日はとても良い天気です。" & vbCrLf, mduEditorCtl.AppendMaruQuestion("今日はとても良い天気です"))
        Assert.AreEqual("明日は雨が降るでしょうか？" & vbCrLf, mduEditorCtl.AppendMaruQuestion("明日は雨が降るでしょうか"))
        ' A sentence ending in また goes on: no mark.
        Assert.AreEqual("今日も明日も、そしてまた" & vbCrLf, mduEditorCtl.AppendMaruQuestion("今日も明日も、そしてまた"))
    End Sub
End Class
