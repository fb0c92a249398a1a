Imports System.Reflection
Imports NUnit.Framework.Api
Imports NUnit.Framework.Interfaces
Imports NUnit.Framework.Internal

''' <summary>
''' Runs this assembly's NUnit tests in this process, so that Application.StartupPath is the
''' test folder, where the build puts WelroVik.exe with its files. Prints "N passed, N failed".
''' Arguments are test names (or parts of them) to run; none runs all.
''' </summary>
Public Module TestMain
    Private Class Listener
        Implements ITestListener
        Public Passed As Integer
        Public Failed As Integer
        Public Skipped As Integer
        ' NUnit captures Console while a test runs, so results go to the stream saved at start.
        Public ReadOnly Out As IO.TextWriter = Console.Out
        Public Sub TestStarted(test As ITest) Implements ITestListener.TestStarted
        End Sub
        Public Sub TestFinished(result As ITestResult) Implements ITestListener.TestFinished
            If result.Test.IsSuite Then Return
            Select Case result.ResultState.Status
                Case TestStatus.Passed
                    Passed += 1
                    Out.WriteLine("PASS " & result.FullName)
                Case TestStatus.Failed
                    Failed += 1
                    Out.WriteLine("FAIL " & result.FullName & vbLf & "  " & result.Message & vbLf & result.StackTrace)
                Case Else
                    Skipped += 1
                    Out.WriteLine("SKIP " & result.FullName & " " & result.Message)
            End Select
        End Sub
        Public Sub TestOutput(output As TestOutput) Implements ITestListener.TestOutput
            Out.Write(output.Text)
        End Sub
        Public Sub SendMessage(message As TestMessage) Implements ITestListener.SendMessage
        End Sub
    End Class

    Private Class NameFilter
        Inherits TestFilter
        Private ReadOnly mNames As String()
        Public Sub New(aryName As String())
            mNames = aryName
        End Sub
        Public Overrides Function Match(test As ITest) As Boolean
            Return Not test.IsSuite AndAlso mNames.Any(Function(sName) test.FullName.Contains(sName))
        End Function
        Public Overrides Function AddToXml(parentNode As TNode, recursive As Boolean) As TNode
            Return parentNode
        End Function
    End Class

    Public Function Main(args As String()) As Integer
        Dim objRunner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        objRunner.Load(Assembly.GetExecutingAssembly(), New Dictionary(Of String, Object))
        Dim objListener As New Listener
        Dim objFilter As ITestFilter = If(args.Length = 0, TestFilter.Empty, New NameFilter(args))
        objRunner.Run(objListener, objFilter)
        Console.WriteLine(String.Format("{0} passed, {1} failed, {2} skipped", objListener.Passed, objListener.Failed, objListener.Skipped))
        Return If(objListener.Failed = 0 AndAlso objListener.Passed > 0, 0, 1)
    End Function
End Module
