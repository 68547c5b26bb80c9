' Draws a line or arc as a 3D solid of thickness 10 with a height from GetQLBHJDPly. AddData runs
' only when SetCptColor returns False. It takes the top elevation from the type property 楼层
' 顶标高(mm), or from GetBordUpH when that reads 取板顶. Ends with differing heights from
' GetWallUDHeight become a sloped girder. Otherwise a level cube or arc solid is placed at
' floorHeight plus that elevation.
Imports Func

Public Class LBQHJDClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 819
    Public Sub New()
    End Sub
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            Call AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim rec As New CadLib.GraphyRec
        Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If obj Is Nothing Then Exit Sub
        Dim strUpH As String
        Dim minupH As Integer
        ' A non-numeric value other than 取板顶 draws nothing, and so does 取板顶 when GetBordUpH finds
        ' no board.
        strUpH = MemoryProperDataClass.GetInsProperParam(rec.type, "楼层 顶标高(mm)")
        If IsNumeric(strUpH) = False Then
            If strUpH <> "取板顶" Then Exit Sub
            If GetBordUpH(fno, fid, minupH) = False Then Exit Sub
        Else
            minupH = CInt(strUpH)
        End If
        Dim minUp As Double = 0
        Dim minDown As Double = 0
        Dim minupZ As Double = 0
        Dim minUpPt As New CadLib.PointDouble
        Dim minDownPt As New CadLib.PointDouble
        Dim pt As Integer
        pt = MemoryProperDataClass.GetGraphyType(rec.type)
        Call GetWallUDHeight(fno, fid, minUp, minDown, minupZ, minUpPt, minDownPt)

        Dim hight As Integer = GetQLBHJDPly(rec.type)
        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim ply As CadLib.PolyLineBlock = obj
            ' The sloped case uses the end points and heights from GetWallUDHeight, so minupH only
            ' places the level case.
            If minUp <> minDown Then
                Call GirderAngleLine(fno, fid, minUpPt, minUp, minDownPt, minDown, 10, hight)
            Else
                Cad3D.AddCube(ply.ps(0).X, ply.ps(0).Y, ply.ps(1).X, ply.ps(1).Y, hight, 10, floorHeight + minupH)
            End If
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim ply As CadLib.ArcBlock = obj
            Dim arcPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(ply.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(ply.DblMbr)
            If minUp <> minDown Then
                Call GirderAngleArc(fno, fid, minUpPt, minUp, minDownPt, minDown, 10, hight)
            Else
                ' Centre and radius come from the bounding rectangle, and each angle is passed as
                ' 360 minus it. For example, start 30 and end 120 become 330 and 240.
                Call Cad3D.AddArcSolidOnY(arcPt.X, arcPt.Y, r, hight, 10, 360 - ply.StartAng, 360 - ply.EndAng, floorHeight + minupH)
            End If
        End If
    End Sub

    '获取板顶标高
    Private Function GetBordUpH(ByVal fno As Integer, ByVal fid As Integer, ByRef Dh As Integer) As Boolean
        ' Searches the board layer of paper (2, floorNum) within this object's bounding rectangle,
        ' keeping boards IsLineOverAreaGraphy reports under the line. Dh becomes the largest
        ' GetBordInfo value rounded to Integer; boards at 120 and 150 give 150. With no object, no
        ' ids or no overlap, the result is the default False and Dh is unchanged.
        Dim minbordZ As Double
        Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Exit Function
        Dim paperId As Integer = PaperClass.GetPaperId(2, floorNum)
        Dim bordno As Integer = CadObj.GetRealFno(paperId, BoardClass.MFno)
        Dim bordfids() As Integer = Nothing
        Dim mbr As New CadLib.MBRVar
        Dim objb As CadLib.GraphicsBlock
        Dim borerec As New CadLib.GraphyRec
        Dim fd As Integer
        Call LayerObjectClass.GetMbrValue(obj, mbr)
        Call CadObj.GetLayerObj(bordno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, bordfids, True)
        Dim first As Boolean = False
        If bordfids Is Nothing Then Exit Function
        For Each fd In bordfids
            objb = CadObj.GetObjValue(bordno, fd)
            If OverlayClass.IsLineOverAreaGraphy(obj, objb) Then
                Call CadObj.GetRecByfid(bordno, fd, borerec)
                Call GetBordInfo(bordno, fd, minbordZ)
                If Not first Then
                    first = True
                    Dh = minbordZ
                Else
                    If minbordZ > Dh Then
                        Dh = minbordZ
                    End If
                End If
            End If
        Next
        If first Then Return True
    End Function
End Class
