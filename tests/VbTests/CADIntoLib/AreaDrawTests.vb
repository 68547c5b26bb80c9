Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 绘制区域 (069 AreaDraw, opened by AreaDrawCmd once its licence check has passed): 绘制 asks the host to place a
    ''' filled region; the region the user draws reaches the form through the model watcher that the add-in's start
    ''' registers (LaneUpdate), and takes a type of the name typed in the form, made from the first type.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class AreaDrawTests
        <Test>
        Public Sub TheDrawnRegionTakesATypeOfTheTypedName()
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "area-model-" & Guid.NewGuid().ToString("N") & ".xml")
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <ViewPlan id="3" name="F1" level="2"/>
                     <FilledRegionType id="4" name="填充1">
                         <Param name="前景填充样式" type="ElementId" value="-1"/>
                         <Param name="前景图案颜色" type="Integer" value="0"/>
                     </FilledRegionType>
                 </Model>.Save(file)
            Dim app As New Application("2019")
            Dim doc = app.OpenDocumentFile(file)
            Dim solid As FillPatternElement = Nothing
            Using t As New Transaction(doc, "填充样式")
                t.Start()
                solid = FillPatternElement.Create(doc, New FillPattern("实体填充", True))
                t.Commit()
            End Using
            ' what the command's start (AZRevitInit) hands the form, and the add-in the host runs it for
            Dim addInId As New AddInId(New Guid("e0a2d7a5-030b-4d4e-8689-8406903ea988"))
            app.ActiveAddInId = addInId
            CADIntoLibIxreVik.PubModule.m_doc = doc
            CADIntoLibIxreVik.PubModule.commandData = New ExternalCommandData(New UIApplication(app))
            Dim watcher As New CADIntoLibIxreVik.LaneUpdate(addInId)

            Using form As New CADIntoLibIxreVik.AreaDraw()
                form.Controls.Find("ComboBoxEdit1", True)(0).Text = "绿地"
                form.ChangeModel(Nothing)
                ' the user draws the region; the host hands the addition to the registered watcher in the transaction
                Dim region As FilledRegion
                Using t As New Transaction(doc, "填充区域")
                    t.Start()
                    Dim square As New CurveLoop()
                    Dim pts = {New XYZ(0, 0, 0), New XYZ(10, 0, 0), New XYZ(10, 10, 0), New XYZ(0, 10, 0)}
                    For i As Integer = 0 To 3
                        square.Append(Line.CreateBound(pts(i), pts((i + 1) Mod 4)))
                    Next
                    region = FilledRegion.Create(doc, New ElementId(4), New ElementId(3), {square})
                    watcher.Execute(New UpdaterData(doc, {region.Id}, Nothing, Nothing))
                    t.Commit()
                End Using
                Dim type = doc.GetElement(region.GetTypeId())
                Assert.That(type.Name, [Is].EqualTo("绿地"))
                Assert.That(type.LookupParameter("前景填充样式").AsElementId(), [Is].EqualTo(solid.Id))
                Assert.That(doc.GetElement(New ElementId(4)).Name, [Is].EqualTo("填充1"))
            End Using
            ' once handled, later regions are left as drawn
            Assert.That(CADIntoLibIxreVik.LaneUpdate.dataClass1, [Is].Null)
        End Sub

        <Test>
        Public Sub ARegionTypeWithoutTheFillPatternNamesStillTakesTheTypedName()
            ' a host of another language names the type's fill pattern otherwise
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "area-model-" & Guid.NewGuid().ToString("N") & ".xml")
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <ViewPlan id="3" name="F1" level="2"/>
                     <FilledRegionType id="4" name="填充1">
                         <Param name="Foreground Fill Pattern" type="ElementId" value="-1"/>
                     </FilledRegionType>
                 </Model>.Save(file)
            Dim app As New Application("2019")
            Dim doc = app.OpenDocumentFile(file)
            Using t As New Transaction(doc, "填充样式")
                t.Start()
                FillPatternElement.Create(doc, New FillPattern("实体填充", True))
                t.Commit()
            End Using
            Dim addInId As New AddInId(New Guid("e0a2d7a5-030b-4d4e-8689-8406903ea988"))
            app.ActiveAddInId = addInId
            CADIntoLibIxreVik.PubModule.m_doc = doc
            CADIntoLibIxreVik.PubModule.commandData = New ExternalCommandData(New UIApplication(app))
            Dim watcher As New CADIntoLibIxreVik.LaneUpdate(addInId)

            Using form As New CADIntoLibIxreVik.AreaDraw()
                form.Controls.Find("ComboBoxEdit1", True)(0).Text = "绿地"
                form.ChangeModel(Nothing)
                Dim region As FilledRegion
                Using t As New Transaction(doc, "填充区域")
                    t.Start()
                    Dim square As New CurveLoop()
                    Dim pts = {New XYZ(0, 0, 0), New XYZ(10, 0, 0), New XYZ(10, 10, 0), New XYZ(0, 10, 0)}
                    For i As Integer = 0 To 3
                        square.Append(Line.CreateBound(pts(i), pts((i + 1) Mod 4)))
                    Next
                    region = FilledRegion.Create(doc, New ElementId(4), New ElementId(3), {square})
                    watcher.Execute(New UpdaterData(doc, {region.Id}, Nothing, Nothing))
                    t.Commit()
                End Using
                Assert.That(doc.GetElement(region.GetTypeId()).Name, [Is].EqualTo("绿地"))
            End Using
        End Sub
    End Class
End Namespace
