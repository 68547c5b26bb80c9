Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports VbTests.RevitModels
Imports RevitGeometryLib

''' <summary>
''' 057 MeMatrix: turning a vector about Z.
''' </summary>
<TestFixture>
Public Class MeMatrixTests
    <Test>
    Public Sub TurnsCounterclockwiseAboutZAndKeepsZ()
        Dim turned As XYZ = MeMatrix.MatrixRotationOnZ(New XYZ(1, 0, 5), Math.PI / 2)
        Assert.That({turned.X, turned.Y, turned.Z}, [Is].EqualTo({0.0, 1.0, 5.0}).Within(0.000000001))
        ' the shared matrix starts afresh on every call
        Dim unturned As XYZ = MeMatrix.MatrixRotationOnZ(New XYZ(2, 3, 4), 0)
        Assert.That({unturned.X, unturned.Y, unturned.Z}, [Is].EqualTo({2.0, 3.0, 4.0}).Within(0.000000001))
    End Sub
End Class
