Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex, 选型规则 (SelectionCriteriaClass): the support-selection rules are read from the user's own rules
''' file under PropertyConfig, and from the shipped default (HangersTypeSelect.xml, with no rule) when the user has none;
''' each rule gives its pipe-diameter groups as one line ("DN15~DN50(1~3) + DN65~DN100(1)"). A test that needs default
''' rules writes its own over the shipped file and puts it back.
''' </summary>
<TestFixture>
Public Class SelectionCriteriaTests
    Private Shared ReadOnly ConfigDir As String = Path.Combine(RevitDevHelper.App.RootPath, "PropertyConfig")
    Private Shared ReadOnly Shipped As Byte() = File.ReadAllBytes(Path.Combine(ConfigDir, "HangersTypeSelect.xml"))

    <TearDown>
    Public Sub RemoveFiles()
        ' the user's own rules are the window's to write; the shipped default is put back
        If File.Exists(Path.Combine(ConfigDir, "HangersTypeSelectModify.xml")) Then File.Delete(Path.Combine(ConfigDir, "HangersTypeSelectModify.xml"))
        File.WriteAllBytes(Path.Combine(ConfigDir, "HangersTypeSelect.xml"), Shipped)
    End Sub

    Private Shared Sub WriteDefaultRules()
        Dim x = <root>
                    <rule>
                        <pipes><pipe mindiameter="DN15" maxdiameter="DN50" mincount="1" maxcount="3"/><pipe mindiameter="DN65" maxdiameter="DN100" mincount="1" maxcount="1"/></pipes>
                        <types><t type="门型吊架" sizeName="L40x4" b="100" pipeclamp="U型卡箍" dataList="L40x4;L50x5"/></types>
                    </rule>
                    <rule>
                        <pipes><pipe mindiameter="DN125" maxdiameter="DN300" mincount="1" maxcount="2"/></pipes>
                        <types><t type="龙门吊架" sizeName="[10" b="150" dataList="[8;[10;[12"/></types>
                    </rule>
                </root>
        x.Save(Path.Combine(ConfigDir, "HangersTypeSelect.xml"))
    End Sub

    <Test>
    Public Sub RulesComeFromTheDefaultFileWhenTheUserHasNone()
        WriteDefaultRules()
        Dim rules As New List(Of SelectionCriteriaGrdClass)
        Dim steel As New List(Of String)
        SelectionCriteriaClass.GetXMLData(rules, RevitDevHelper.App.RootPath & "\PropertyConfig\HangersTypeSelectModify.xml", steel)
        Assert.That(rules.Select(Function(r) r.SequenceNumber), [Is].EqualTo({1, 2}))
        Assert.That(rules(0).PipeDiameterModel, [Is].EqualTo("DN15~DN50(1~3) + DN65~DN100(1)"))
        Assert.That(rules(0).SupportType, [Is].EqualTo("门型吊架"))
        Assert.That(rules(0).SupportPipeEdgeDistance, [Is].EqualTo("100"))
        Assert.That(rules(0)._pipeClampTypes, [Is].EqualTo("U型卡箍"))
        Assert.That(rules(1).SupportSpecification, [Is].EqualTo("[10"))
        ' the steel sizes offered are the last rule's
        Assert.That(steel, [Is].EqualTo({"[8", "[10", "[12"}))
    End Sub

    <Test>
    Public Sub TheUsersOwnRulesStandBeforeTheDefault()
        WriteDefaultRules()
        ' the user's file holds the rules as the window saves them
        Dim own As New List(Of SelectionCriteriaGrdClass) From {New SelectionCriteriaGrdClass With {.SequenceNumber = 1, .PipeDiameterModel = "DN20~DN25(1)", .SupportType = "单管吊架", ._datalist = "L30x3"}}
        Using w As New StreamWriter(Path.Combine(ConfigDir, "HangersTypeSelectModify.xml"))
            Call New Xml.Serialization.XmlSerializer(own.GetType()).Serialize(w, own)
        End Using
        Dim rules As New List(Of SelectionCriteriaGrdClass)
        Dim steel As New List(Of String)
        SelectionCriteriaClass.GetXMLData(rules, RevitDevHelper.App.RootPath & "\PropertyConfig\HangersTypeSelectModify.xml", steel)
        Assert.That(rules.Select(Function(r) r.SupportType), [Is].EqualTo({"单管吊架"}))
        Assert.That(steel, [Is].EqualTo({"L30x3"}))
    End Sub

    <Test>
    Public Sub ARulesFileWithoutSteelSizesGivesTheDefaultRulesAlone()
        WriteDefaultRules()
        Dim own As New List(Of SelectionCriteriaGrdClass) From {New SelectionCriteriaGrdClass With {.SequenceNumber = 1, .PipeDiameterModel = "DN20~DN25(1)", .SupportType = "单管吊架"}}
        Using w As New StreamWriter(Path.Combine(ConfigDir, "HangersTypeSelectModify.xml"))
            Call New Xml.Serialization.XmlSerializer(own.GetType()).Serialize(w, own)
        End Using
        Dim rules As New List(Of SelectionCriteriaGrdClass)
        Dim steel As New List(Of String)
        SelectionCriteriaClass.GetXMLData(rules, RevitDevHelper.App.RootPath & "\PropertyConfig\HangersTypeSelectModify.xml", steel)
        Assert.That(rules.Select(Function(r) r.SupportType), [Is].EqualTo({"门型吊架", "龙门吊架"}))
    End Sub

    <Test>
    Public Sub TheCommandOpensOnTheShippedFiles()
        Dim p As New P()
        Dim shown As Integer = -1
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim f = OpenFormsNow().OfType(Of SelectionCriteriaForm)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   timer.Stop()
                                   Dim grid = CType(f.Controls.Find("GridControl1", True)(0), DevExpress.XtraGrid.GridControl)
                                   shown = CType(grid.DataSource, IList).Count
                                   f.DialogResult = DialogResult.Cancel
                               End Sub
        timer.Start()
        Dim message As String = ""
        Assert.That(New SelectionCriteriaClass().Execute(p.CommandData, message, New ElementSet()), [Is].EqualTo(Result.Succeeded))
        ' the shipped default holds no rule
        Assert.That(shown, [Is].EqualTo(0))
    End Sub
End Class
