Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports PeltaTia

''' <summary>
''' 047 OperationClass.IsCondition, a filter condition "name sign value" (conditions joined by ";" must all hold): the
''' element's value, which the given function reads under the name, is compared with the value right of the sign.
''' </summary>
<TestFixture>
Public Class OperationClassTests
    <Test>
    Public Sub NumericConditions_CompareTheElementsValueWithTheLimit()
        Dim width As Func(Of Element, Document, String, String) = Function(elem, doc, name) If(name = "宽度", "400", "")
        Dim conditions = {"宽度>=300", "宽度≥500", "宽度<=300", "宽度≤400", "宽度>300", "宽度<300", "宽度<>300", "宽度≠400", "宽度=400", "宽度>=400;宽度<500"}
        Assert.That(conditions.Select(Function(c) OperationClass.IsCondition(c, width, Nothing, Nothing, Nothing)),
                    [Is].EqualTo({True, False, False, True, True, False, True, False, True, True}))
    End Sub
End Class
