Imports Autodesk.Revit.DB
Imports RevitLibIxreVik

''' <summary>
''' The small model that 045's tests share: one level, a beam, a column, a plan view and a text type, with the
''' program's property classes (floor numbers, two component classes and the wall-material settings type).
''' </summary>
Public NotInheritable Class NewUserControlModels
    Public Const FloorLevel As Integer = 2, Beam As Integer = 10, Column As Integer = 11, PlanView As Integer = 22, TextType As Integer = 21

    Public Shared Function Open() As Document
        Dim doc As Document = RevitModels.Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <Family id="6" name="矩形梁" category="OST_StructuralFraming">
                    <Symbol id="7" name="300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
                </Family>
                <Family id="8" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="9" name="400x400"><Param name="b" type="Length" value="400"/><Param name="h" type="Length" value="400"/></Symbol>
                </Family>
                <Beam id="10" symbol="7" level="3" from="0,0,3000" to="6000,0,3000"/>
                <Column id="11" symbol="9" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
                <TextNoteType id="21" name="明细表默认">
                    <Param builtIn="TEXT_SIZE" type="Length" value="3.5"/>
                    <Param builtIn="TEXT_FONT" type="Text" value="仿宋"/>
                    <Param builtIn="TEXT_BOX_VISIBILITY" type="Integer" value="0"/>
                    <Param builtIn="TEXT_STYLE_ITALIC" type="Integer" value="0"/>
                    <Param builtIn="TEXT_WIDTH_SCALE" type="Number" value="1"/>
                </TextNoteType>
                <ViewPlan id="22" name="F1" level="2"/>
            </Model>)
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "nuc-props-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Properties>
                 <%= ClassParams("标高", 1, "楼层编号") %>
                 <%= ClassParams("框架梁", 2) %>
                 <%= ClassParams("框架柱", 3) %>
                 <%= ClassParams("墙体材质类型", 4, "砼墙材质", "砌体墙材质", "栏板材质") %>
                 <%= ClassParams("门窗视图范围", 5, "门窗范围", "梁板范围", "基础范围") %>
             </Properties>.Save(path)
        RevitDBOClass.NewInitProPerties(doc, path)
        Return doc
    End Function

    ''' <summary>A class of the property file: its own 构件类型 and the given properties, empty.</summary>
    Private Shared Function ClassParams(className As String, n As Integer, ParamArray names() As String) As XElement
        Return <Params GUID=<%= String.Format("d4f2e3d4-0000-0000-0000-0000000000{0:00}", n * 2 - 1) %>
                   NewGuid=<%= String.Format("d4f2e3d4-0000-0000-0000-0000000000{0:00}", n * 2) %> Name=<%= className %>>
                   <Param Name="构件类型" Value=<%= className %>/>
                   <%= From p In names Select <Param Name=<%= p %> Value=""/> %>
               </Params>
    End Function

    ''' <summary>Gives the element the class (as the classification does) inside a transaction of its own.</summary>
    Public Shared Sub Classify(doc As Document, id As Integer, className As String)
        RevitModels.Change(doc, Sub() RevitDBOClass.AddProperty(doc.GetElement(New ElementId(id)), RevitDBOClass.GetEntity(className, doc)))
    End Sub

    ''' <summary>Numbers the level as a floor of the project (the floor setup's 楼层编号).</summary>
    Public Shared Sub NumberFloor(doc As Document, id As Integer, number As String)
        RevitModels.Change(doc, Sub()
                                    Dim lv As Element = doc.GetElement(New ElementId(id))
                                    RevitDBOClass.AddProperty(lv, RevitDBOClass.GetEntity("标高", doc))
                                    RevitDBOClass.SetPropertyValue(lv, "楼层编号", number, doc)
                                End Sub)
    End Sub
End Class
