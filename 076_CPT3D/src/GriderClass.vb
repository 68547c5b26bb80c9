' Turns a beam component on the drawing into 3D output for Cad3D. For graphy types 16, 17, 55 and
' 91 it sends one parametric IfcBeam record built from the section size, the plan axis or arc, and
' the end heights. For any other type it loads a custom cross-section profile from the database
' into a UnionBlock of lines and arcs. It then sweeps that profile between the two end edges of
' the beam outline held at fno + 1, adding one polygon per profile segment and one cap polygon for
' each end. Get3DPoint, GetPoint and Add3DPoint write points as x, height, y triplets, and the
' profile's top (maxy) sits at floorHeight plus Height.
Imports CadLib
Imports Func
Partial Public Class GriderClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 301
    Public Shared MWFno As Integer = 302
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The base view is always shown first. Geometry is added only when SetCptColor returns False,
    ''' so a True result adds nothing new for this fno/fid.
    ''' </summary>
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)

        If Not SetCptColor(fno, fid) Then
            Call AddData(fno, fid)
        End If
    End Sub


    ''' <summary>
    ''' Builds the beam's 3D data from the object fno/fid, the outline object at fno + 1 with the
    ''' same fid, and GetGirderInfo's Height and WallLocity. Every early Exit Sub drops the rest of
    ''' the output, so the polygons already sent stay and the later ones are never sent.
    ''' </summary>
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim leftx As Double
        Dim lefty As Double
        Dim rightx As Double
        Dim righty As Double
        Dim maxy As Double
        Dim miny As Double
        Dim i As Integer
        Dim graphyrec As New GraphyRec
        ' GetObjValue also fills graphyrec, whose type chooses the branch below. When no object
        ' comes back, nothing is drawn.
        Dim tmpObj As GraphicsBlock = CadObj.GetObjValue(fno, fid, graphyrec)
        If tmpObj Is Nothing Then Exit Sub


        Dim Width As Double
        Dim GirderHeight As Double = 0.0#
        Dim Height As Double = 0.0#
        Dim WallLocity As Double = 0.0#
        Dim GirderLeftPt As New PointDouble
        Dim GirderRightPt As New PointDouble
        ' Height is used both for Z1 and as the level of the profile top in the swept branch.
        ' WallLocity is used only for Z2.
        Dim gphtype As Integer = MemoryProperDataClass.GetGraphyType(graphyrec.type)
        GetGirderInfo(fno, fid, Height, WallLocity, GirderLeftPt, GirderRightPt)
        Select Case gphtype
            ' These types become a single parametric IfcBeam record instead of explicit polygons.
            Case 16, 17, 55, 91
                '取构件的宽和高 
                GetGirderWH(graphyrec.type, Width, GirderHeight)

                ' The record is a run of semicolon-ended key=value pairs, and every length is
                ' divided by div. For example, with Width 300 and div 1000 the text is
                ' "XDim=0.3;".
                Dim ModelBldEleStr As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & tmpObj.PenCode & ";"
                Dim ModelBldEleStrXDim As String = "XDim=" & Width / div & ";"
                Dim ModelBldEleStrYDim As String = "YDim=" & GirderHeight / div & ";"
                ' Z1 and Z2 are the section centre heights at the two ends: floorHeight plus
                ' Height (or WallLocity) minus half the section height. For example, floorHeight
                ' 3000, Height 3000 and GirderHeight 600 give 5700 before division.
                Dim ModelBldEleStrZ1 As String = "Z1=" & (floorHeight + Height - GirderHeight / 2) / div & ";"
                Dim ModelBldEleStrZ2 As String = "Z2=" & (floorHeight + WallLocity - GirderHeight / 2) / div & ";"

                If TypeOf tmpObj Is PolyLineBlock Then
                    Dim mRecPoly As PolyLineBlock = tmpObj
                    ' Only the first two vertices of the polyline are written, as the straight
                    ' beam axis.
                    Dim PtsStr As String = "PTS_L=" & mRecPoly.ps(0).X / div & "," & mRecPoly.ps(0).Y / div & ","
                    PtsStr &= mRecPoly.ps(1).X / div & "," & mRecPoly.ps(1).Y / div & ";"
                    Cad3D.AddBuildingElement(ModelBldEleStr & "T=IfcBeam;" & PtsStr & ModelBldEleStrXDim & ModelBldEleStrYDim & ModelBldEleStrZ1 & ModelBldEleStrZ2)
                ElseIf TypeOf tmpObj Is ArcBlock Then
                    Dim mRecPoly As ArcBlock = tmpObj
                    Dim Pt As PointDouble = ComponentMath.GetOriginPtByMbr(mRecPoly.DblMbr)
                    Dim r As Double = ComponentMath.GetRadiusByMbr(mRecPoly.DblMbr)
                    ' The arc's angles are written as 360 − EndAng then 360 − StartAng, which
                    ' mirrors the angular direction and keeps the pair ascending. For example,
                    ' StartAng 30 and EndAng 90 become 270,330.
                    Dim PtsStr As String = "ARC_L=" & Pt.X / div & "," & Pt.Y / div & "," & r / div & "," & 360 - mRecPoly.EndAng & "," & 360 - mRecPoly.StartAng & ";"
                    Cad3D.AddBuildingElement(ModelBldEleStr & "T=IfcBeam;" & PtsStr & ModelBldEleStrXDim & ModelBldEleStrYDim & ModelBldEleStrZ1 & ModelBldEleStrZ2)
                End If
            Case Else
                Dim Graphy_TypeDS As DataSet = Nothing
                Dim paraCol As New Collection
                Dim unionObj As UnionBlock = New UnionBlock
                ' getptVaule fills leftx, maxy and the rest of the extents, and puts the profile's
                ' line and arc segments into unionObj. If it fails, nothing is drawn.
                If Not getptVaule(gphtype, paraCol, Graphy_TypeDS, leftx, lefty, rightx, righty, maxy, miny, unionObj) Then Exit Sub


                If TypeOf tmpObj Is PolyLineBlock Then
                    Dim mPolyBlock As PolyLineBlock = tmpObj
                    Dim PS() As PointDouble = mPolyBlock.ps

                    ' Straight beam case. The fno + 1 polyline is scanned for segments that are
                    ' not parallel to the axis PS(0)-PS(1); these are the end edges the profile is
                    ' placed on.
                    Dim tmpObjnext As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid, graphyrec)
                    If TypeOf tmpObjnext Is PolyLineBlock Then
                        Dim PSnext() As PointDouble = CType(tmpObjnext, PolyLineBlock).ps
                        If PSnext Is Nothing Then Exit Sub
                        If PSnext.Length = 0 Then Exit Sub
                        Dim newPts() As PointDouble = Nothing
                        For i = 0 To PSnext.Length - 2
                            If Not ComponentMath.IsParallel(PS(0), PS(1), PSnext(i), PSnext(i + 1)) Then
                                ' Each non-parallel segment adds two slots: ReDim gives two slots
                                ' the first time, and ReDim Preserve adds two after that.
                                If newPts Is Nothing Then ReDim newPts(1) Else ReDim Preserve newPts(newPts.Length + 1)
                                newPts(newPts.Length - 2) = PSnext(i)
                                newPts(newPts.Length - 1) = PSnext(i + 1)
                            End If
                        Next i
                        ' Exactly two end edges (four points) are required; zero, one, or three or
                        ' more edges stop the build.
                        If newPts Is Nothing OrElse newPts.Length <> 4 Then Exit Sub
                        ' When newPts(0) is not on the +1 side of the axis, both end edges are
                        ' reversed together. This makes the profile's x offset run the same way at
                        ' each end, so matching points face each other.
                        If GetDirection(PS(0), PS(1), newPts(0)) <> 1 Then
                            Dim pt As PointDouble = newPts(0)
                            newPts(0) = newPts(1)
                            newPts(1) = pt
                            pt = newPts(2)
                            newPts(2) = newPts(3)
                            newPts(3) = pt
                        End If


                        ' A Nothing profile list skips all of the swept output, while an empty
                        ' list leaves the sub entirely.
                        If Not unionObj.data Is Nothing Then
                            If unionObj.data.Count = 0 Then Exit Sub
                            Dim tmpPS() As Double = Nothing
                            Dim tmpPSforLast() As Double = Nothing
                            For i = 1 To unionObj.Data.Count
                                If TypeOf unionObj.data(i) Is PolyLineBlock Then
                                    Dim tmpLine As PolyLineBlock = CType(unionObj.data(i), PolyLineBlock)
                                    Dim pts3d() As Double = Nothing
                                    ' For a line segment, the face is a quad: p0 then p1 on the
                                    ' first edge (newPts(0)→newPts(1)), then p1 then p0 on the
                                    ' second edge (newPts(3)→newPts(2)). This order keeps the quad
                                    ' from crossing itself.
                                    Get3DPoint(newPts(0), newPts(1), tmpLine.ps(0), leftx, maxy, Height, pts3d)
                                    Get3DPoint(newPts(0), newPts(1), tmpLine.ps(1), leftx, maxy, Height, pts3d)
                                    Get3DPoint(newPts(3), newPts(2), tmpLine.ps(1), leftx, maxy, Height, pts3d)
                                    Get3DPoint(newPts(3), newPts(2), tmpLine.ps(0), leftx, maxy, Height, pts3d)
                                    If pts3d Is Nothing Then Exit Sub
                                    If pts3d.Length = 0 Then Exit Sub
                                    Cad3D.AddNormalPolygon(pts3d, False)
                                    ' tmpPS and tmpPSforLast collect the section outline at each
                                    ' end across all segments. After the loop they become the two
                                    ' end caps.
                                    Get3DPoint(newPts(0), newPts(1), tmpLine.ps(0), leftx, maxy, Height, tmpPS)
                                    Get3DPoint(newPts(0), newPts(1), tmpLine.ps(1), leftx, maxy, Height, tmpPS)
                                    Get3DPoint(newPts(3), newPts(2), tmpLine.ps(0), leftx, maxy, Height, tmpPSforLast)
                                    Get3DPoint(newPts(3), newPts(2), tmpLine.ps(1), leftx, maxy, Height, tmpPSforLast)
                                Else
                                    Dim arcPS() As PointDouble = Nothing
                                    Dim pts3d() As Double = Nothing
                                    ' The arc segment is sampled into arcPS. If it gives no
                                    ' points, only this segment is skipped.
                                    GetArcPS(CType(unionObj.data(i), ArcBlock), arcPS)
                                    If arcPS Is Nothing Then Continue For
                                    If arcPS.Length = 0 Then Continue For

                                    ' The arc samples are laid forward along the first edge here,
                                    ' and backward along the second edge in the next loop.
                                    ' Together they close a single polygon strip between the ends.
                                    For tm As Integer = 0 To arcPS.Length - 1
                                        Get3DPoint(newPts(0), newPts(1), arcPS(tm), leftx, maxy, Height, pts3d)
                                        Get3DPoint(newPts(0), newPts(1), arcPS(tm), leftx, maxy, Height, tmpPS)
                                        Get3DPoint(newPts(3), newPts(2), arcPS(tm), leftx, maxy, Height, tmpPSforLast)
                                    Next

                                    For j As Integer = arcPS.Length - 1 To 0 Step -1
                                        Get3DPoint(newPts(3), newPts(2), arcPS(j), leftx, maxy, Height, pts3d)
                                    Next
                                    If pts3d Is Nothing Then Exit Sub
                                    If pts3d.Length = 0 Then Exit Sub
                                    Cad3D.AddNormalPolygon(pts3d, False)
                                End If
                            Next

                            ' Caps are emitted only if both end outlines received points.
                            If tmpPS Is Nothing Then Exit Sub
                            If tmpPS.Length = 0 Then Exit Sub
                            If tmpPSforLast Is Nothing Then Exit Sub
                            If tmpPSforLast.Length = 0 Then Exit Sub
                            Cad3D.AddNormalPolygon(tmpPS, False)
                            Cad3D.AddNormalPolygon(tmpPSforLast, False)
                        End If
                    End If
                Else
                    ' Curved beam case. The beam's radius and centre come from the arc's DblMbr
                    ' rectangle, and the fno + 1 object must be a UnionBlock for anything to be
                    ' drawn.
                    Dim tmpObjnext As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid, graphyrec)
                    Dim r As Double = ComponentMath.GetRadiusByMbr(CType(tmpObj, ArcBlock).DblMbr)
                    Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(CType(tmpObj, ArcBlock).DblMbr)
                    If TypeOf tmpObjnext Is UnionBlock Then
                        Dim unionnext As UnionBlock = CType(tmpObjnext, UnionBlock)
                        Dim arcPSnext() As PointDouble = Nothing
                        ReDim arcPSnext(3)
                        ' Arcs in that union with a radius greater than r fill slots 0 and 1 with
                        ' their begin and end points; other arcs fill slots 2 and 3. So (0, 2)
                        ' pairs the begin points and (1, 3) pairs the end points, which are the
                        ' two radial end edges the profile is placed on.
                        For m As Integer = 1 To unionnext.Data.Count
                            If TypeOf unionnext.Data(m) Is ArcBlock Then
                                Dim tmp1 As PointDouble
                                Dim tmp2 As PointDouble
                                CType(unionnext.Data(m), ArcBlock).GetBegEndPoint(tmp1, tmp2)
                                Dim tmpr As Double = ComponentMath.GetRadiusByMbr(CType(unionnext.Data(m), ArcBlock).DblMbr)
                                If tmpr > r Then
                                    arcPSnext(0) = tmp1
                                    arcPSnext(1) = tmp2
                                Else
                                    arcPSnext(2) = tmp1
                                    arcPSnext(3) = tmp2
                                End If
                            End If
                        Next


                        Dim tmpPSforNext() As Double = Nothing
                        Dim tmpPSforLast() As Double = Nothing
                        If Not unionObj.data Is Nothing Then

                            If unionObj.data.Count = 0 Then Exit Sub
                            For i = 1 To unionObj.data.Count
                                If TypeOf unionObj.data(i) Is PolyLineBlock Then
                                    Dim tmpPoly As PolyLineBlock = CType(unionObj.data(i), PolyLineBlock)
                                    Dim pts3d() As Double = Nothing
                                    Dim PSnexttmp() As PointDouble = Nothing
                                    Dim outerPt As PointDouble
                                    Dim innerPt As PointDouble
                                    ' Each profile line endpoint is placed on the begin edge
                                    ' (outerPt) and on the end edge (innerPt). GetArcPS then gives
                                    ' points on an arc about center between those two positions,
                                    ' and a False result stops the build.
                                    GetPoint(arcPSnext(0), arcPSnext(2), tmpPoly.ps(0), outerPt, leftx)
                                    GetPoint(arcPSnext(1), arcPSnext(3), tmpPoly.ps(0), innerPt, leftx)
                                    If Not GetArcPS(outerPt, innerPt, center, PSnexttmp) Then Exit Sub
                                    If PSnexttmp Is Nothing Then Exit Sub
                                    If PSnexttmp.Length = 0 Then Exit Sub
                                    ' The height keeps the profile top at floorHeight + Height.
                                    ' For example, maxy 600, y 0, Height 3000 and floorHeight 0
                                    ' give 2400.
                                    Dim bgHeight As Double = floorHeight + Height - (maxy - tmpPoly.ps(0).Y)
                                    For k As Integer = 0 To PSnexttmp.Length - 1
                                        Add3DPoint(PSnexttmp(k), bgHeight, pts3d)
                                    Next
                                    GetPoint(arcPSnext(0), arcPSnext(2), tmpPoly.ps(1), outerPt, leftx)
                                    GetPoint(arcPSnext(1), arcPSnext(3), tmpPoly.ps(1), innerPt, leftx)
                                    If Not GetArcPS(outerPt, innerPt, center, PSnexttmp) Then Exit Sub
                                    If PSnexttmp Is Nothing Then Exit Sub
                                    If PSnexttmp.Length = 0 Then Exit Sub
                                    bgHeight = floorHeight + Height - (maxy - tmpPoly.ps(1).Y)
                                    ' The second endpoint's arc is added in reverse, so the band
                                    ' closes back to its start.
                                    For k As Integer = PSnexttmp.Length - 1 To 0 Step -1
                                        Add3DPoint(PSnexttmp(k), bgHeight, pts3d)
                                    Next
                                    If pts3d Is Nothing Then Exit Sub
                                    If pts3d.Length = 0 Then Exit Sub
                                    Cad3D.AddNormalPolygon(pts3d, False)
                                    ' tmpPSforNext collects the cap outline on the begin edge, and
                                    ' tmpPSforLast collects it on the end edge.
                                    Get3DPoint(arcPSnext(0), arcPSnext(2), tmpPoly.ps(0), leftx, maxy, Height, tmpPSforNext)
                                    Get3DPoint(arcPSnext(0), arcPSnext(2), tmpPoly.ps(1), leftx, maxy, Height, tmpPSforNext)
                                    Get3DPoint(arcPSnext(1), arcPSnext(3), tmpPoly.ps(0), leftx, maxy, Height, tmpPSforLast)
                                    Get3DPoint(arcPSnext(1), arcPSnext(3), tmpPoly.ps(1), leftx, maxy, Height, tmpPSforLast)
                                Else
                                    Dim arcPS() As PointDouble = Nothing
                                    Dim pts3d() As Double = Nothing
                                    Dim begArcPS() As PointDouble = Nothing
                                    Dim endArcPS() As PointDouble = Nothing
                                    Dim begPt As PointDouble
                                    Dim endPt As PointDouble
                                    Dim outerPt As PointDouble
                                    Dim innerPt As PointDouble
                                    Dim lastPt As PointDouble
                                    ' For a profile arc, the face is built in four parts: the arc
                                    ' on the begin edge, a sweep along the beam at one arc end,
                                    ' the arc reversed on the end edge, and the sweep at the other
                                    ' arc end.
                                    CType(unionObj.data(i), ArcBlock).GetBegEndPoint(begPt, endPt)
                                    GetPoint(arcPSnext(0), arcPSnext(2), begPt, outerPt, leftx)
                                    GetPoint(arcPSnext(1), arcPSnext(3), begPt, innerPt, leftx)
                                    If Not GetArcPS(outerPt, innerPt, center, begArcPS) Then Exit Sub
                                    If begArcPS Is Nothing Then Exit Sub
                                    If begArcPS.Length = 0 Then Exit Sub
                                    ' begHeight and endHeight use the same top-aligned height
                                    ' formula as bgHeight, applied to the profile arc's begin and
                                    ' end points.
                                    Dim begHeight As Double = floorHeight + Height - (maxy - begPt.Y)
                                    GetPoint(arcPSnext(0), arcPSnext(2), endPt, outerPt, leftx)
                                    GetPoint(arcPSnext(1), arcPSnext(3), endPt, innerPt, leftx)
                                    If Not GetArcPS(outerPt, innerPt, center, endArcPS) Then Exit Sub
                                    If endArcPS Is Nothing Then Exit Sub
                                    If endArcPS.Length = 0 Then Exit Sub
                                    Dim endHeight As Double = floorHeight + Height - (maxy - endPt.Y)
                                    GetArcPS(CType(unionObj.data(i), ArcBlock), arcPS)
                                    If arcPS Is Nothing Then Continue For
                                    If arcPS.Length = 0 Then Continue For

                                    For tm As Integer = 0 To arcPS.Length - 1
                                        Get3DPoint(arcPSnext(0), arcPSnext(2), arcPS(tm), leftx, maxy, Height, pts3d)
                                        Get3DPoint(arcPSnext(0), arcPSnext(2), arcPS(tm), leftx, maxy, Height, tmpPSforNext)
                                        Get3DPoint(arcPSnext(1), arcPSnext(3), arcPS(tm), leftx, maxy, Height, tmpPSforLast)
                                    Next
                                    ' lastPt is the last arc sample placed on the begin edge. The
                                    ' branches below look for the sweep that starts at lastPt and
                                    ' run it away from that point, then run the other sweep back
                                    ' toward the first sample.
                                    GetPoint(arcPSnext(0), arcPSnext(2), arcPS(arcPS.Length - 1), lastPt, leftx)
                                    ' The sweep matches lastPt at its first point, so it is added
                                    ' forward; the begin-point sweep is added reversed at the
                                    ' close.
                                    If ComponentMath.IsSamePoint(lastPt, endArcPS(0)) Then
                                        For k As Integer = 0 To endArcPS.Length - 1
                                            Add3DPoint(endArcPS(k), endHeight, pts3d)
                                        Next
                                        For j As Integer = arcPS.Length - 1 To 0 Step -1
                                            Get3DPoint(arcPSnext(1), arcPSnext(3), arcPS(j), leftx, maxy, Height, pts3d)
                                        Next
                                        If pts3d Is Nothing Then Exit Sub
                                        If pts3d.Length = 0 Then Exit Sub
                                        For k As Integer = begArcPS.Length - 1 To 0 Step -1
                                            Add3DPoint(begArcPS(k), begHeight, pts3d)
                                        Next
                                    ElseIf ComponentMath.IsSamePoint(lastPt, endArcPS(endArcPS.Length - 1)) Then
                                        For k As Integer = endArcPS.Length - 1 To 0 Step -1
                                            Add3DPoint(endArcPS(k), endHeight, pts3d)
                                        Next
                                        For j As Integer = arcPS.Length - 1 To 0 Step -1
                                            Get3DPoint(arcPSnext(1), arcPSnext(3), arcPS(j), leftx, maxy, Height, pts3d)
                                        Next
                                        If pts3d Is Nothing Then Exit Sub
                                        If pts3d.Length = 0 Then Exit Sub
                                        For k As Integer = 0 To begArcPS.Length - 1
                                            Add3DPoint(begArcPS(k), begHeight, pts3d)
                                        Next
                                    ElseIf ComponentMath.IsSamePoint(lastPt, begArcPS(begArcPS.Length - 1)) Then
                                        For k As Integer = begArcPS.Length - 1 To 0 Step -1
                                            Add3DPoint(begArcPS(k), begHeight, pts3d)
                                        Next
                                        For j As Integer = arcPS.Length - 1 To 0 Step -1
                                            Get3DPoint(arcPSnext(1), arcPSnext(3), arcPS(j), leftx, maxy, Height, pts3d)
                                        Next
                                        If pts3d Is Nothing Then Exit Sub
                                        If pts3d.Length = 0 Then Exit Sub
                                        For k As Integer = 0 To endArcPS.Length - 1
                                            Add3DPoint(endArcPS(k), endHeight, pts3d)
                                        Next
                                    ElseIf ComponentMath.IsSamePoint(lastPt, begArcPS(0)) Then
                                        For k As Integer = 0 To begArcPS.Length - 1
                                            Add3DPoint(begArcPS(k), begHeight, pts3d)
                                        Next
                                        For j As Integer = arcPS.Length - 1 To 0 Step -1
                                            Get3DPoint(arcPSnext(1), arcPSnext(3), arcPS(j), leftx, maxy, Height, pts3d)
                                        Next
                                        If pts3d Is Nothing Then Exit Sub
                                        If pts3d.Length = 0 Then Exit Sub
                                        For k As Integer = endArcPS.Length - 1 To 0 Step -1
                                            Add3DPoint(endArcPS(k), endHeight, pts3d)
                                        Next
                                    End If
                                    Cad3D.AddNormalPolygon(pts3d, False)
                                End If
                            Next
                            ' As in the straight case, the two end caps are emitted once, after
                            ' every segment has added its outline points.
                            If tmpPSforNext Is Nothing Then Exit Sub
                            If tmpPSforNext.Length = 0 Then Exit Sub
                            If tmpPSforLast Is Nothing Then Exit Sub
                            If tmpPSforLast.Length = 0 Then Exit Sub
                            Cad3D.AddNormalPolygon(tmpPSforNext, False)
                            Cad3D.AddNormalPolygon(tmpPSforLast, False)
                        End If
                    End If
                End If
        End Select
    End Sub

    '''取构件类型的高和宽
    Public Function GetGirderWly(ByVal type As Integer) As Integer
        Dim width As Integer = MemoryProperDataClass.GetGirderWidthBytype(type)
    End Function

    ''取构件的高和宽
    Public Sub GetGirderWH(ByVal type As Integer, ByRef Width As Integer, ByRef Height As Integer)
        ''先取宽
        Dim mMapInfoArr() As Integer = Nothing
        ' The section size comes from the map info of the type's pub id, with element 0 as width
        ' and element 1 as height. With fewer than two values a message box is shown, and the
        ' caller's Width and Height are left as they were, so GirderHeight in AddData stays 0.0.
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(type), mMapInfoArr)
        If mMapInfoArr Is Nothing OrElse mMapInfoArr.Length < 2 Then
            MsgBox("得不到梁的高度！")
            Exit Sub
        End If
        Width = mMapInfoArr(0)
        Height = mMapInfoArr(1)

    End Sub

    ''取构件自定义的剪力墙和梁或现浇板的截面形状坐标
    Private Function getptVaule(ByVal Graphytype As Integer, ByRef col As Collection,
                                ByRef ds1 As DataSet, ByRef leftx As Double,
                                ByRef lefty As Double, ByRef rightx As Double,
                                ByRef rightY As Double, ByRef maxY As Double,
                                ByRef minY As Double, ByRef unionObj As UnionBlock) As Boolean

        ' The first query loads the type's parameter table (id, value). The second query reads the
        ' profile segments, whose coordinate columns hold parameter ids rather than numbers.
        Dim sqlstr As String = "select id,value from pub_cpt_graphy_param where pid=? "

        '获取构件的参数值()
        '1	跨度
        '2	截面A
        '3	截面B

        ''取构建图形默认的长宽配筋等信息
        Dim Graphy_TypeDS As DataSet
        Graphy_TypeDS = Nothing
        ' The shared g_db parameter list is cleared so that only this pid is bound to the "?".
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Graphytype, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlstr, Graphy_TypeDS, "构件图形默认参数") Then Return False
        ' A type with no default parameter rows yields False, and AddData draws nothing for it.
        If Graphy_TypeDS.Tables(0).Rows.Count = 0 Then Return False

        col.Clear()

        For Each Graphy_Type In Graphy_TypeDS.Tables(0).Rows
            ' Values are keyed by the id as a string, which is the form getValue looks up; a
            ' repeated id makes Collection.Add raise an error.
            col.Add(Graphy_Type(1), CStr(Graphy_Type(0)))
        Next
        Graphy_TypeDS.Dispose()
        Graphy_TypeDS = Nothing


        '读取自定义图形的点信息
        sqlstr = "select isLine,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=? "

        ds1 = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Graphytype, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlstr, ds1, "构件自定已图形参数！") Then Return False
        ' A type with no profile segments also returns False.
        If ds1.Tables(0).Rows.Count = 0 Then Return False
        Dim mLineObj As PolyLineBlock = Nothing
        Dim mArcObj As ArcBlock = Nothing

        Dim pt0 As PointDouble
        Dim pt1 As PointDouble
        Dim x1 As Double
        Dim x2 As Double
        Dim y1 As Double
        Dim y2 As Double
        Dim pt2 As PointDouble
        For i = 0 To ds1.Tables(0).Rows.Count - 1
            ' Each coordinate is resolved through getValue, and an id missing from col aborts the
            ' whole profile.
            If Not getValue(col, CInt(ds1.Tables(0).Rows(i)("x1")), x1) Then Return False
            If Not getValue(col, CInt(ds1.Tables(0).Rows(i)("y1")), y1) Then Return False
            pt0 = New PointDouble(x1, y1)
            ' The first point seeds every extent. After that, leftx/lefty and rightx/rightY follow
            ' the extreme x values, and maxY/minY follow y, across all points read.
            If i = 0 Then
                leftx = x1
                lefty = y1
                rightx = x1
                rightY = y1
                maxY = y1
                minY = y1
            Else
                If x1 > rightx Then
                    rightx = x1
                    rightY = y1
                ElseIf x1 < leftx Then
                    leftx = x1
                    lefty = y1
                End If
                If y1 > maxY Then
                    maxY = y1
                ElseIf y1 < minY Then
                    minY = y1
                End If

            End If

            If Not getValue(col, CInt(ds1.Tables(0).Rows(i)("x2")), x2) Then Return False
            If Not getValue(col, CInt(ds1.Tables(0).Rows(i)("y2")), y2) Then Return False
            pt1 = New PointDouble(x2, y2)
            If x2 > rightx Then
                rightx = x2
                rightY = y2
            ElseIf x2 < leftx Then
                leftx = x2
                lefty = y2
            End If
            If y2 > maxY Then
                maxY = y2
            ElseIf y2 < minY Then
                minY = y2
            End If


            ' An isline value of 0 marks an arc, which has a third point (x3, y3) that also counts
            ' toward the extents.
            If ds1.Tables(0).Rows(i)("isline") = 0 Then


                If Not getValue(col, CInt(ds1.Tables(0).Rows(i)("x3")), x1) Then Return False
                If Not getValue(col, CInt(ds1.Tables(0).Rows(i)("y3")), y1) Then Return False
                pt2 = New PointDouble(x1, y1)
                If x1 > rightx Then
                    rightx = x1
                    rightY = y1
                ElseIf x1 < leftx Then
                    leftx = x1
                    lefty = y1
                End If
                If y1 > maxY Then
                    maxY = y1
                ElseIf y1 < minY Then
                    minY = y1
                End If
            End If

            If ds1.Tables(0).Rows(i)("isline") = 0 Then

                Dim center As PointDouble
                Dim r As Double
                ' The arc is the circle through pt0, pt1 and pt2, running from pt0 to pt2, with
                ' angles taken by GetLineAngle against the centre.
                ComponentMath.EnsureCircle(pt0, pt1, pt2, center, r)
                Dim startAng As Double = ComponentMath.GetLineAngle(pt0, center)
                Dim endAng As Double = ComponentMath.GetLineAngle(pt2, center)
                Dim startAng1 As Double
                Dim endAng1 As Double
                If startAng < endAng Then
                    startAng1 = startAng
                    endAng1 = endAng
                Else
                    startAng1 = startAng
                    endAng1 = endAng
                End If

                mArcObj = ArcObj(center, r, startAng1, endAng1)
                unionObj.Data.Add(mArcObj)
            Else
                mLineObj = LineObj(pt0, pt1)
                unionObj.Data.Add(mLineObj)
            End If
        Next

        ds1.Dispose()
        ds1 = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Resolves a signed parameter id to a number. An id of 0 gives 0 without a lookup, and a
    ''' negative id negates the stored value; for example, −3 with col("3") = 250 gives −250. An id
    ''' that is not in col returns False.
    ''' </summary>
    Private Function getValue(ByVal col As Collection, ByVal id As Integer, ByRef value As Double) As Boolean

        Dim tstid As String = CStr(Math.Abs(id))
        If Math.Abs(id) = 0 Then
            value = 0
            Return True
        End If
        If Not col.Contains(tstid) Then Return False
        value = col(tstid)
        If id < 0 Then value = -value
        Return True
    End Function

    ''' <summary>
    ''' Places a profile point in 3D. It steps from linept1 along the direction GetLineAngle gives
    ''' for (linept2, linept1), by ps.X − leftx, so the profile's leftmost x lands on linept1. For
    ''' example, leftx −100 and ps.X 200 give a step of 300.
    ''' </summary>
    Private Sub Get3DPoint(ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal ps As PointDouble, ByVal leftx As Double, ByVal maxy As Double, ByVal wHeight1 As Double, ByRef pts() As Double)
        Dim angle As Double = ComponentMath.GetLineAngle(linept2, linept1)
        ' The first call allocates three slots and each later call adds three, so pts.Length is
        ' always a multiple of 3.
        If pts Is Nothing OrElse pts.Length = 0 Then
            ReDim pts(2)
        Else
            ReDim Preserve pts(pts.Length + 2)
        End If
        pts(pts.Length - 3) = ComponentMath.GetExtendPt(linept1, angle, ps.X - leftx).X
        ' The height is the middle value of the triplet, and the plan y goes last.
        pts(pts.Length - 2) = (floorHeight + wHeight1) - (maxy - ps.Y)
        pts(pts.Length - 1) = ComponentMath.GetExtendPt(linept1, angle, ps.X - leftx).Y
    End Sub
    ''' <summary>
    ''' Gives the same plan position as Get3DPoint with no height; ps.Y is not used.
    ''' </summary>
    Private Sub GetPoint(ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal ps As PointDouble, ByRef pt As PointDouble, ByVal leftx As Double)
        Dim angle As Double = ComponentMath.GetLineAngle(linept2, linept1)
        pt.X = ComponentMath.GetExtendPt(linept1, angle, ps.X - leftx).X
        pt.Y = ComponentMath.GetExtendPt(linept1, angle, ps.X - leftx).Y
    End Sub
    ''' <summary>
    ''' Appends a plan point that is already placed, with an explicit height, as an x, height, y
    ''' triplet.
    ''' </summary>
    Private Sub Add3DPoint(ByVal pt As PointDouble, ByVal bg As Double, ByRef pts() As Double)
        If pts Is Nothing OrElse pts.Length = 0 Then
            ReDim pts(2)
        Else
            ReDim Preserve pts(pts.Length + 2)
        End If
        pts(pts.Length - 3) = pt.X
        pts(pts.Length - 2) = bg
        pts(pts.Length - 1) = pt.Y
    End Sub
    ''' <summary>
    ''' Reports which side of the line pt1-pt2 the point pt lies on: +1, −1, or 0 when it is close
    ''' to the line.
    ''' </summary>
    Private Function GetDirection(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt As PointDouble) As Integer
        Dim dis As Double = 0.05
        ' A near-vertical line (dx under 0.05) is judged by x instead. An x within 0.05 gives 0, a
        ' greater x gives −1, and a smaller x gives +1.
        If Math.Abs(pt1.X - pt2.X) < dis Then
            If Math.Abs(pt.X - pt1.X) < dis Then
                Return 0
            ElseIf pt.X > pt1.X Then
                Return -1
            Else
                Return +1
            End If
        End If

        ' Otherwise the test uses the vertical gap between pt and the line at pt.X, with a
        ' tolerance of 3. For example, pt1 (0,0), pt2 (10,0) and pt (5,5) give a gap of 5, so the
        ' result is +1.
        If Math.Abs(pt.Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (pt.X - pt1.X)) > 3 Then
            If pt.Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (pt.X - pt1.X) > 0 Then
                Return +1
            Else
                Return -1
            End If
        Else
            Return 0
        End If
    End Function

End Class
