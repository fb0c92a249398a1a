''' <summary>
''' The modes the page asks for on load (inpmode_req=). The server keeps the flags of the last
''' phrase (shared), so each case first posts an empty phrase ("XX^") with known flags, which sets
''' them and does nothing else.
''' </summary>
Public Class InputModeTests
    Private Function Modes(flags As mduExcel.eMODE_FLAG) As String
        AppHarness.Say("", flags)
        Return AppHarness.Post("inpmode_req=")
    End Function

    <Test>
    Public Sub InpmodeReq_AnswersTheModesTheSettingsImply()
        AppHarness.Start()
        Dim all = mduExcel.eMODE_FLAG.NumberOnly Or mduExcel.eMODE_FLAG.LowerCase Or mduExcel.eMODE_FLAG.RemoveSpace
        Dim keep = My.Settings.KeepCellFormat, cont = My.Settings.continuous
        Try
            My.Settings.KeepCellFormat = False
            My.Settings.continuous = False
            Assert.AreEqual("{""Number"":1,""LowerCase"":1,""RemoveSpace"":1,""KeepCellFormat"":0,""Continuous"":0}", Modes(all))
            ' セルの表示形式を維持するときは空白除去しない
            My.Settings.KeepCellFormat = True
            My.Settings.continuous = True
            Assert.AreEqual("{""Number"":1,""LowerCase"":1,""RemoveSpace"":0,""KeepCellFormat"":1,""Continuous"":1}", Modes(all))
        Finally
            My.Settings.KeepCellFormat = keep
            My.Settings.continuous = cont
        End Try
    End Sub

    ''' <summary>
    ''' The page sends the Continuous bit with every phrase. After the setting is turned off the
    ''' reloaded page must still get Continuous 0.
    ''' </summary>
    <Test>
    Public Sub InpmodeReq_ContinuousFollowsTheSettingAfterItIsTurnedOff()
        AppHarness.Start()
        Dim cont = My.Settings.continuous
        Try
            My.Settings.continuous = True
            StringAssert.Contains("""Continuous"":1", Modes(mduExcel.eMODE_FLAG.Continuous))
            My.Settings.continuous = False
            StringAssert.Contains("""Continuous"":0", AppHarness.Post("inpmode_req="))
        Finally
            My.Settings.continuous = cont
        End Try
    End Sub
End Class
