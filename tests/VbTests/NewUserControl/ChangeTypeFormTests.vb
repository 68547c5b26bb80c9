Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports NewUserControlProjectGongJinag
Imports VbTests.NewUserControlModels

''' <summary>
''' 045 ChangeTypeForm, the dialog that gives picked components a calculation type: it keeps the wall materials on a
''' settings type of the model (made once with the defaults), offers the types of the chosen component from the
''' classification tree, and the materials of the chosen wall type; OK hands back component, type and material.
''' </summary>
<TestFixture>
Public Class ChangeTypeFormTests
    Private Shared Function ClassTree() As TreeView
        Dim tree As New TreeView()
        Dim root = tree.Nodes.Add("全部")
        Dim walls = root.Nodes.Add("墙")
        For Each t In {"砌体内墙", "砼外墙", "栏板", "未定义"}
            walls.Nodes.Add(t)
        Next
        root.Nodes.Add("梁").Nodes.Add("框架梁")
        Return tree
    End Function

    ''' <summary>Init may make the settings type, so it runs inside the calling command's transaction.</summary>
    Private Shared Function NewForm(doc As Document, component As String) As ChangeTypeForm
        Dim form As New ChangeTypeForm()
        RevitModels.Change(doc, Sub() form.Init(component, doc, ClassTree()))
        Return form
    End Function

    Private Shared Function MaterialTypes(doc As Document) As List(Of Element)
        Return GetRevitElementClass.GetElementType(doc, "墙体材质类型")
    End Function

    <Test>
    Public Sub TheWallMaterialSettingsAreMadeOnceWithTheDefaults()
        Dim doc As Document = Open()
        Using NewForm(doc, "墙")
        End Using
        Dim made As Element = MaterialTypes(doc).Single()
        Assert.That(TypeOf made Is TextNoteType AndAlso made.Name = "WallMaterial")
        Assert.That({"砼墙材质", "砌体墙材质", "栏板材质"}.Select(Function(p) RevitDBOClass.GetPropertyValue(made, p, doc)),
                    [Is].EqualTo({"混凝土", "普通砖,加气砼", "混凝土,砖"}))
        ' the user's lists are kept: a second dialog reads them and makes no other type
        RevitModels.Change(doc, Sub() RevitDBOClass.SetPropertyValue(made, "砌体墙材质", "页岩砖,加气砼,混凝土砌块", doc))
        Using form = NewForm(doc, "墙")
            Assert.That(MaterialTypes(doc).Count, [Is].EqualTo(1))
            form.cboType.SelectedItem = "砌体内墙"
            Assert.That(form.ComboBox3.Items.Cast(Of String), [Is].EqualTo({"页岩砖", "加气砼", "混凝土砌块"}))
        End Using
    End Sub

    <Test>
    Public Sub OkHandsBackTheComponentTypeAndMaterial()
        Dim doc As Document = Open()
        Using form = NewForm(doc, "墙")
            Assert.That(form.ComboBox1.Items.Cast(Of String), [Is].EqualTo({"墙", "梁"}))
            Assert.That(form.ComboBox1.SelectedItem, [Is].EqualTo("墙"))
            Assert.That(form.cboType.Items.Cast(Of String), [Is].EqualTo({"", "砌体内墙", "砼外墙", "栏板", "未定义"}))
            form.cboType.SelectedItem = "砼外墙"
            Assert.That({form.ComboBox3.Enabled, form.ComboBox3.SelectedItem}, [Is].EqualTo({CObj(True), CObj("混凝土")}))
            form.cboType.SelectedItem = "栏板"
            form.ComboBox3.SelectedItem = "砖"
            form.Show()
            form.Button1.PerformClick()
            Assert.That(form.DialogResult, [Is].EqualTo(DialogResult.Yes))
            Assert.That({form.m_TypeName, form.m_ClassName, form.m_WallMaterial}, [Is].EqualTo({"墙", "栏板", "砖"}))
        End Using
    End Sub

    <Test>
    Public Sub TypesWithoutMaterialLeaveTheMaterialAsItWasAndUndefinedClearsTheType()
        Dim doc As Document = Open()
        Using form = NewForm(doc, "全部")
            Assert.That(form.ComboBox1.SelectedItem, [Is].EqualTo("墙"), "全部 starts at the first component")
            form.ComboBox1.SelectedItem = "梁"
            Assert.That(form.cboType.Items.Cast(Of String), [Is].EqualTo({"", "框架梁"}))
            form.cboType.SelectedItem = "框架梁"
            Assert.That(form.ComboBox3.Enabled, [Is].False)
            form.Show()
            form.Button1.PerformClick()
            Assert.That({form.m_TypeName, form.m_ClassName, form.m_WallMaterial}, [Is].EqualTo({"梁", "框架梁", Nothing}))
        End Using
        Using form = NewForm(doc, "墙")
            form.cboType.SelectedItem = "未定义"
            form.Show()
            form.Button1.PerformClick()
            Assert.That(form.m_ClassName, [Is].EqualTo(""), "未定义 is stored as no type")
        End Using
    End Sub
End Class
