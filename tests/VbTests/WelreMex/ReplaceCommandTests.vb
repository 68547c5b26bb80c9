Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex, renaming through the commands' windows: 图形改名 (BeamReplaceExecute → ElementReplaceForm: the user
''' picks a label, every label of its type in the plan names the column nearest to it) and 属性改名
''' (ReplaceByParamsExecute → ElementReplaceByParamsForm: the name is made of the parameters the user chooses).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ReplaceCommandTests
    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow()
            f.Close()
        Next
    End Sub

    Private Shared Function Click(form As Form, name As String) As Button
        Dim b = CType(form.Controls.Find(name, True).Single(), Button)
        b.PerformClick()
        Return b
    End Function

    Private Shared Function TypeName(p As P, id As Integer) As String
        Return CType(p.Element(id), FamilyInstance).Symbol.Name
    End Function

    <Test>
    Public Sub GraphicRenameNamesEachColumnAfterTheLabelBesideIt()
        Dim p As New P(<ViewPlan id="20" name="F1" level="2"/>, <TextNoteType id="21" name="3.5mm"/>, <TextNoteType id="22" name="5mm"/>,
                       <Family id="30" name="混凝土柱" category="OST_StructuralColumns"><Symbol id="31" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol></Family>,
                       <Column id="40" symbol="31" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>,
                       <Column id="41" symbol="31" at="6000,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>,
                       <Column id="42" symbol="31" at="12000,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>,
                       <TextNote id="50" view="20" type="21" at="300,300,0" rotation="0" text="KZ1"/>,
                       <TextNote id="51" view="20" type="21" at="6300,300,0" rotation="0" text="KZ2"/>,
                       <TextNote id="52" view="20" type="22" at="12300,300,0" rotation="0" text="KZ3"/>)
        Dim savedTo As String = Nothing
        Try
            Assert.That(New BeamReplaceExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            savedTo = p.Doc.PathName
            Dim form = OpenFormsNow().OfType(Of ElementReplaceForm)().Single()
            CType(form.Controls.Find("rdoPole", True).Single(), RadioButton).Checked = True
            ' the user picks one label (the labels of its type are taken with it), then presses Esc
            p.UIApp.ActiveUIDocument.Selection.QueuePicks(New ElementId(50))
            Click(form, "btnPickRvt")
            Assert.That(p.Element(51).IsHidden(p.Doc.ActiveView), [Is].False, "the labels are shown again once the picking ends")
            Using w As New MessageBoxWatcher()
                Click(form, "btnExecuteAnly")
                Assert.That(w.Texts, [Is].Empty)
            End Using
            Assert.That({TypeName(p, 40), TypeName(p, 41), TypeName(p, 42)}, [Is].EqualTo({"KZ1 500x500", "KZ2 500x500", "500x500"}))
            Assert.That(CType(p.Element(40), FamilyInstance).Symbol.Family.Name, [Is].EqualTo("混凝土柱"))
        Finally
            If savedTo IsNot Nothing Then File.Delete(savedTo)
        End Try
    End Sub

    ''' <summary>Deleting one of two picked label groups from the list keeps the other listed and shown in the view.</summary>
    <Test>
    Public Sub DeletingAPickedLabelGroupKeepsTheOtherListed()
        Dim p As New P(<ViewPlan id="20" name="F1" level="2"/>, <TextNoteType id="21" name="3.5mm"/>, <TextNoteType id="22" name="5mm"/>,
                       <TextNote id="50" view="20" type="21" at="300,300,0" rotation="0" text="KZ1"/>,
                       <TextNote id="52" view="20" type="22" at="12300,300,0" rotation="0" text="KZ3"/>)
        Assert.That(New BeamReplaceExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of ElementReplaceForm)().Single()
        p.UIApp.ActiveUIDocument.Selection.QueuePicks(New ElementId(50), New ElementId(52))
        Click(form, "btnPickRvt")
        Dim list = CType(form.Controls.Find("ListBoxMark", True).Single(), ListBox)
        Assert.That(list.Items.Count, [Is].EqualTo(2))
        list.SelectedIndex = 0
        Using w As New MessageBoxWatcher()
            Click(form, "btnDelete")
            Assert.That(w.Texts, [Is].Empty)
        End Using
        Assert.That(list.Items.Count, [Is].EqualTo(1))
        Assert.That(p.Element(52).IsHidden(p.Doc.ActiveView), [Is].False)
    End Sub

    ''' <summary>查看报告 reopens the stored report after a column it lists as unchanged was deleted from the model.</summary>
    <Test>
    Public Sub TheStoredReportOpensAfterAnUnchangedColumnIsDeleted()
        Dim p As New P(<ViewPlan id="20" name="F1" level="2"/>, <TextNoteType id="21" name="3.5mm"/>,
                       <Family id="30" name="混凝土柱" category="OST_StructuralColumns"><Symbol id="31" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol></Family>,
                       <Column id="40" symbol="31" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>,
                       <Column id="42" symbol="31" at="12000,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>,
                       <TextNote id="50" view="20" type="21" at="300,300,0" rotation="0" text="KZ1"/>)
        Dim savedTo As String = Nothing
        Try
            Assert.That(New BeamReplaceExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            savedTo = p.Doc.PathName
            Dim form = OpenFormsNow().OfType(Of ElementReplaceForm)().Single()
            CType(form.Controls.Find("rdoPole", True).Single(), RadioButton).Checked = True
            p.UIApp.ActiveUIDocument.Selection.QueuePicks(New ElementId(50))
            Click(form, "btnPickRvt")
            Using New MessageBoxWatcher()
                Click(form, "btnExecuteAnly")
            End Using
            For Each f In OpenFormsNow()
                f.Close()
            Next
            Using t As New Transaction(p.Doc, "delete")
                t.Start()
                p.Doc.Delete(New ElementId(42))
                t.Commit()
            End Using
            Assert.That(New BeamReplaceExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Using w As New MessageBoxWatcher()
                Click(OpenFormsNow().OfType(Of ElementReplaceForm)().Single(), "btnCheckReport")
                Assert.That(w.Texts, [Is].Empty)
            End Using
            Assert.That(OpenFormsNow().OfType(Of ElementReplaceReportForm)().Single().Visible)
        Finally
            If savedTo IsNot Nothing Then File.Delete(savedTo)
        End Try
    End Sub

    ''' <summary>Type parameter 型号 and instance parameter 编号, joined by "-": KL-1 for both beams numbered 1.</summary>
    <Test>
    Public Sub RenameByParametersNamesThePickedBeamsFromTheChosenParameters()
        Dim beam = Function(id As Integer, y As Integer, number As String)
                       Return <Beam id=<%= id %> symbol="31" level="2" from=<%= "0," & y & ",4000" %> to=<%= "6000," & y & ",4000" %>>
                                  <Param name="编号" type="Text" value=<%= number %>/>
                              </Beam>
                   End Function
        Dim p As New P(<Family id="30" name="矩形梁" category="OST_StructuralFraming">
                           <Symbol id="31" name="300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/><Param name="型号" type="Text" value="KL"/></Symbol>
                       </Family>,
                       beam(40, 0, "1"), beam(41, 3000, "1"), beam(42, 6000, "2"), beam(43, 9000, "3"))
        Assert.That(New ReplaceByParamsExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of ElementReplaceByParamsForm)().Single()
        Using driver As New ModalFormDriver(Of ParametersSelectForm)(
            Sub(f)
                Dim tree = CType(f.Controls.Find("treeParams", True).Single(), DevExpress.XtraTreeList.TreeList)
                For Each n In tree.GetNodeList()
                    Dim item = CType(tree.GetDataRecordByNode(n), ComponentFunctionLib.TreeNodeItem)
                    If item.Tag = "型号" OrElse item.Tag = "编号" Then n.Checked = True
                Next
                Click(f, "btnOk")
            End Sub)
            Click(form, "btnSelectParam")
            Assert.That(driver.Seen)
            If driver.Failure IsNot Nothing Then Throw driver.Failure
        End Using
        ' the window clears the selection, then the user picks the beams
        p.Pick(43)
        p.UIApp.ActiveUIDocument.Selection.QueuePicks(New ElementId(40), New ElementId(41), New ElementId(42))
        Using New MessageBoxWatcher()
            Click(form, "btnPickObjects")
        End Using
        Assert.That({TypeName(p, 40), TypeName(p, 41), TypeName(p, 42), TypeName(p, 43)}, [Is].EqualTo({"KL-1", "KL-1", "KL-2", "300x600"}))
        Assert.That(CType(p.Element(40), FamilyInstance).Symbol.Id, [Is].EqualTo(CType(p.Element(41), FamilyInstance).Symbol.Id))
    End Sub
End Class
