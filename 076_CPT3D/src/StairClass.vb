' Shows a stair record by running the base view, then calling AddData only when SetCptColor
' returns False.
Imports CadDataTable
Imports Cad3DLib.myCadInterface
Partial Public Class StairClass : Inherits BaseGraphy

    Public Shared MFno As Integer = 404


    Public Overrides Sub CPTView(fno As Integer, fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub


End Class
