Imports Autodesk.Revit.DB
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 数据导入 (CopyBeamDataClass), behind its licence check: its window (BeamDataCopy) reads the types checked
''' in its tree from a data file that another project exported and writes them into this project's settings; here the
''' constructional-column rules (构造柱规则: the rule rows and the three placement settings) that 构造柱 then places by.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BeamDataCopyTests
    <Test>
    Public Sub DataImport_WritesTheColumnRulesOfTheFileIntoTheProject()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        ' the project's settings store (工匠数据集), as the add-in's property classes give it
        ShippedPropertyClasses(doc)
        FuncIxreVik.PubModule.doc = doc
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "beam-data-" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllText(file, "{""构造柱规则"":{" &
                             """布置构造柱0"":{""布置构造柱0"":""0,250,200,240""}," &
                             """布置构造柱1"":{""布置构造柱1"":""250,400,-1,-1""}," &
                             """构造柱规则1"":{""构造柱规则1"":""80""},""构造柱规则2"":{""构造柱规则2"":""500""},""构造柱规则3"":{""构造柱规则3"":""250""}}}")
        Using form As New BeamDataCopy
            form.init()
            form.Show()
            Dim node = form.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)()).First(Function(n) n.Text = "构造柱规则")
            node.Checked = True
            form.TextBox1.Text = file
            Using boxes As New MessageBoxWatcher(DialogResult.Yes)
                form.Button1.PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"是否覆盖原先已有数据", "导入成功！"}))
            End Using
        End Using
        Dim rules As List(Of ColumnRuleData) = Nothing
        Dim v1 = "", v2 = "", v3 = ""
        Change(doc, Sub()
                        Dim data As New DataSaveInDataStorage(doc)
                        AutoColumnForm.GetRule(data, rules)
                        AutoColumnForm.GetFormSetText(data, v1, v2, v3)
                    End Sub)
        Assert.That(rules.Select(Function(r) String.Join(",", r.WallWidthMin, r.WallWidthMax, r.B, r.H)).OrderBy(Function(s) s),
                    [Is].EqualTo({"0,250,200,240", "250,400,-1,-1"}))
        Assert.That({v1, v2, v3}, [Is].EqualTo({"80", "500", "250"}))
    End Sub

    ''' <summary>A file exported from a project whose 构造柱 window has never saved its settings holds the rule rows
    ''' alone: they are written all the same.</summary>
    <Test>
    Public Sub DataImport_ColumnRulesWithoutTheWindowSettingsAreWritten()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        ShippedPropertyClasses(doc)
        FuncIxreVik.PubModule.doc = doc
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "beam-data-" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllText(file, "{""构造柱规则"":{""布置构造柱0"":{""布置构造柱0"":""0,250,200,240""}}}")
        Using form As New BeamDataCopy
            form.init()
            form.Show()
            Dim node = form.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)()).First(Function(n) n.Text = "构造柱规则")
            node.Checked = True
            form.TextBox1.Text = file
            Using boxes As New MessageBoxWatcher(DialogResult.Yes)
                form.Button1.PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"是否覆盖原先已有数据", "导入成功！"}))
            End Using
        End Using
        Dim rules As List(Of ColumnRuleData) = Nothing
        Change(doc, Sub() AutoColumnForm.GetRule(New DataSaveInDataStorage(doc), rules))
        Assert.That(rules.Select(Function(r) String.Join(",", r.WallWidthMin, r.WallWidthMax, r.B, r.H)), [Is].EqualTo({"0,250,200,240"}))
    End Sub
End Class
