' Adds a constructor to the nested NegTendonsClass of NewStairCalcClass that fills all six of its
' fields in one call.
Imports CxGeometryLib
Imports CX.SolidWorks
Imports RevitRebarUse
Imports RevitTranCxSolid


Partial Public Class NewStairCalcClass
    Inherits RebarLib.BaseGraphy


    Partial Public Class NegTendonsClass


        ''' <summary>
        ''' Stores each argument unchanged in the field of the same name; ps is kept as the caller's
        ''' array reference.
        ''' </summary>
        Sub New(fbjValue As String, index As Integer, lineAngle As Double, farPt As CadLib.PointDouble, mAng As Double, ps() As CadLib.PointDouble)

            Me.fbjValue = fbjValue

            Me.index = index

            Me.lineAngle = lineAngle

            Me.farPt = farPt

            Me.mAng = mAng

            Me.ps = ps

        End Sub

    End Class

End Class
