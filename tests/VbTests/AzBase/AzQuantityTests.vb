Imports NUnit.Framework
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzCommon3D

''' <summary>
''' A graphic's quantity part (007 ComponentsPartsModel): its formula and the quantity worked out from it, as the
''' take-off keeps them for each graphic and computational item.
''' </summary>
<TestFixture>
Public Class AzQuantityTests
    <Test>
    Public Sub AnUpdatedPartTakesTheNewFormulaWithItsQuantity()
        Dim part As New ComponentsPartsModel(12, 1, 5, 3, ComputationalItemType.长度)
        part.Formula = "2*3"
        Dim changed As New ComponentsPartsModel(12, 1, 5, 3, ComputationalItemType.长度)
        changed.Formula = "4*5"

        part.Update(changed)
        Assert.That(part.Formula, [Is].EqualTo("4*5"))
        Assert.That(part.Quantity, [Is].EqualTo(20))
        Assert.That(part.ToString(), [Is].EqualTo("12(3):4*5=20"))
    End Sub
End Class
