Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 导入CAD (069 ImportCADClass): the command hands the import on to the host's own CAD import, which the host runs
    ''' once the command has ended.
    ''' </summary>
    <TestFixture>
    Public Class ImportCadCommandTests
        <Test>
        Public Sub TheCommandPostsTheHostsCadImport()
            Dim ui As New UIApplication(New Application("2019"))
            Dim message As String = ""
            Dim result = New CADIntoLibIxreVik.ImportCADClass().Execute(New ExternalCommandData(ui), message, New ElementSet())
            Assert.That(result, [Is].EqualTo(Result.Succeeded))
            Assert.That(ui.PostedCommands.Select(Function(c) c.Id), [Is].EqualTo({RevitCommandId.LookupPostableCommandId(PostableCommand.ImportCAD).Id}))
        End Sub
    End Class
End Namespace
