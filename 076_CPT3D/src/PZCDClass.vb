''' <summary>
''' Turns an object into a thin 3D plate. CPTView runs the base view, and AddData runs only when
''' SetCptColor returns False. AddData skips a union block with no data. Otherwise it sends
''' Cad3D.AddBuildingElement an IfcPlate record with a fixed H of 0.01, Z of floorHeight/div, and
''' the text GetunionData builds.
''' </summary>
Public Class PZCDClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 705
    Public Sub New()
    End Sub
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            Call AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Exit Sub
        Dim union As CadLib.UnionBlock = obj
        If union.data.Count = 0 Then Exit Sub
        Dim infoData As String = GetunionData(union)
        Dim dataInfo As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"
        Dim strH As String = "H=" & 0.01 & ";"
        Dim strZHight As String = "Z=" & floorHeight / div & ";"
        Cad3D.AddBuildingElement(dataInfo & "T=IfcPlate;" & strH & strZHight & infoData)
    End Sub
End Class
