''' <summary>
''' The modes the page asks for on load (inpmode_req=). The server keeps the flags of the last
''' phrase (shared), so each case first posts an empty phrase ("XX^") with known flags, which sets
''' them and does nothing else.
''' </summary>
Public Class InputModeTests
    Private Function Modes(modeFlags As mduExcel.eMODE_FLAG) As String
        AppHarness.Say("", modeFlags)
        Return AppHarness.Post("inpmode_req=")
    End Function

    <Test>
    Public Sub InpmodeReq_AnswersTheModesTheSettingsImply()
        AppHarness.Start()
        Dim allFlags = mduExcel.eMODE_FLAG.NumberOnly Or mduExcel.eMODE_FLAG.LowerCase Or mduExcel.eMODE_FLAG.RemoveSpace
        Dim bKeep = My.Settings.KeepCellFormat
        Dim bCont = My.Settings.continuous
        Try
            My.Settings.KeepCellFormat = False
            My.Settings.continuous = False
            Assert.AreEqual("{""Number"":1,""LowerCase"":1,""RemoveSpace"":1,""KeepCellFormat"":0,""Continuous"":0}", Modes(allFlags))
            ' セルの表示形式を維持するときは空白除去しない
            My.Settings.KeepCellFormat = True
            My.Settings.continuous = True
            Assert.AreEqual("{""Number"":1,""LowerCase"":1,""RemoveSpace"":0,""KeepCellFormat"":1,""Continuous"":1}", Modes(allFlags))
        Finally
            My.Settings.KeepCellFormat = bKeep
            My.Settings.continuous = bCont
        End Try
    End Sub

    ''' <summary>
    ''' The page sends the Continuous bit with every phrase. After the setting is turned off the
    ''' reloaded page must still get Continuous 0.
    ''' </summary>
    <Test>
    Public Sub InpmodeReq_ContinuousFollowsTheSettingAfterItIsTurnedOff()
        AppHarness.Start()
        Dim bCont = My.Settings.continuous
        Try
            My.Settings.continuous = False
            StringAssert.Contains("""Continuous"":0", Modes(mduExcel.eMODE_FLAG.Continuous))
        Finally
            My.Settings.continuous = bCont
        End Try
    End Sub
End Class
