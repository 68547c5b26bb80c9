Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports VbTests.RevitModels
Imports CxFmRevitBase

''' <summary>
''' 066 ElementCreate on the classification table the add-in ships (Data\AiFmData\Config\AiFmAutoClassifyConfig.xml, no
''' class in it): a column drawn keeps, with its type, the class its caller gives it, whatever its name holds. (A class of
''' its own: the table is read once a session.)
''' </summary>
<TestFixture>
Public Class ElementCreateShippedTableTests
    <Test>
    Public Sub ColumnsKeepTheCallersClassOnTheShippedTable()
        Dim doc As Document = CxFmModels.Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3000"/>
                <Family id="4" name="CX矩形柱" category="OST_StructuralColumns">
                    <Symbol id="5" name="默认"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="300"/></Symbol>
                </Family>
            </Model>)
        CxFmModels.LoadClasses(doc, "框架柱", "构造柱")
        Dim levels = New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().OrderBy(Function(l) l.Elevation).ToList()
        Dim gz As FamilySymbol = Nothing
        Dim column As FamilyInstance = Nothing
        Change(doc, Sub()
                        gz = ElementCreate.NewRectColumType(doc, "GZ1", 240, 360)
                        column = ElementCreate.DrawColumn(New DrawParamColumn With {.Doc = doc, .Symbol = gz, .InsertPt = XYZ.Zero,
                                                          .BottomLevel = levels(0), .TopLevel = levels(1)})
                    End Sub)
        Assert.That(CxFmModels.ClassOf(doc, column), [Is].EqualTo("框架柱"))
        Assert.That(CxFmModels.ClassOf(doc, gz), [Is].EqualTo("框架柱"))
    End Sub
End Class
