Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' A session of the Revit stand-in on a model that the test writes (lengths in millimetres), set up as a 040 command
''' sets it up (RevitData, the external event, 024's document), with the elements the user picks.
''' </summary>
Public NotInheritable Class WelreMexProject
    Public Const Mm As Double = 1 / 304.8
    Public ReadOnly Doc As Document
    Public ReadOnly UIApp As UIApplication
    Public ReadOnly CommandData As ExternalCommandData

    Public Sub New(ParamArray elements As XElement())
        Dim file As String = Path.Combine(Path.GetTempPath(), "welremex-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim model = <Model version="2019"><Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="4000"/></Model>
        model.Add(elements)
        model.Save(file)
        Dim app As New Application("2019")
        UIApp = New UIApplication(app)
        Doc = app.OpenDocumentFile(file)
        IO.File.Delete(file)
        CommandData = New ExternalCommandData(UIApp)
        RevitDevHelper.RevitData.Revit.InitData(CommandData)
        RevitDevHelper.ExterEventHandler.Register()
        FuncIxreVik.PubModule.doc = Doc
    End Sub

    ''' <summary>A pipe from one point to another ("x,y,z" in mm) on F1.</summary>
    Public Shared Function Pipe(id As Integer, from As String, [to] As String, Optional diameter As Integer = 100) As XElement
        Return <Pipe id=<%= id %> level="2" from=<%= from %> to=<%= [to] %> diameter=<%= diameter %>/>
    End Function

    ''' <summary>A generic-model family with one type of the size given (b x h across, H high).</summary>
    Public Shared Function GenericFamily(id As Integer, name As String, symbolName As String, Optional b As Integer = 200, Optional h As Integer = 200, Optional height As Integer = 300) As XElement
        Return <Family id=<%= id %> name=<%= name %> category="OST_GenericModel">
                   <Symbol id=<%= id + 1 %> name=<%= symbolName %>>
                       <Param name="b" type="Length" value=<%= b %>/><Param name="h" type="Length" value=<%= h %>/><Param name="H" type="Length" value=<%= height %>/>
                   </Symbol>
               </Family>
    End Function

    Public Shared Function Instance(id As Integer, symbol As Integer, at As String) As XElement
        Return <FamilyInstance id=<%= id %> symbol=<%= symbol %> level="2" at=<%= at %> rotation="0"/>
    End Function

    Public Function Element(id As Integer) As Element
        Return Doc.GetElement(New ElementId(id))
    End Function

    ''' <summary>What the user picks: the elements selected.</summary>
    Public Sub Pick(ParamArray ids As Integer())
        UIApp.ActiveUIDocument.Selection.SetElementIds(ids.Select(Function(i) New ElementId(i)).ToList())
    End Sub

    Public Shared Function Feet(mm As Double) As Double
        Return mm * Mm
    End Function
End Class
