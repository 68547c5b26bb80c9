' Builds a 3D combination element tagged KTB from a polyline. CPTView hands off to AddData only
' when SetCptColor returns False. AddData needs the object type's size parameter array, the wall
' heights from GetWallUDHeight and the text object at fno + 2 with the same id. From these it
' emits midpoints, sizes and elevation to Cad3D.AddBuildingElement. GetLinePts samples nine evenly
' spaced points along a line.
Imports Func

Public Class KtbClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 824
    Public Sub New()
    End Sub
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            Call AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim tlj As Integer
        Dim rec As New CadLib.GraphyRec
        Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If obj Is Nothing Then Exit Sub
        Dim Pram() As Integer = Nothing
        ' Only a type with exactly eight size parameters is built. No parameters (Pram Nothing) or
        ' any other count draws nothing.
        Call MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(rec.type), Pram)
        If Pram IsNot Nothing Then
            If Pram.Length <> 8 Then Exit Sub
            Dim minUp, minDown As Integer
            Dim minUpPt, minDownPt As CadLib.PointDouble
            Call GetWallUDHeight(fno, fid, minUp, minDown, tlj, minUpPt, minDownPt)
            ' The third output of GetWallUDHeight is replaced, so the element sits Pram(7) below
            ' minUp. For example, minUp 3000 and Pram(7) 900 give tlj 2100 and Z = (floorHeight +
            ' 2100)/div.
            tlj = minUp - Pram(7)
            If TypeOf obj Is CadLib.PolyLineBlock Then
                Dim leinfo As CadLib.GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
                Dim ltext As CadLib.TextObjectBlock = CadObj.GetObjValue(fno + 2, fid)
                Dim ldownPt As CadLib.PointDouble = CType(obj, CadLib.PolyLineBlock).ps(0)
                Dim lupPt As CadLib.PointDouble = CType(obj, CadLib.PolyLineBlock).ps(1)
                Dim downPt As CadLib.PointDouble = ldownPt
                Dim upPt As CadLib.PointDouble = lupPt
                Dim defPod As New CadLib.PointDouble(ltext.X, ltext.Y)
                ComponentMath.MoveByCross(ldownPt, lupPt, Pram(4), defPod)
                Dim dataInfo As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"
                Dim strZHight As String = "Z=" & (floorHeight + tlj) / div & ";"
                ' The first midpoint is of the polyline's first two points. The second is of
                ' ldownPt and lupPt as they stand after MoveByCross with offset Pram(4).
                Dim strInfoData As String = "PTS=" & (downPt.X + upPt.X) / 2 / div & "," & (downPt.Y + upPt.Y) / 2 / div & "," &
                        (ldownPt.X + lupPt.X) / 2 / div & "," & (ldownPt.Y + lupPt.Y) / 2 / div & ";"
                ' SIZE lists Pram(0)+Pram(1)+Pram(2), then Pram(3)+Pram(4), then Pram(7) and
                ' Pram(6), each divided by div.
                Dim strSizInfoData As String = "SIZE=" & (Pram(0) + Pram(1) + Pram(2)) / div & "," & (Pram(3) + Pram(4)) / div & "," &
                    Pram(7) / div & "," & Pram(6) / div & ";"
                Cad3D.AddBuildingElement(dataInfo & "T=IfcCombination;CT=KTB;" & strInfoData & strSizInfoData & strZHight)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Grows pts by one slot per step to nine points from pt1, along the angle GetLineAngle gives
    ''' for pt0, pt1, at len*i/8. For example, length 800 gives distances 0, 100, … 800.
    ''' </summary>
    Private Sub GetLinePts(ByVal pt0 As CadLib.PointDouble, ByVal pt1 As CadLib.PointDouble, ByRef pts() As CadLib.PointDouble)
        pts = Nothing
        Dim len As Double = ComponentMath.CalcDistance(pt0, pt1)
        Dim angle As Double = ComponentMath.GetLineAngle(pt0, pt1)
        For i As Integer = 0 To 8
            If pts Is Nothing Then
                ReDim pts(0)
            Else
                ReDim Preserve pts(pts.Length)
            End If
            pts(pts.Length - 1) = ComponentMath.GetExtendPt(pt1, angle, len * i / 8)
        Next
    End Sub
End Class
