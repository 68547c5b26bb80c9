Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex: 删除支吊架 checks the licence (AssemblyNumber) and stops there while the lock refuses (the
''' licence-server stand-in on 127.0.0.1), before its window opens or the model changes. (支吊架布置's check, for
''' Support, is the same call; its windows hold WPF hosts, which Mono can't load, so that command doesn't start here.)
''' </summary>
<TestFixture>
Public Class WelreMexLicenceTests
    <Test>
    Public Sub DeletingHangersStopsAtTheLicenceCheck()
        Dim p As New P(P.Pipe(10, "0,0,3000", "6000,0,3000"), P.GenericFamily(30, "U型吊架", "U型吊架"), P.Instance(40, 31, "3000,0,2850"))
        p.Pick(10)
        RefusedLicence.Run(Sub()
                               Using w As New MessageBoxWatcher()
                                   For Each cmd As IExternalCommand In {New DeleteHanger()}
                                       Assert.That(cmd.Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Failed), cmd.GetType().Name)
                                   Next
                               End Using
                           End Sub)
        Assert.That(OpenFormsNow().Select(Function(f) f.Name), Has.None.EqualTo("DeleteHangerForm"))
        Assert.That(p.Element(40), [Is].Not.Null)
    End Sub
End Class
