Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 筏板连接 (FloorConnectionCommand, no licence check) and 升降板连接 (UpDownFloorCommand), behind its
''' licence check: what the command runs once the check has passed (the joint families looked up, SlabEdgeForm set up
''' for the kind of joint and the two slabs the user picks, then shown); 确定 places, through the window's event, a slab
''' edge along the lower slab's edge where the two slabs meet, of a new slab-edge type whose profile is a copy of the
''' joint family's profile sized to the window's values and the slabs' height difference.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SlabConnectionTests
    ''' <summary>The window's settings files as the add-in ships them beside it (no pair yet); 确定 adds the pair joined,
    ''' so each test puts them back.</summary>
    Private Shared ReadOnly Settings As Dictionary(Of String, Byte()) =
        {"BaseFloorSlabEdgeSet.xml", "FloorSlabEdgeSet.xml"}.ToDictionary(
            Function(n) IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SlabEdgeForm).Assembly.Location), "PropertyConfig", n),
            Function(n) IO.File.ReadAllBytes(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SlabEdgeForm).Assembly.Location), "PropertyConfig", n)))

    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow().OfType(Of SlabEdgeForm)().ToList()
            f.Close()
        Next
        FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
        For Each kv In Settings
            IO.File.WriteAllBytes(kv.Key, kv.Value)
        Next
    End Sub

    Private Shared Function Find(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Two slabs side by side (x 0-4000 and 4000-8000), the second of type 8 and its top at topOffset (the
    ''' joint families are the add-in's shipped ones, which the command loads).</summary>
    Private Shared Function TwoSlabs(tag As String, type8Thickness As Integer, topOffset As Integer) As Document
        Dim slab = Function(id As Integer, type As Integer, x0 As Integer, offset As Integer)
                       Return New XElement(tag, New XAttribute("id", id), New XAttribute("type", type), New XAttribute("level", 2), New XAttribute("offset", offset),
                                           <Line from=<%= x0 & ",0,0" %> to=<%= x0 + 4000 & ",0,0" %>/>, <Line from=<%= x0 + 4000 & ",0,0" %> to=<%= x0 + 4000 & ",3000,0" %>/>,
                                           <Line from=<%= x0 + 4000 & ",3000,0" %> to=<%= x0 & ",3000,0" %>/>, <Line from=<%= x0 & ",3000,0" %> to=<%= x0 & ",0,0" %>/>)
                   End Function
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="7" name="B-500" thickness="500" foundation=<%= tag = "FoundationSlab" %>/>
                <FloorType id="8" name=<%= "B-" & type8Thickness %> thickness=<%= type8Thickness %> foundation=<%= tag = "FoundationSlab" %>/>
                <%= slab(10, 7, 0, 0) %>
                <%= slab(11, 8, 4000, topOffset) %>
                <SlabEdgeType id="30" name="楼板边缘"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Return doc
    End Function

    ''' <summary>The slab edges placed: each one's path (x,y,z in mm, ends in order), its profile's family and the
    ''' profile's parameter values (mm, degrees), and the slabs it joins.</summary>
    Private Shared Function Joints(doc As Document, ParamArray names() As String) As List(Of String)
        Return New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_EdgeSlab).Cast(Of Element)().Select(
            Function(e)
                Dim type = doc.GetElement(e.GetTypeId())
                Dim profile = CType(doc.GetElement(type.Parameter(CType(-1012837, BuiltInParameter)).AsElementId()), FamilySymbol)
                Dim values = names.Select(Function(n) Math.Round(profile.LookupParameter(n).AsDouble() * If(n = "角度", 180 / Math.PI, 304.8)).ToString())
                Return profile.Family.Name & " " & String.Join(",", values) & " " & RevitDBOClass.GetProperValue(e, doc, "连接板") & " " & type.Name
            End Function).ToList()
    End Function

    <Test>
    Public Sub RaftConnection_BottomFlushSlabsGetAJointAlongTheLowerSlabsEdge()
        ' the slabs' bottoms are flush (-500); the second's top is 300 higher
        Dim doc = TwoSlabs("FoundationSlab", 800, 300)
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(10), New ElementId(11)})
        Assert.That(New FloorConnectionCommand().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim frm = OpenFormsNow().OfType(Of SlabEdgeForm)().Single()
        Assert.That(frm.m_mode, [Is].EqualTo(ConnectionMode.BottomEqual))
        ' the user sets the joint's reach over the lower slab
        Find(Of TextBox)(frm, "txtBottomEqual").Text = "400"
        Using boxes As New MessageBoxWatcher()
            Find(Of Button)(frm, "btnOK").PerformClick()
            Assert.That(boxes.Texts, [Is].EqualTo({"已生成筏板连接!"}))
        End Using
        Assert.That(Joints(doc, "外扩长", "筏板高低差"), [Is].EqualTo({"底平筏板高低差 400,300 10;11 筏板连接体1"}))
        Dim edge = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_EdgeSlab).Single()
        Dim ends = {RevitDBOClass.GetProperValue(edge, doc, "S"), RevitDBOClass.GetProperValue(edge, doc, "E")}.
            Select(Function(s) String.Join(",", s.Split(";"c).Select(Function(v) Math.Round(CDbl(v) * 304.8)))).OrderBy(Function(s) s, StringComparer.Ordinal)
        ' the first slab's top edge at x = 4000 (z = 0), under the higher slab's side
        Assert.That(ends, [Is].EqualTo({"4000,0,0", "4000,3000,0"}))
    End Sub

    <Test>
    Public Sub UpDownConnection_TopFlushSlabsGetAJointUnderTheShallowerSlab()
        ' floors with flush tops (0); the second is 800 thick, so its bottom is 300 lower
        Dim doc = TwoSlabs("Floor", 800, 0)
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(10), New ElementId(11)})
        ' what UpDownFloorCommand runs once its licence check has passed
        Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].Null)
        Change(doc, Sub()
                        For Each name In {"顶平筏板高低差", "底平筏板高低差", "筏板三角形连接体"}
                            Assert.That(ComponentFunctionLib.GeometryClass.GetFamily(doc, name), [Is].Not.Null)
                        Next
                    End Sub)
        Dim frm As New SlabEdgeForm
        Find(Of TextBox)(frm, "txtTopEqualAng").Text = "90"
        Find(Of TextBox)(frm, "txtUnEqualAng").Text = "90"
        frm.Text = "升降板连接"
        frm.m_funName = "升降板连接"
        frm.m_fdoc = doc
        frm.m_fapp = doc.Application
        frm.m_fuiApp = ui
        frm.InitData(False)
        Assert.That(frm.m_mode, [Is].EqualTo(ConnectionMode.TopEqual))
        FuncIxreVik.PubModule.m_Handler.m_Form = frm
        frm.Show()
        ' the user sets the joint's reach under the deeper slab, and keeps the right angle
        Find(Of TextBox)(frm, "txtTopEqualDown").Text = "200"
        Using boxes As New MessageBoxWatcher()
            Find(Of Button)(frm, "btnOK").PerformClick()
            Assert.That(boxes.Texts, [Is].EqualTo({"已生成升降板连接!"}))
        End Using
        Assert.That(Joints(doc, "底边外扩长", "筏板高低差", "角度"), [Is].EqualTo({"顶平筏板高低差 200,300,90 10;11 升降板连接体1"}))
        Dim edge = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_EdgeSlab).Single()
        ' the first (shallower) slab's bottom edge at x = 4000 (z = -500)
        Dim ends = {RevitDBOClass.GetProperValue(edge, doc, "S"), RevitDBOClass.GetProperValue(edge, doc, "E")}.
            Select(Function(s) String.Join(",", s.Split(";"c).Select(Function(v) Math.Round(CDbl(v) * 304.8)))).OrderBy(Function(s) s, StringComparer.Ordinal)
        Assert.That(ends, [Is].EqualTo({"4000,0,-500", "4000,3000,-500"}))
    End Sub
End Class
