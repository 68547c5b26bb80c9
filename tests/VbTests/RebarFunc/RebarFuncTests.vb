Imports DataStructureLib
Imports NUnit.Framework
Imports RebarFunc

''' <summary>
''' 019 RebarFunc: the rules that its callers' beam-rebar jobs (027, 031, 055, 069) rest on, on input the test makes:
''' the order in which a beam's spans are taken (FKCompareDe, by span number).
''' </summary>
<TestFixture>
Public Class RebarFuncTests
    Private Shared Function Span(num As Integer) As GirderFKModel
        Dim s As New GirderFKModel
        s.Girdernum = num
        Return s
    End Function

    <Test>
    Public Sub SpansAreTakenInTheOrderOfTheirNumbers()
        Dim spans As New ArrayList From {Span(3), Span(1), Span(4), Span(2)}
        spans.Sort(New FKCompareDe)
        Assert.That(spans.Cast(Of GirderFKModel)().Select(Function(s) s.Girdernum), [Is].EqualTo({1, 2, 3, 4}))
    End Sub
End Class
