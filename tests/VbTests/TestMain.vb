Imports System.Reflection
Imports NUnit.Framework.Api
Imports NUnit.Framework.Interfaces
Imports NUnit.Framework.Internal

' Minimal in-process NUnit runner (what NUnitLite would do; NUnitLite is not served here).
' Usage: mono VbTests.exe [substring-of-test-name]
Public Module TestMain
    ' NUnit redirects Console.Out while a test runs, so report through the real stdout
    Private ReadOnly Out As IO.TextWriter = New IO.StreamWriter(Console.OpenStandardOutput()) With {.AutoFlush = True}

    Private Class Listener
        Implements ITestListener
        Public Sub TestStarted(test As ITest) Implements ITestListener.TestStarted
        End Sub
        Public Sub TestFinished(r As ITestResult) Implements ITestListener.TestFinished
            If r.Test.IsSuite Then Return
            Dim status = r.ResultState.Status
            Dim tag = If(status = TestStatus.Passed, "PASS", If(status = TestStatus.Failed, "FAIL", status.ToString().ToUpperInvariant()))
            Out.WriteLine(tag & " " & r.FullName)
            If status = TestStatus.Failed Then Out.WriteLine("    " & r.Message.Replace(vbLf, vbLf & "    "))
            If status = TestStatus.Failed AndAlso r.StackTrace IsNot Nothing Then Out.WriteLine("    " & String.Join(vbLf & "    ", r.StackTrace.Split(ChrW(10)).Take(8)))
        End Sub
        Public Sub TestOutput(output As TestOutput) Implements ITestListener.TestOutput
            Out.Write(output.Text)
        End Sub
        Public Sub SendMessage(message As TestMessage) Implements ITestListener.SendMessage
        End Sub
    End Class

    Private Class NameFilter
        Inherits TestFilter
        Private ReadOnly _part As String
        Public Sub New(part As String)
            _part = part
        End Sub
        Public Overrides Function Match(test As ITest) As Boolean
            Return test.FullName.IndexOf(_part, StringComparison.OrdinalIgnoreCase) >= 0
        End Function
        Public Overrides Function AddToXml(parentNode As TNode, recursive As Boolean) As TNode
            Return parentNode.AddElement("name-filter", _part)
        End Function
    End Class

    Public Function Main(args As String()) As Integer
        Dim runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        Dim loaded = runner.Load(Assembly.GetExecutingAssembly(), New Dictionary(Of String, Object)())
        ' --fixtures: list the test classes, one a line, so that a script can run each in a process of its own
        If args.Length > 0 AndAlso args(0) = "--fixtures" Then
            ListFixtures(loaded)
            Return 0
        End If
        Dim filter As ITestFilter = If(args.Length > 0, New NameFilter(args(0)), TestFilter.Empty)
        Dim result = runner.Run(New Listener(), filter)
        Dim failed = result.FailCount
        ' errors in OneTimeSetUp etc. show up as a failed suite with no failed test cases
        If failed = 0 AndAlso result.ResultState.Status = TestStatus.Failed Then
            Console.WriteLine("SUITE FAILURE: " & result.Message)
            failed = 1
        End If
        Console.WriteLine(result.PassCount & " passed, " & failed & " failed, " & (result.SkipCount + result.InconclusiveCount) & " skipped")
        Return If(failed = 0, 0, 1)
    End Function

    Private Sub ListFixtures(test As ITest)
        If test.IsSuite AndAlso test.TypeInfo IsNot Nothing AndAlso test.Tests.Any(Function(t) Not t.IsSuite) Then
            Out.WriteLine(test.FullName & ".")
        End If
        For Each child In test.Tests
            ListFixtures(child)
        Next
    End Sub
End Module
