Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' The installation properties (067 ExecuteAddPropertyHandler “开始添加新属性”, 063 PropertyOperate_Dictionary, the
''' configuration of 049 AzXmlConfig3D): a component type carries its property set (a map in extensible storage under
''' the configured NewGuid); the handler, raised with the ids of new elements, gives each element its type's set.
''' </summary>
<TestFixture>
Public Class AzPropertyTests
    Private Const ValveGuid As String = "6a3c1c55-8d0e-4a53-9d55-2b8f0b3a7c01"

    Private Shared Function Config() As XElement
        Return <AZConfig ProjectType="产品">
                   <Root>
                       <Params Name="阀门" GUID="0b1f7a52-5d0b-4c4e-8c1a-7d6f3e2a9b10" NewGuid=<%= ValveGuid %> Id="1" IsType="1" Speciality="给排水">
                           <Param Name="材质" Value="钢"/>
                           <Param Name="系统" Value=""/>
                       </Params>
                   </Root>
                   <Specialtys>
                       <Specialty Name="给排水" OrderId="1"><Cpt Name="阀门" RuleId="1"/></Specialty>
                   </Specialtys>
               </AZConfig>
    End Function

    ''' <summary>A valve family with one type, two placed valves (14, 15), and the type itself (10).</summary>
    Private Shared Function Model() As XElement
        Return <Model version="2019">
                   <Level id="2" name="F1" elevation="0"/>
                   <Family id="9" name="闸阀" category="OST_PipeAccessory"><Symbol id="10" name="DN50"/></Family>
                   <FamilyInstance id="14" symbol="10" level="2" at="1000,1000,0"/>
                   <FamilyInstance id="15" symbol="10" level="2" at="3000,1000,0"/>
               </Model>
    End Function

    ''' <summary>Opens the model as an installation project whose valve type carries the property set 材质=铸铁.</summary>
    Private Shared Function OpenValves() As Document
        AzProjects.UseShippedFiles()
        AzProjects.WriteConfig(Config())
        Dim doc = AzProjects.OpenModel(Model(), "Valves")
        CommInit.InitProperty(doc)
        Dim valveType = doc.GetElement(New ElementId(10))
        Using t As New Transaction(doc, "type properties")
            t.Start()
            Assert.That(CommInit.PropertyOperate.AddProperty(valveType, "阀门"), [Is].True)
            Assert.That(CommInit.PropertyOperate.SetPropertyValue(valveType, "材质", "铸铁"), [Is].True)
            t.Commit()
        End Using
        Return doc
    End Function

    <TearDown>
    Public Sub ResetTheHandler()
        ExecuteAddPropertyHandler.ElemIdList.Clear()
        ExecuteAddPropertyHandler.SystemLoopPropertyDic.Clear()
        ExecuteAddPropertyHandler.IsDrawSystemLoop = False
    End Sub

    <Test>
    Public Sub RaisingTheHandlerGivesEachListedElementItsTypesPropertySet()
        Dim doc = OpenValves()
        ExecuteAddPropertyHandler.ElemIdList.AddRange({New ElementId(14), New ElementId(10)})
        Using box As New MessageBoxWatcher()
            Assert.That(ExternalEvent.Create(New ExecuteAddPropertyHandler()).Raise(), [Is].EqualTo(ExternalEventRequest.Accepted))
            Assert.That(box.Texts, [Is].Empty)
        End Using

        Dim op = CommInit.PropertyOperate
        Dim listed = doc.GetElement(New ElementId(14))
        Assert.That(op.GetPropertyValueToDictionary(listed),
                    [Is].EquivalentTo(New Dictionary(Of String, String) From {{"材质", "铸铁"}, {"系统", ""}}))
        Assert.That(listed.GetEntitySchemaGuids().Select(Function(g) g.ToString()), [Is].EqualTo({ValveGuid}))
        ' the valve not listed gets nothing; the type (listed too) is left as it was
        Assert.That(op.GetPropertyValueToDictionary(doc.GetElement(New ElementId(15))), [Is].Empty)
        Assert.That(op.GetPropertyValue(doc.GetElement(New ElementId(10)), "材质"), [Is].EqualTo("铸铁"))
        ' one raise uses up the list
        Assert.That(ExecuteAddPropertyHandler.ElemIdList, [Is].Empty)

        ' the set is kept with the model
        doc.Save()
        Dim reopened = doc.Application.OpenDocumentFile(doc.PathName)
        Assert.That(op.GetPropertyValue(reopened.GetElement(New ElementId(14)), "材质"), [Is].EqualTo("铸铁"))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub WhileASystemLoopIsDrawnItsValuesOverrideTheTypesAndUnknownNamesAreDropped()
        Dim doc = OpenValves()
        ExecuteAddPropertyHandler.IsDrawSystemLoop = True
        ExecuteAddPropertyHandler.SystemLoopPropertyDic.Add("系统", "给水1")
        ExecuteAddPropertyHandler.SystemLoopPropertyDic.Add("回路", "L1")
        ExecuteAddPropertyHandler.ElemIdList.AddRange({New ElementId(14), New ElementId(15)})
        ExternalEvent.Create(New ExecuteAddPropertyHandler()).Raise()

        For Each id In {14, 15}
            Assert.That(CommInit.PropertyOperate.GetPropertyValueToDictionary(doc.GetElement(New ElementId(id))),
                        [Is].EquivalentTo(New Dictionary(Of String, String) From {{"材质", "铸铁"}, {"系统", "给水1"}}), "element " & id)
        Next
        ' the drawing state ends with the raise
        Assert.That(ExecuteAddPropertyHandler.IsDrawSystemLoop, [Is].False)
        Assert.That(ExecuteAddPropertyHandler.SystemLoopPropertyDic, [Is].Empty)
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub AnElementWhoseTypeHasNoPropertySetIsLeftAlone()
        AzProjects.UseShippedFiles()
        AzProjects.WriteConfig(Config())
        Dim doc = AzProjects.OpenModel(Model(), "Bare")
        CommInit.InitProperty(doc)
        ExecuteAddPropertyHandler.ElemIdList.Add(New ElementId(14))
        ExternalEvent.Create(New ExecuteAddPropertyHandler()).Raise()
        Assert.That(doc.GetElement(New ElementId(14)).GetEntitySchemaGuids(), [Is].Empty)
        Assert.That(ExecuteAddPropertyHandler.ElemIdList, [Is].Empty)
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
