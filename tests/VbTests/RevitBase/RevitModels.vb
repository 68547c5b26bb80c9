Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Starts a host session on the Revit stand-in with a model file that a test writes (lengths in millimetres).
''' </summary>
Public NotInheritable Class RevitModels
    Public Const Mm As Double = 1 / 304.8

    ''' <summary>Writes the model to a file of its own and opens it in a new session of the given Revit version (and host
    ''' language, which names the categories).</summary>
    Public Shared Function Open(model As XElement, Optional version As String = "2019", Optional language As LanguageType = LanguageType.English_USA) As Document
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "revit-model-" & Guid.NewGuid().ToString("N") & ".xml")
        model.Save(path)
        Dim app As New Application(version, language)
        Dim ui As New UIApplication(app)
        RevitLibIxreVik.RevitVersion.Init(app)
        Return app.OpenDocumentFile(path)
    End Function

    ''' <summary>Runs the change in a transaction of its own, as the program's commands do.</summary>
    Public Shared Sub Change(doc As Document, work As Action)
        Using t As New Transaction(doc, "test")
            t.Start()
            work()
            t.Commit()
        End Using
    End Sub

    ''' <summary>The property classes the add-in ships (PropertyConfig\属性设置.xml beside it), loaded as the add-in loads
    ''' them when a project opens.</summary>
    Public Shared Sub ShippedPropertyClasses(doc As Document)
        Call New UIClassIxrevik.RibbonAddClass().InitProjectEx(doc)
    End Sub

    ''' <summary>A property file of a test's own case for RevitDBOClass.NewInitProPerties: one class with the given
    ''' properties.</summary>
    Public Shared Function PropertyFile(className As String, guid As String, newGuid As String, ParamArray names() As String) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "revit-props-" & System.Guid.NewGuid().ToString("N") & ".xml")
        Dim params = <Params GUID=<%= guid %> NewGuid=<%= newGuid %> Name=<%= className %>>
                         <%= From n In names Select <Param Name=<%= n %> Value=""/> %>
                     </Params>
        Call <Properties><%= params %></Properties>.Save(path)
        Return path
    End Function
End Class
