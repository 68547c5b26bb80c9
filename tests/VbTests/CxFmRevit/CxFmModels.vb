Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' A host session for the modelling module (066 CxFmRevitBase, 001 CxFmRevitLib) on the Revit stand-in: the add-in's
''' start readies the module (CxFmRevitBase.Init.Init, as 038 RibbonAddClass.OnStartup does), then the model opens.
''' </summary>
Public NotInheritable Class CxFmModels
    Public Shared Function Open(model As XElement) As Document
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "cxfm-model-" & Guid.NewGuid().ToString("N") & ".xml")
        model.Save(path)
        Dim app As New Application(CStr(model.@version))
        Dim ui As New UIApplication(app)
        RevitLibIxreVik.RevitVersion.Init(app)
        CxFmRevitBase.Init.Init(New UIControlledApplication(ui, New AddInId(Guid.NewGuid())))
        Return app.OpenDocumentFile(path)
    End Function

    ''' <summary>
    ''' The program's property classes (RevitDBOClass.NewInitProPerties): each records its own name as 构件类型.
    ''' </summary>
    Public Shared Sub LoadClasses(doc As Document, ParamArray classNames() As String)
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "cxfm-props-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim n As Integer = 0
        Dim file = <Properties>
                       <%= From c In classNames
                           Let i = Threading.Interlocked.Increment(n)
                           Select <Params GUID=<%= "d0d0d0d0-0000-0000-0001-" & i.ToString("000000000000") %>
                                      NewGuid=<%= "d0d0d0d0-0000-0000-0002-" & i.ToString("000000000000") %> Name=<%= c %>>
                                      <Param Name="构件类型" Value=<%= c %>/>
                                  </Params> %>
                   </Properties>
        file.Save(path)
        RevitLibIxreVik.RevitDBOClass.NewInitProPerties(doc, path)
    End Sub

    Public Shared Function ClassOf(doc As Document, e As Element) As String
        Return RevitLibIxreVik.RevitDBOClass.GetPropertyValue(e, "构件类型", doc)
    End Function
End Class
