Imports CadLib
Imports Func
' Written from their callers: members of BaseGraphy that the 3D classes call and the first commit's files of the
' class do not hold.
Partial Public Class BaseGraphy

    ''' <summary>
    ''' The height settings of a decoration (or insulation) item as they are stored: the top at its start and end
    ''' and the bottom, each a number or a keyword such as 取墙高 or 取墙底, with the two points the tops belong
    ''' to. "取层高" is the floor height of floorNo, as in GetWallInfo. Nothing is changed when the item has no
    ''' settings.
    ''' </summary>
    Protected Sub GetDecorateInfo(ByVal fno As Integer, ByVal fid As Integer, ByVal floorNo As Integer, ByRef upHeight1 As String, ByRef upHeight2 As String, ByRef downHeight As String, ByRef Ps1 As PointDouble, ByRef Ps2 As PointDouble)
        Dim rec As New GraphyRec
        PubModule.CadObj.GetRecByfid(fno, fid, rec)
        Dim paramID As Integer = 0, style As Integer = 0, arrows As Integer = 0, extendtype As Integer = 0
        If Func.LayParamClass.Getlay_cpt_itemIds(rec.status, paramID, style, arrows, extendtype) = False Then Exit Sub
        Dim str1 As String = "", str2 As String = "", str3 As String = ""
        Dim isPoper As Integer = 0
        If Func.LayParamClass.Getlay_cpt_property(paramID, Ps1, str1, Ps2, str2, str3, Nothing, isPoper) = False Then Exit Sub
        If str1 = "取层高" Then str1 = CStr(Func.PaperClass.GetFloorHeight(floorNo))
        If str2 = "取层高" Then str2 = CStr(Func.PaperClass.GetFloorHeight(floorNo))
        upHeight1 = str1
        upHeight2 = str2
        downHeight = str3
    End Sub

    ''' <summary>
    ''' A wall's top at its two ends and its bottom, relative to the floor (the top read at each end point, so a
    ''' sloped wall gives two tops), and the two end points.
    ''' </summary>
    Protected Sub GetWallUDHeight(ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight1 As Double, ByRef upHeight2 As Double, ByRef downHeight As Double, ByRef Ps1 As PointDouble, ByRef Ps2 As PointDouble)
        Dim obj As GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Exit Sub
        obj.GetBegEndPoint(Ps1, Ps2)
        Dim up, down As Integer
        MemoryProperDataClass.GetWallUDHeight(PubModule.CadObj, fno, fid, curfloorHeight, Ps1, up, down)
        upHeight1 = up
        downHeight = down
        MemoryProperDataClass.GetWallUDHeight(PubModule.CadObj, fno, fid, curfloorHeight, Ps2, up, down)
        upHeight2 = up
    End Sub

    ''' <summary>
    ''' The arc counterpart of WallAngleLine: the piece of an arc wall from startang to endang (angles of the 3D
    ''' view, the point at angle a lying at centre + radius (cos a, sin a)), wply thick, its top running from
    ''' Whight1 at points1 to Whight2 at points2 along the arc and its bottom flat at Dhight. It is built of
    ''' straight pieces of at most 10 degrees.
    ''' </summary>
    Protected Sub WallAngleArc(ByVal originpt As PointDouble, ByVal radius As Double, ByVal startang As Double, ByVal endang As Double, _
                               ByVal points1 As PointDouble, ByVal Whight1 As Double, ByVal points2 As PointDouble, ByVal Whight2 As Double, _
                               ByVal Dhight As Double, ByVal wply As Double, ByVal arc As ArcBlock)
        If endang < startang Then endang = endang + 360
        Dim n As Integer = Math.Max(1, CInt(Math.Ceiling((endang - startang) / 10)))
        Dim pt0 As PointDouble = ArcAnglePt(originpt, radius, startang)
        Dim h0 As Double
        GetPsBgByarc(pt0, originpt, points1, CInt(Whight1), points2, CInt(Whight2), h0)
        For i As Integer = 1 To n
            Dim pt1 As PointDouble = ArcAnglePt(originpt, radius, startang + (endang - startang) * i / n)
            Dim h1 As Double
            GetPsBgByarc(pt1, originpt, points1, CInt(Whight1), points2, CInt(Whight2), h1)
            WallAngleLine(pt0, h0, pt1, h1, Dhight, wply)
            pt0 = pt1
            h0 = h1
        Next
    End Sub

    Private Shared Function ArcAnglePt(ByVal originpt As PointDouble, ByVal radius As Double, ByVal ang As Double) As PointDouble
        Return New PointDouble(originpt.X + radius * Math.Cos(ang * Math.PI / 180), originpt.Y + radius * Math.Sin(ang * Math.PI / 180))
    End Function

    ''' <summary>An area's body from bottom up to top in the 3D view.</summary>
    Protected Sub AddCustomOnY(ByVal AreaObj As UnionBlock, ByVal top As Double, ByVal bottom As Double)
        PubModule.Cad3D.AddCustomOnY(AreaObj, top, bottom)
    End Sub

    ''' <summary>
    ''' The slope of a sloped plate (lay_tipBoard_param of pid): the point where the slope starts (pt1) and the
    ''' point it rises toward (pt2), its angle and the height at pt1. Returns False when there is none.
    ''' </summary>
    Protected Function GetLay_cpt_tipboard_param(ByVal pid As Integer, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef angle As Double, ByRef height As Double) As Boolean
        Dim x1, y1, x2, y2 As Double
        If Not Func.LayParamClass.GetLay_cpt_tipboard_param(pid, x1, y1, x2, y2, angle, height) Then Return False
        pt1 = New PointDouble(x1, y1)
        pt2 = New PointDouble(x2, y2)
        Return True
    End Function
End Class
