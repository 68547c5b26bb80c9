Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 房间转化 (069 RoomChange, opened by RoomChangleCmd once its licence check has passed): 一键转化 makes a room in
    ''' every closed circuit of the plan's walls, and the confirmation (RoomConfirmation, 下一步) names each room after the
    ''' CAD label that lies in it, when the label holds one of the room keywords (室, 厅, …).
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class RoomChangeTests

        ''' <summary>
        ''' The plan both tests open, with its view active and what the command's start leaves set; layers gets the
        ''' drawing's layer of room names. The temporary model file's name begins with prefix.
        ''' </summary>
        Private Shared Function Plan(prefix As String, ByRef layers As Collection) As Document
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), prefix & Guid.NewGuid().ToString("N") & ".xml")
            ' two rooms side by side: an 8000 x 5000 box of walls split at x = 4000
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <Level id="3" name="F2" elevation="3000"/>
                     <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                     <ViewPlan id="22" name="F1" level="2" type="25"/>
                     <WallType id="4" name="200" width="200"/>
                     <Wall id="5" type="4" baseLevel="2" height="3000"><Line from="0,0,0" to="8000,0,0"/></Wall>
                     <Wall id="6" type="4" baseLevel="2" height="3000"><Line from="8000,0,0" to="8000,5000,0"/></Wall>
                     <Wall id="7" type="4" baseLevel="2" height="3000"><Line from="8000,5000,0" to="0,5000,0"/></Wall>
                     <Wall id="8" type="4" baseLevel="2" height="3000"><Line from="0,5000,0" to="0,0,0"/></Wall>
                     <Wall id="9" type="4" baseLevel="2" height="3000"><Line from="4000,0,0" to="4000,5000,0"/></Wall>
                 </Model>.Save(file)
            Dim app As New Application("2019")
            Dim ui As New UIApplication(app)
            RevitLibIxreVik.RevitVersion.Init(app)
            Dim doc As Document = app.OpenDocumentFile(file)
            ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
            ' the program's data set in the document, where the form keeps its settings
            RevitModels.ShippedPropertyClasses(doc)
            ' what the command's start (RevitInit) hands the conversion
            CADIntoLibIxreVik.PubModule.m_doc = doc
            CADIntoLibIxreVik.PubModule.commandData = New ExternalCommandData(ui)
            FuncIxreVik.PubModule.doc = doc

            ' the drawing's layer of room names, as the extraction keeps it (RevitDwgClass.AllLayerCol)
            Dim texts As New Collection
            For Each label In {("客厅", 1500.0), ("主卧室", 5500.0)}
                texts.Add(New FuncIxreVik.CADTextData With {.Text = label.Item1, .Point = New XYZ(label.Item2 / 304.8, 2500 / 304.8, 0),
                                                            .Width = 600 / 304.8, .Height = 300 / 304.8})
            Next
            layers = New Collection
            layers.Add(texts, "ROOM-TEXT")
            Return doc
        End Function

        ''' <summary>What RoomChangleCmd does after the check.</summary>
        Private Shared Sub Open(form As CADIntoLibIxreVik.RoomChange, doc As Document, layers As Collection)
            form.Init(New Collection From {"ROOM-TEXT"}, New Collection, New Collection, layers)
            Using t As New Transaction(doc, "生成数据集")
                t.Start()
                form.DataSaveClass = New RevitLibIxreVik.DataSaveInDataStorage(doc)
                t.Commit()
            End Using
            form.ViewName = doc.ActiveView.Name
            form.Show()
            FuncIxreVik.PubModule.m_Handler.m_FormType = FuncIxreVik.FormType.RoomSet
            FuncIxreVik.PubModule.m_Handler.m_Form = form
        End Sub

        <Test>
        Public Sub EachWalledRoomIsNamedAfterTheLabelInIt()
            Dim layers As Collection = Nothing
            Dim doc As Document = Plan("room-model-", layers)

            Dim form As New CADIntoLibIxreVik.RoomChange()
            Try
                Open(form, doc, layers)

                Using boxes As New MessageBoxWatcher()
                    CType(form.Controls.Find("BtnChange", True)(0), System.Windows.Forms.Button).PerformClick()
                    Assert.That(boxes.Texts.Where(Function(s) s.StartsWith("成功识别")).Select(Function(s) s.Split(ChrW(13))(0)), [Is].EqualTo({"成功识别2个房间"}))
                End Using

                Dim rooms = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Rooms).Cast(Of Architecture.Room)().
                    OrderBy(Function(r) CType(r.Location, LocationPoint).Point.X).ToList()
                Assert.That(rooms.Select(Function(r) r.Name), [Is].EqualTo({"客厅", "主卧室"}))
                ' each room fills its circuit up to the faces of its walls: 3800 x 4800
                Assert.That(rooms.Select(Function(r) Math.Round(r.Area * 304.8 * 304.8 / 1000000.0, 2)), [Is].EqualTo({18.24, 18.24}))
                Dim tags = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().Cast(Of Architecture.RoomTag)().ToList()
                Assert.That(tags.Select(Function(g) g.Room.Name).OrderBy(Function(n) n), [Is].EqualTo({"主卧室", "客厅"}.OrderBy(Function(n) n)))
                ' of the room tag family the add-in ships (RFA\2019\房间转化标记-橄榄绿-2.5-黑体.rfa)
                Assert.That(tags.All(Function(g) CType(doc.GetElement(g.GetTypeId()), FamilySymbol).Family.Name = "房间转化标记-橄榄绿-2.5-黑体"), [Is].True)
            Finally
                For Each f As System.Windows.Forms.Form In OpenFormsNow().Where(Function(x) TypeOf x Is CADIntoLibIxreVik.RoomConfirmation).ToList()
                    f.Dispose()
                Next
                form.Dispose()
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Try
        End Sub

        ''' <summary>
        ''' 框选转化 (PickBoxChange): the rooms made in the box get their tags and are named after their labels.
        ''' </summary>
        <Test>
        Public Sub TheRoomsOfAPickedBoxAreTaggedAndNamed()
            Dim layers As Collection = Nothing
            Dim doc As Document = Plan("room-box-", layers)

            Dim form As New CADIntoLibIxreVik.RoomChange()
            Try
                Open(form, doc, layers)

                form.PickBoxChange(New Autodesk.Revit.UI.Selection.PickedBox With {.Min = New XYZ(-500, -500, 0) / 304.8, .Max = New XYZ(8500, 5500, 0) / 304.8})

                Dim rooms = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Rooms).Cast(Of Architecture.Room)().
                    OrderBy(Function(r) CType(r.Location, LocationPoint).Point.X).ToList()
                Assert.That(rooms.Select(Function(r) r.Name), [Is].EqualTo({"客厅", "主卧室"}))
                Dim tags = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().Cast(Of Architecture.RoomTag)().ToList()
                Assert.That(tags.Select(Function(g) g.Room.Name).OrderBy(Function(n) n), [Is].EqualTo({"主卧室", "客厅"}.OrderBy(Function(n) n)))
            Finally
                form.Dispose()
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Try
        End Sub
    End Class
End Namespace
