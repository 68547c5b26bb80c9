Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 模型检查 (InspectDocumentClass; no licence check): in its window the user ticks a class of members (a
''' click on an unmarked node marks it unticked, the next ticks it) and 查重 looks for members of that class that
''' stand twice (one inside the other by more than 80% of the smaller); the pairs found are listed in the overlap
''' window (CheckOverForm).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class InspectDocumentTests
    Private Shared Function Slab(id As Integer, x0 As Integer, x1 As Integer) As XElement
        Return <Floor id=<%= id %> type="7" level="2" offset="0">
                   <Line from=<%= x0 & ",0,0" %> to=<%= x1 & ",0,0" %>/><Line from=<%= x1 & ",0,0" %> to=<%= x1 & ",3000,0" %>/>
                   <Line from=<%= x1 & ",3000,0" %> to=<%= x0 & ",3000,0" %>/><Line from=<%= x0 & ",3000,0" %> to=<%= x0 & ",0,0" %>/>
               </Floor>
    End Function

    <Test>
    Public Sub InspectDocument_FindsTheSlabsThatStandTwice()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <FloorType id="7" name="B-120" thickness="120"/>
                <%= Slab(8, 0, 4000) %><%= Slab(9, 0, 4000) %><%= Slab(10, 3000, 7000) %>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each id In {7, 8, 9, 10}
                            Dim e = doc.GetElement(New ElementId(id))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity("现浇板", doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", "现浇板", doc)
                        Next
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)

        Dim found As DataTable = Nothing
        Using boxes As New MessageBoxWatcher(), driver As New ModalFormDriver(Of InspectDocumentForm)(
            Sub(form)
                Dim tree = CType(form.Controls.Find("TreeView1", True).Single(), TreeView)
                Dim node = tree.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "板").Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "现浇板")
                form.ChangeStatu(node)
                form.ChangeStatu(node)
                CType(form.Controls.Find("Button5", True).Single(), Button).PerformClick()
            End Sub)
            Try
                Assert.That(New InspectDocumentClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                If driver.Failure IsNot Nothing Then Throw driver.Failure
                Assert.That(driver.Seen)
                Dim overlaps = OpenFormsNow().OfType(Of CheckOverForm)().Single()
                found = CType(overlaps.Controls.Find("GridControl1", True).Single(), DevExpress.XtraGrid.GridControl).DataSource
            Finally
                For Each f In OpenFormsNow().OfType(Of CheckOverForm)().ToList()
                    f.Close()
                Next
            End Try
        End Using
        ' 8 and 9 stand twice; 10 overlaps 8 and 9 by a quarter only
        Assert.That(found.Rows.Cast(Of DataRow)().Select(Function(r) r("ElemID1") & "-" & r("ElemID2")), [Is].EqualTo({"8-9"}))
    End Sub

    ''' <summary>The check's 连接 (InspectClass.JoinAllGeometry, which 025's window runs): members of one category
    ''' that meet are joined.</summary>
    <Test>
    Public Sub JoinAllGeometry_JoinsTwoSlabsThatMeet()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewFamilyType id="26" name="三维视图" family="ThreeDimensional"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <FloorType id="7" name="B-120" thickness="120"/>
                <%= Slab(8, 0, 4000) %><%= Slab(10, 3000, 7000) %>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Dim inspect As New InspectClass()
        inspect.JoinAllGeometry(doc, New List(Of Level) From {CType(doc.GetElement(New ElementId(2)), Level)})
        Assert.That(JoinGeometryUtils.AreElementsJoined(doc, doc.GetElement(New ElementId(8)), doc.GetElement(New ElementId(10))), [Is].True)
    End Sub
End Class
