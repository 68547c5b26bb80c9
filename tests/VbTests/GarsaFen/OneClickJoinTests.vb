Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 一键连接 (CutSettingClass), behind its licence check: the window (CutSetting) and its event
''' (CutEventHandler) join, on the ticked storeys, each element of a ticked kind to the elements of the other kind that
''' its box meets, the first kind cutting the second.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class OneClickJoinTests
    ''' <summary>A 500x500 column on F1 up to F2, and a 120 mm slab at F2 over it; another slab far from it.</summary>
    Private Shared Function Model() As Document
        Return Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <FloorType id="7" name="120" thickness="120"/>
                <Floor id="8" type="7" level="3" offset="0">
                    <Line from="-2000,-2000,3000" to="2000,-2000,3000"/><Line from="2000,-2000,3000" to="2000,2000,3000"/>
                    <Line from="2000,2000,3000" to="-2000,2000,3000"/><Line from="-2000,2000,3000" to="-2000,-2000,3000"/>
                </Floor>
                <Floor id="12" type="7" level="3" offset="0">
                    <Line from="8000,0,3000" to="9000,0,3000"/><Line from="9000,0,3000" to="9000,1000,3000"/>
                    <Line from="9000,1000,3000" to="8000,1000,3000"/><Line from="8000,1000,3000" to="8000,0,3000"/>
                </Floor>
                <Family id="9" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="10" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                </Family>
                <Column id="11" symbol="10" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
            </Model>)
    End Function

    <Test>
    Public Sub OneClickJoin_TheColumnOfTheTickedStoreyCutsTheSlabItMeets()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        Dim form As New CutSetting With {.doc = doc}
        form.Show()
        Try
            For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In form.TreeList1.Nodes
                node.Checked = node.Tag.ToString() = "2"   ' F1 only
            Next
            form.C_col_ban.Checked = True
            Using boxes As New MessageBoxWatcher()
                form.Ok_btn.PerformClick()
                Assert.That(boxes.Texts.Count, [Is].EqualTo(1))
                Assert.That(boxes.Texts(0), Does.StartWith("连接用时"))
            End Using
        Finally
            form.Close()
            form.Dispose()
        End Try

        Dim column = doc.GetElement(New ElementId(11))
        Dim slab = doc.GetElement(New ElementId(8))
        Assert.That(JoinGeometryUtils.AreElementsJoined(doc, column, slab), [Is].True)
        Assert.That(JoinGeometryUtils.IsCuttingElementInJoin(doc, column, slab), [Is].True)
        Assert.That(JoinGeometryUtils.AreElementsJoined(doc, column, doc.GetElement(New ElementId(12))), [Is].False)
    End Sub
End Class
