Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Namespace CADIntoLibTests

    ''' <summary>
    ''' What the MEP conversions of 069 (水平管转化, 立管转化 ...) start from: a plan in the Revit stand-in, with the
    ''' program's data set (where the forms keep their settings), an MEP drawing (ASCII DXF) linked into it, and the
    ''' drawing's layers as the extraction keeps them (RevitDwgClass.AllLayerCol, keyed "link id-layer").
    ''' </summary>
    Friend Class MepDrawing
        Public Doc As Document
        Public Layers As Collection
        Public Import As ImportInstance

        ''' <summary>Opens the model: two levels 3600 apart, a plan of F1, and the MEP types given.</summary>
        Public Sub New(modelElements As IEnumerable(Of XElement))
            Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "mep-" & Guid.NewGuid().ToString("N"))
            IO.Directory.CreateDirectory(folder)
            Dim file As String = IO.Path.Combine(folder, "model.xml")
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <Level id="3" name="F2" elevation="3600"/>
                     <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                     <ViewPlan id="22" name="F1" level="2" type="25"/>
                     <%= modelElements %>
                 </Model>.Save(file)
            Dim app As New Application("2019")
            Dim ui As New UIApplication(app)
            RevitLibIxreVik.RevitVersion.Init(app)
            Doc = app.OpenDocumentFile(file)
            ui.ActiveUIDocument.ActiveView = CType(Doc.GetElement(New ElementId(22)), View)
            RevitModels.ShippedPropertyClasses(Doc)
            ' what the commands' start (AZRevitInit) hands the conversions
            CADIntoLibIxreVik.PubModule.m_doc = Doc
            CADIntoLibIxreVik.PubModule.m_app = app
            CADIntoLibIxreVik.PubModule.commandData = New ExternalCommandData(ui)
            FuncIxreVik.PubModule.doc = Doc
        End Sub

        ''' <summary>Links the drawing (an ASCII DXF of the entities given, millimetres) into the plan, as the user links it,
        ''' and reads its layers as the extraction does (RevitDwgClass.GetDwgLayerData: geometry and texts).</summary>
        Public Sub Link(ParamArray entities As String())
            Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "mep-dxf-" & Guid.NewGuid().ToString("N"))
            IO.Directory.CreateDirectory(folder)
            IO.File.WriteAllText(IO.Path.Combine(folder, "mep.dxf"), ("0\nSECTION\n2\nENTITIES\n" & String.Concat(entities) & "0\nENDSEC\n0\nEOF\n").Replace("\n", vbCrLf))
            Dim importId As ElementId = Nothing
            Using t As New Transaction(Doc, "链接CAD")
                t.Start()
                Doc.Import(folder & "\mep.dxf", New DWGImportOptions(), Doc.ActiveView, importId)
                t.Commit()
            End Using
            Import = CType(Doc.GetElement(importId), ImportInstance)
            FuncIxreVik.RevitDwgClass.m_doc = Doc
            Layers = FuncIxreVik.RevitDwgClass.GetDwgLayerData(Doc, Import, True, True, True, False)
        End Sub

        ''' <summary>The key of a layer of the linked drawing in Layers.</summary>
        Public Function Layer(name As String) As String
            Return Import.Id.ToString() & "-" & name
        End Function

        Public Shared Function DxfLine(layer As String, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As String
            Return String.Format("0\nLINE\n8\n{0}\n10\n{1}\n20\n{2}\n30\n0\n11\n{3}\n21\n{4}\n31\n0\n", layer, x1, y1, x2, y2)
        End Function

        Public Shared Function DxfCircle(layer As String, x As Double, y As Double, r As Double) As String
            Return String.Format("0\nCIRCLE\n8\n{0}\n10\n{1}\n20\n{2}\n30\n0\n40\n{3}\n", layer, x, y, r)
        End Function

        Public Shared Function DxfText(layer As String, x As Double, y As Double, text As String) As String
            Return String.Format("0\nTEXT\n8\n{0}\n10\n{1}\n20\n{2}\n30\n0\n40\n300\n1\n{3}\n50\n0\n", layer, x, y, text)
        End Function

        Public Function Elements(Of T As Element)() As List(Of T)
            Return New FilteredElementCollector(Doc).OfClass(GetType(T)).WhereElementIsNotElementType().Cast(Of T)().ToList()
        End Function
    End Class
End Namespace
