''' <summary>The conversion rules every voice input rests on.</summary>
Public Class RuleTests
    <Test>
    Public Sub ConvertToNumStr_ReadsKanjiNumbers()
        Assert.AreEqual("12345", mduExcel.ConvertToNumStr("一万二千三百四十五"))
    End Sub
End Class
