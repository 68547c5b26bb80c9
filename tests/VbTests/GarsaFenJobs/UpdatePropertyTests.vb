Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 属性升级 (UpdateProperty; no licence check): the properties that an older version kept aside
''' (Users\UpdateProperty.xml beside the add-in) are given back to their components under the class's current property
''' set, old values carried over to this version's rules (a dado's top 同墙顶 becomes 1200); the file is then deleted.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class UpdatePropertyTests
    <Test>
    Public Sub UpdateProperty_KeptValuesComeBackUnderTheClassesPropertySet()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="墙裙20" width="20"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="1200"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="1200"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
            </Model>)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "revit-props-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Properties>
                 <Params GUID=<%= Guid.NewGuid().ToString() %> NewGuid=<%= Guid.NewGuid().ToString() %> Name="墙裙">
                     <Param Name="构件类型" Value="墙裙"/><Param Name="顶高度" Value="900"/><Param Name="描述" Value=""/>
                 </Params>
             </Properties>.Save(file)
        RevitDBOClass.NewInitProPerties(doc, file)
        ' what the older version kept of wall 5
        Dim users As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(UpdateProperty).Assembly.Location), "Users")
        IO.Directory.CreateDirectory(users)
        Dim kept As String = IO.Path.Combine(users, "UpdateProperty.xml")
        Call <Root>
                 <Guids/>
                 <Group MKType="土建" Name="5" ClassName="墙裙">
                     <P Name="顶高度" Value="同墙顶"/><P Name="描述" Value="卫生间"/>
                 </Group>
             </Root>.Save(kept)

        Dim ui As New UIApplication(doc.Application)
        Using boxes As New MessageBoxWatcher()
            Assert.That(New UpdateProperty().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].EqualTo({"更新已完成！"}))
        End Using

        Dim wall = doc.GetElement(New ElementId(5))
        Assert.That(RevitDBOClass.GetPropertyValue(wall, "构件类型", doc), [Is].EqualTo("墙裙"))
        Assert.That(RevitDBOClass.GetPropertyValue(wall, "顶高度", doc), [Is].EqualTo("1200"))
        Assert.That(RevitDBOClass.GetPropertyValue(wall, "描述", doc), [Is].EqualTo("卫生间"))
        Assert.That(RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(6)), "构件类型", doc), [Is].Empty)
        Assert.That(IO.File.Exists(kept), [Is].False)
    End Sub
End Class
