Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CommonLib
Imports ComponentProper
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 014's property commands once their licence check has passed: the bill-rule and template windows of 010 opened on
''' the names of the model's shared parameters (BillRuleSetClass, TemplateClass), 构件构造属性 (NewProperty) and
''' 自定义属性 (PropertyClass).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class PropertyTests
    ''' <summary>
    ''' Two levels holding shared parameters (text and numbers), one of the model's own and a type holding a shared
    ''' text parameter.
    ''' </summary>
    Private Shared Function SharedParameterModel() As ExternalCommandData
        Dim doc As Document = Open(
            <Model version="2019">
                <WallType id="1" name="200" width="200"><Param name="类型说明" type="Text" value="" shared="true"/></WallType>
                <Level id="2" name="F1" elevation="0">
                    <Param name="截面尺寸" type="Text" value="400*400" shared="true"/>
                    <Param name="备注" type="Text" value=""/>
                    <Param name="超高" type="Length" value="3600" shared="true"/>
                </Level>
                <Level id="3" name="F2" elevation="3000">
                    <Param name="混凝土强度等级" type="Text" value="C30" shared="true"/>
                    <Param name="截面尺寸" type="Text" value="500*500" shared="true"/>
                    <Param name="系数" type="Number" value="1.2" shared="true"/>
                </Level>
            </Model>)
        Return New ExternalCommandData(New UIApplication(doc.Application))
    End Function

    <Test>
    Public Sub BillRuleSet_OpensTheWindowOnTheSharedTextParametersOfTheInstances()
        Dim data = SharedParameterModel()
        Using project As New BillRuleProject()
            SqlDbOperating.SqlPublicModule.g_db = project.Db
            Try
                Assert.That(New BillRuleSetClass().ShowBillRuleForm(data), [Is].EqualTo(Result.Succeeded))
                Dim frm = OpenFormsNow().OfType(Of ApplyBillRuleFrm)().Single()
                Assert.That(frm.allTextProperty, [Is].EqualTo("*%截面尺寸*%混凝土强度等级"))
                Assert.That(frm.g_db, [Is].SameAs(project.Db))
                Assert.That(frm.IsAz, [Is].False)

                ' while it is open, the command opens no second one
                Call New BillRuleSetClass().ShowBillRuleForm(data)
                Assert.That(OpenFormsNow().OfType(Of ApplyBillRuleFrm)().Count(), [Is].EqualTo(1))

                Using New MessageBoxWatcher()
                    Using New ModalFormDriver(Of TipMessageFrm)(Sub(f) f.btnApply.PerformClick())
                        frm.Close()
                    End Using
                End Using
                frm.Dispose()
            Finally
                SqlDbOperating.SqlPublicModule.g_db = Nothing
            End Try
        End Using
    End Sub

    <Test>
    Public Sub Template_OpensTheWindowOnTheSharedNumberParametersOfTheInstances()
        Dim data = SharedParameterModel()
        Using project As New BillRuleProject()
            SqlDbOperating.SqlPublicModule.g_db = project.Db
            Try
                Assert.That(New TemplateClass().ShowTemplateForm(data), [Is].EqualTo(Result.Succeeded))
                Dim frm = OpenFormsNow().OfType(Of ZdytemplateFrm)().Single()
                Assert.That(frm.allTextProperty, [Is].EqualTo("*%超高*%系数"))
                Assert.That(frm.g_db, [Is].SameAs(project.Db))
                frm.Close()
                frm.Dispose()
            Finally
                SqlDbOperating.SqlPublicModule.g_db = Nothing
            End Try
        End Using
    End Sub

    <Test>
    Public Sub ConstructionProperties_EditsTheValuesOfTheComponents()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3000"/></Model>)
        ShippedPropertyClasses(doc)
        Dim level As Element = doc.GetElement(New ElementId(2))
        Change(doc, Sub()
                        RevitDBOClass.AddProperty(level, RevitDBOClass.GetEntity("楼层属性", doc))
                        RevitDBOClass.SetPropertyValue(level, "构件类型", "标高", doc)
                        RevitDBOClass.SetPropertyValue(level, "楼层编号", "1", doc)
                    End Sub)

        Using window As New ModalFormDriver(Of properForm1)(
            Sub(f)
                ' F2 holds none of the program's properties
                Assert.That(f.lstComponent.Items.Cast(Of String)(), [Is].EqualTo({"标高 F1 [2]"}))
                Dim rows = f.grdProperty.Rows.Cast(Of DataGridViewRow)().ToList()
                Dim number As DataGridViewRow = rows.Single(Function(r) CStr(r.Cells(0).Value) = "楼层编号")
                Assert.That(number.Cells(1).Value, [Is].EqualTo("1"))
                number.Cells(1).Value = "2"
                f.btnOK.PerformClick()
            End Sub)
            Dim proper As New properForm1
            proper.doc = doc
            proper.ShowDialog()
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(window.Seen, [Is].True)
        End Using

        Assert.That(RevitDBOClass.GetPropertyValue(level, "楼层编号", doc), [Is].EqualTo("2"))
        Assert.That(RevitDBOClass.GetPropertyValue(level, "构件类型", doc), [Is].EqualTo("标高"))
    End Sub

    <Test>
    Public Sub CustomProperties_EditsTheProjectsDataSet()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        ' a project whose data set holds two custom properties of its own
        RevitDBOClass.NewInitProPerties(doc, PropertyFile("工匠数据集", Guid.NewGuid().ToString(), Guid.NewGuid().ToString(), "工程名称", "结构类型"))
        Change(doc, Sub() Call New DataSaveInDataStorage(doc).SetPropertyValue("工程名称", "一号楼"))
        FuncIxreVik.PubModule.doc = doc

        Using window As New ModalFormDriver(Of ProperZDYFrm)(
            Sub(f)
                Dim rows = f.grdProperty.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value) & "=" & CStr(r.Cells(1).Value))
                Assert.That(rows, [Is].EquivalentTo({"工程名称=一号楼", "结构类型="}))
                f.grdProperty.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "结构类型").Cells(1).Value = "框架"
                f.btnOK.PerformClick()
            End Sub)
            Dim propertyDB As New ProperZDYFrm
            propertyDB.ShowDialog()
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(window.Seen, [Is].True)
        End Using

        Assert.That(New DataSaveInDataStorage(doc).GetProperValue("结构类型"), [Is].EqualTo("框架"))
        Assert.That(New DataSaveInDataStorage(doc).GetProperValue("工程名称"), [Is].EqualTo("一号楼"))
    End Sub
End Class
