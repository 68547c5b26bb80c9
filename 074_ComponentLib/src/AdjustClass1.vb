' Collects the wall pieces involved in an adjustment, both straight segments and arcs, in parallel
' arrays: a middle line plus inner and outer offset copies. It then decides which endpoints
' survive when an adjusting line crosses those pieces. New pieces are added by CalNewLineInfo or
' CalNewArcInfo with fid -1, and pieces already in the drawing are added by GetOldLineInfoByfid or
' GetOldArcInfoByfid. A piece cut at a crossing is split in two by SaveOldLineInfo or
' SaveOldArcInfo. SaveCrossPSAndFid groups the fids met at each crossing point, and
' IsNeedNewLineMediPs reads those groups back. The IsNeed functions return 3 to keep both ends, 1
' for the start only, 2 for the end only and 0 for neither.
Imports CadLib
Imports System.Collections


Partial Public Class AdjustClass1
	Inherits BaseComponet


       ''' <summary>
       ''' The IsNeedOldMediPs functions use rPS(0) and rPS(1) as the two ends of the adjusting
       ''' line, so both points must be set before those functions are called.
       ''' </summary>
       Public rPS() As PointDouble
       ''' <summary>
       ''' MediPs, InnerPs and OuterPs use two slots per segment: segment k sits at 2k (start) and
       ''' 2k+1 (end). The three arrays grow together, so one index addresses the middle line and
       ''' both of its offset copies.
       ''' </summary>
       Public MediPs() As PointDouble
       Public InnerPs() As PointDouble
       Public OuterPs() As PointDouble
       ''' <summary>
       ''' SelectTypes and SelectFids hold one entry per segment, so the segment starting at point
       ''' slot i is entry i/2. A fid of -1 marks a segment made by CalNewLineInfo rather than read
       ''' from the drawing.
       ''' </summary>
       Public SelectTypes() As Integer
       Public SelectFids() As Integer


       ''' <summary>
       ''' One entry per arc, kept parallel across the middle, inner and outer arrays and
       ''' ArcSelectFids/ArcSelectTypes. EndAngle can exceed 360 when an arc runs past zero degrees,
       ''' and SaveOldArcInfo handles that case.
       ''' </summary>
       Public MidArcs() As ArcShape
       Public IntArcs() As ArcShape
       Public OutArcs() As ArcShape
       Public ArcSelectFids() As Integer '保存竖剪的中间对象（所剪断弧线的对象）信息
       Public ArcSelectTypes() As Integer
       Public rArcs As ArcShape

       ''' <summary>
       ''' CrossFid(k) is a 1-based VB Collection of the fids met at CrossPS(k). SaveCrossPSAndFid
       ''' grows both together so their lengths match.
       ''' </summary>
       Public CrossPS As ArrayList = New ArrayList
       Public CrossFid() As Collection
       ''' <summary>
       ''' This is the type recorded for segments added by CalNewLineInfo. CalNewArcInfo takes its
       ''' own type parameter, which hides this field.
       ''' </summary>
       Public type As Integer = 0
       Public Sub CalNewLineInfo(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal WallPly As Integer)
           ' The first call sizes the point arrays to 2 and the per-segment arrays to 1. Later
           ' calls add two point slots and one record slot, which keeps MediPs.Length at twice
           ' SelectFids.Length.
           If MediPs Is Nothing Then
               ReDim MediPs(1)
               ReDim InnerPs(1)
               ReDim OuterPs(1)
               ReDim SelectFids(0)
               ReDim SelectTypes(0)
           Else
               ReDim Preserve MediPs(MediPs.Length + 1)
               ReDim Preserve InnerPs(InnerPs.Length + 1)
               ReDim Preserve OuterPs(OuterPs.Length + 1)
               ReDim Preserve SelectFids(SelectFids.Length)
               ReDim Preserve SelectTypes(SelectTypes.Length)
           End If
           SelectFids(SelectFids.Length - 1) = -1
           SelectTypes(SelectTypes.Length - 1) = type
           MediPs(MediPs.Length - 2) = pt1
           MediPs(MediPs.Length - 1) = pt2
           InnerPs(InnerPs.Length - 2) = pt1
           InnerPs(InnerPs.Length - 1) = pt2
           ' The inner and outer copies both start as pt1-pt2. They are then shifted by
           ' MoveByCross with WallPly and with its negation, so the two copies move in opposite
           ' directions.
           Func.ComponentMath.MoveByCross(InnerPs(InnerPs.Length - 2), InnerPs(InnerPs.Length - 1), WallPly)
           OuterPs(OuterPs.Length - 2) = pt1
           OuterPs(OuterPs.Length - 1) = pt2
           Func.ComponentMath.MoveByCross(OuterPs(OuterPs.Length - 2), OuterPs(OuterPs.Length - 1), 0 - WallPly)
       End Sub


       Public Sub CalNewArcInfo(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal WallPly As Integer, ByVal type As Integer)
           If MidArcs Is Nothing Then
               ReDim MidArcs(0)
               ReDim IntArcs(0)
               ReDim OutArcs(0)
               ReDim ArcSelectFids(0)
               ReDim ArcSelectTypes(0)
           Else
               ReDim Preserve MidArcs(MidArcs.Length)
               ReDim Preserve IntArcs(IntArcs.Length)
               ReDim Preserve OutArcs(OutArcs.Length)
               ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
               ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
           End If
           ArcSelectFids(ArcSelectFids.Length - 1) = -1
           ArcSelectTypes(ArcSelectTypes.Length - 1) = type
           ' Array elements are filled field by field in place, right after the slot is added.
           MidArcs(MidArcs.Length - 1).OriginPt = OriginPt
           MidArcs(MidArcs.Length - 1).Radius = Radius
           MidArcs(MidArcs.Length - 1).StartAngle = StartAngle
           MidArcs(MidArcs.Length - 1).EndAngle = EndAngle

           IntArcs(IntArcs.Length - 1).OriginPt = OriginPt
           ' Inner and outer arcs share the centre and angles and differ only in radius. For
           ' example, Radius 100 with WallPly 12 gives 88 and 112.
           IntArcs(IntArcs.Length - 1).Radius = Radius - WallPly
           IntArcs(IntArcs.Length - 1).StartAngle = StartAngle
           IntArcs(IntArcs.Length - 1).EndAngle = EndAngle

           OutArcs(OutArcs.Length - 1).OriginPt = OriginPt
           OutArcs(OutArcs.Length - 1).Radius = Radius + WallPly
           OutArcs(OutArcs.Length - 1).StartAngle = StartAngle
           OutArcs(OutArcs.Length - 1).EndAngle = EndAngle
       End Sub


       '保存穿过多边形中心
       Public Sub SaveCrossPSAndFid(ByVal CrossPt As PointDouble, ByVal Fid As Integer)
           ' IndexOf compares by Equals. A point recorded earlier therefore reuses its Collection,
           ' and only points that compare equal are merged.
           Dim index As Integer = CrossPS.IndexOf(CrossPt)
           If index = -1 Then
               ' ArrayList.Add returns the new index, CrossPS.Count-1. Growing CrossFid to that
               ' upper bound keeps it aligned with CrossPS.
               index = CrossPS.Add(CrossPt)
               ReDim Preserve CrossFid(index)
               CrossFid(index) = New Collection
           End If
           ' A fid already held for this point is added again, because a Collection does not
           ' reject repeats.
           CrossFid(index).Add(Fid)
       End Sub

       Public Sub GetOldArcInfoByfid(ByVal fid As Integer)
           Dim TempGraphy As New GraphyRec
           ' The record type is read from layer fno only and stored for all three copies.
           CadObj.GetRecByfid(fno, fid, TempGraphy)
           If MidArcs Is Nothing Then
               ReDim MidArcs(0)
               ReDim IntArcs(0)
               ReDim OutArcs(0)
               ReDim ArcSelectFids(0)
               ReDim ArcSelectTypes(0)
           Else
               ReDim Preserve MidArcs(MidArcs.Length)
               ReDim Preserve IntArcs(IntArcs.Length)
               ReDim Preserve OutArcs(OutArcs.Length)
               ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
               ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
           End If
           ' The slot is added and the fid stored even if the reads below fail. In that case the
           ' arc fields keep their default values.
           ArcSelectFids(ArcSelectFids.Length - 1) = fid
           ArcSelectTypes(ArcSelectTypes.Length - 1) = TempGraphy.type
           Dim Temparc As New ArcBlock
           If CadObj.GetObjValue(Temparc, fno, fid) Then
               ' The centre is the bounding-box midpoint and the radius is half its width. The
               ' angles are swapped and subtracted from 360: StartAng 30 and EndAng 90 become
               ' StartAngle 270 and EndAngle 330.
               MidArcs(MidArcs.Length - 1).OriginPt.X = (CType(Temparc, GraphicsBlock).DblMbr.XMax + CType(Temparc, GraphicsBlock).DblMbr.XMin) / 2
               MidArcs(MidArcs.Length - 1).OriginPt.Y = (CType(Temparc, GraphicsBlock).DblMbr.YMax + CType(Temparc, GraphicsBlock).DblMbr.YMin) / 2
               MidArcs(MidArcs.Length - 1).Radius = (CType(Temparc, GraphicsBlock).DblMbr.XMax - CType(Temparc, GraphicsBlock).DblMbr.XMin) / 2
               MidArcs(MidArcs.Length - 1).StartAngle = 360 - Temparc.EndAng
               MidArcs(MidArcs.Length - 1).EndAngle = 360 - Temparc.StartAng
           End If
           ' The inner and outer arcs are read with the same fid from fno1 and fno2, into IntArcs
           ' and OutArcs.
           If CadObj.GetObjValue(Temparc, fno1, fid) Then
               IntArcs(IntArcs.Length - 1).OriginPt.X = (CType(Temparc, GraphicsBlock).DblMbr.XMax + CType(Temparc, GraphicsBlock).DblMbr.XMin) / 2
               IntArcs(IntArcs.Length - 1).OriginPt.Y = (CType(Temparc, GraphicsBlock).DblMbr.YMax + CType(Temparc, GraphicsBlock).DblMbr.YMin) / 2
               IntArcs(IntArcs.Length - 1).Radius = (CType(Temparc, GraphicsBlock).DblMbr.XMax - CType(Temparc, GraphicsBlock).DblMbr.XMin) / 2
               IntArcs(IntArcs.Length - 1).StartAngle = 360 - Temparc.EndAng
               IntArcs(IntArcs.Length - 1).EndAngle = 360 - Temparc.StartAng
           End If

           If CadObj.GetObjValue(Temparc, fno2, fid) Then
               OutArcs(OutArcs.Length - 1).OriginPt.X = (CType(Temparc, GraphicsBlock).DblMbr.XMax + CType(Temparc, GraphicsBlock).DblMbr.XMin) / 2
               OutArcs(OutArcs.Length - 1).OriginPt.Y = (CType(Temparc, GraphicsBlock).DblMbr.YMax + CType(Temparc, GraphicsBlock).DblMbr.YMin) / 2
               OutArcs(OutArcs.Length - 1).Radius = (CType(Temparc, GraphicsBlock).DblMbr.XMax - CType(Temparc, GraphicsBlock).DblMbr.XMin) / 2
               OutArcs(OutArcs.Length - 1).StartAngle = 360 - Temparc.EndAng
               OutArcs(OutArcs.Length - 1).EndAngle = 360 - Temparc.StartAng
           End If
       End Sub

       Public Sub GetOldLineInfoByfid(ByVal fid As Integer)
           Dim TempGraphy As New GraphyRec
           CadObj.GetRecByfid(fno, fid, TempGraphy)
           If MediPs Is Nothing Then
               ReDim MediPs(1)
               ReDim InnerPs(1)
               ReDim OuterPs(1)
               ReDim SelectFids(0)
               ReDim SelectTypes(0)
           Else
               ReDim Preserve MediPs(MediPs.Length + 1)
               ReDim Preserve InnerPs(InnerPs.Length + 1)
               ReDim Preserve OuterPs(OuterPs.Length + 1)
               ReDim Preserve SelectFids(SelectFids.Length)
               ReDim Preserve SelectTypes(SelectTypes.Length)
           End If
           SelectFids(SelectFids.Length - 1) = fid
           SelectTypes(SelectTypes.Length - 1) = TempGraphy.type
           Dim TempLine As New PolyLineBlock
           If CadObj.GetObjValue(TempLine, fno, fid) Then '得到对象的内中外三种情况
               ' Only the first two vertices are taken, so each object is treated as a single
               ' segment.
               MediPs(MediPs.Length - 2) = TempLine.ps(0)
               MediPs(MediPs.Length - 1) = TempLine.ps(1)
           End If
           If CadObj.GetObjValue(TempLine, fno1, fid) Then '得到对象的内中外三种情况
               InnerPs(InnerPs.Length - 2) = TempLine.ps(0)
               InnerPs(InnerPs.Length - 1) = TempLine.ps(1)
           End If
           If CadObj.GetObjValue(TempLine, fno2, fid) Then '得到对象的内中外三种情况
               OuterPs(OuterPs.Length - 2) = TempLine.ps(0)
               OuterPs(OuterPs.Length - 1) = TempLine.ps(1)
           End If
       End Sub

       '对更改的直线保存信息
       Public Sub SaveOldLineInfo(ByVal index As Integer, ByVal Crosspt As PointDouble)
           ' The index must be the even start slot of an existing segment, and the arrays must
           ' already be filled.
           ReDim Preserve SelectFids(SelectFids.Length)
           ReDim Preserve SelectTypes(SelectTypes.Length)
           ReDim Preserve MediPs(MediPs.Length + 1)
           ReDim Preserve InnerPs(InnerPs.Length + 1)
           ReDim Preserve OuterPs(OuterPs.Length + 1)
           ' index / 2 is a floating division converted to Integer; it is exact for the even index
           ' this method expects.
           SelectFids(SelectFids.Length - 1) = SelectFids(index / 2)
           SelectTypes(SelectTypes.Length - 1) = SelectTypes(index / 2)
           ' The old end is copied before it is overwritten on the next lines. For example,
           ' (0,0)-(10,0) at index 0 cut at (4,0) becomes (0,0)-(4,0), and the appended segment
           ' runs (10,0)-(4,0).
           MediPs(MediPs.Length - 2) = MediPs(index + 1)
           MediPs(MediPs.Length - 1) = Crosspt
           MediPs(index + 1) = Crosspt
           ' The offset copies are not cut. The appended pair is the whole original inner or outer
           ' edge in reverse order, and the original entries stay unchanged.
           InnerPs(InnerPs.Length - 2) = InnerPs(index + 1)
           InnerPs(InnerPs.Length - 1) = InnerPs(index)
           OuterPs(OuterPs.Length - 2) = OuterPs(index + 1)
           OuterPs(OuterPs.Length - 1) = OuterPs(index)
       End Sub

       '对更改的圆弧保存信息
       Public Sub SaveOldArcInfo(ByVal index As Integer, ByVal Crosspt As PointDouble)
           ' Here the index addresses the arc arrays directly, one entry per arc.
           ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
           ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
           ReDim Preserve MidArcs(MidArcs.Length)
           ReDim Preserve IntArcs(IntArcs.Length)
           ReDim Preserve OutArcs(OutArcs.Length)
           ArcSelectFids(ArcSelectFids.Length - 1) = ArcSelectFids(index)
           ArcSelectTypes(ArcSelectTypes.Length - 1) = ArcSelectTypes(index)
           MidArcs(MidArcs.Length - 1).OriginPt = MidArcs(index).OriginPt
           MidArcs(MidArcs.Length - 1).Radius = MidArcs(index).Radius
           ' Angle is the direction of the crossing point as seen from the arc centre.
           Dim Angle As Double = Func.ComponentMath.GetLineAngle(Crosspt, MidArcs(index).OriginPt)
           ' For an arc running past 360, for example 300 to 400, a crossing at 20 is lifted to
           ' 380 so it falls between the start and end angles.
           If MidArcs(index).EndAngle > 360 Then
               If Angle < MidArcs(index).StartAngle Then
                   Angle += 360
               End If
           End If
           ' The original arc keeps Start..Angle and the new arc covers Angle..old End. The old
           ' EndAngle is read before the next line overwrites it.
           MidArcs(MidArcs.Length - 1).StartAngle = Angle
           MidArcs(MidArcs.Length - 1).EndAngle = MidArcs(index).EndAngle
           MidArcs(index).EndAngle = Angle
           ' The inner and outer arcs are split at the same angle as the middle arc.
           IntArcs(IntArcs.Length - 1).OriginPt = IntArcs(index).OriginPt
           IntArcs(IntArcs.Length - 1).Radius = IntArcs(index).Radius
           IntArcs(IntArcs.Length - 1).StartAngle = Angle
           IntArcs(IntArcs.Length - 1).EndAngle = IntArcs(index).EndAngle
           IntArcs(index).EndAngle = Angle

           OutArcs(OutArcs.Length - 1).OriginPt = OutArcs(index).OriginPt
           OutArcs(OutArcs.Length - 1).Radius = OutArcs(index).Radius
           OutArcs(OutArcs.Length - 1).StartAngle = Angle
           OutArcs(OutArcs.Length - 1).EndAngle = OutArcs(index).EndAngle
           OutArcs(index).EndAngle = Angle
       End Sub

       '判断是否需要有原直线的点参与（直线在范围内）
       Public Function IsNeedOldMediPsInRect(ByVal i As Integer, ByVal CrossPt As PointDouble, ByVal OldWallPly As Integer, ByVal CurWallPly As Integer) As Integer
           ' Here i is the start slot of the segment in MediPs, so i+1 is its end.
           Dim IsNeedMediPS As Boolean = True '判断是否保存中线头尾，FALSE表示不保存
           Dim IsNeedMediPE As Boolean = True
           ' When one endpoint lies on the crossing, only that endpoint is dropped. The other
           ' endpoint is kept without the rectangle test.
           If Func.ComponentMath.IsSamePoint(MediPs(i), CrossPt) Then
               IsNeedMediPS = False
           ElseIf Func.ComponentMath.IsSamePoint(MediPs(i + 1), CrossPt) Then
               IsNeedMediPE = False
           Else

               Dim IntPS() As PointDouble = Nothing
               Dim OutPS() As PointDouble = Nothing
               ' The wall rectangle around the rPS line is built with CurWallPly. An endpoint
               ' lying inside that wall is dropped.
               GetIntOutLine(IntPS, OutPS, rPS(0), rPS(1), CurWallPly)
               If Not Func.ComponentMath.IsVisibeInRect(IntPS(0), IntPS(1), OutPS(0), OutPS(1), MediPs(i)) Then
                   IsNeedMediPS = True
               Else
                   IsNeedMediPS = False
               End If
               If Not Func.ComponentMath.IsVisibeInRect(IntPS(0), IntPS(1), OutPS(0), OutPS(1), MediPs(i + 1)) Then
                   IsNeedMediPE = True
               Else
                   IsNeedMediPE = False
               End If
           End If
           ' Both flags give 3, the end only gives 2, the start only gives 1 and neither gives 0.
           If IsNeedMediPS Then
               If IsNeedMediPE Then
                   Return 3
               End If
           End If
           If IsNeedMediPE Then
               Return 2
           ElseIf IsNeedMediPS Then
               Return 1
           End If
           Return 0 'FALSE表示不保存
       End Function

       '判断是否需要有原圆的点参与（原圆在范围内）
       Public Function IsNeedOldMediPsInArc(ByVal i As Integer, ByVal CrossPt As PointDouble, ByVal OldWallPly As Integer, ByVal CurWallPly As Integer) As Integer
           Dim IsNeedMediPS As Boolean = True '判断是否保存中线头尾，FALSE表示不保存
           Dim IsNeedMediPE As Boolean = True
           Dim ps() As PointDouble = Nothing
           Func.ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, ps)
           ' An endpoint counts as the crossing when it is within 1 unit of it on each axis.
           If Math.Abs(ps(0).X - CrossPt.X) <= 1 And Math.Abs(ps(0).Y - CrossPt.Y) <= 1 Then
               IsNeedMediPS = False
           ElseIf Math.Abs(ps(1).X - CrossPt.X) <= 1 And Math.Abs(ps(1).Y - CrossPt.Y) <= 1 Then
               IsNeedMediPE = False
           Else
               Dim IntPS() As PointDouble = Nothing
               Dim OutPS() As PointDouble = Nothing
               ' Which rectangle is built depends on the ends of rPS. If neither end lies in the
               ' old arc's band, the whole rPS line is used. Otherwise the rectangle runs from the
               ' end outside the band to CrossPt.
               If Not Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(0)) AndAlso Not Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(1)) Then
                   GetIntOutLine(IntPS, OutPS, rPS(0), rPS(1), CurWallPly)
               ElseIf Not Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(0)) Then
                   GetIntOutLine(IntPS, OutPS, rPS(0), CrossPt, CurWallPly)
               ElseIf Not Func.ComponentMath.IsVisibeInArc(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, OldWallPly, rPS(1)) Then
                   GetIntOutLine(IntPS, OutPS, rPS(1), CrossPt, CurWallPly)
               Else
                   ' When both ends of rPS lie inside the old arc's band, no endpoint of the arc
                   ' is kept.
                   Return 0
               End If
               ' The arc's start and end points are computed with GetExtendPt at its angles and
               ' tested against the chosen rectangle.
               If Not Func.ComponentMath.IsVisibeInRect(IntPS(0), IntPS(1), OutPS(0), OutPS(1), Func.ComponentMath.GetExtendPt(MidArcs(i).OriginPt, MidArcs(i).StartAngle, MidArcs(i).Radius)) Then
                   IsNeedMediPS = True
               Else
                   IsNeedMediPS = False
               End If
               If Not Func.ComponentMath.IsVisibeInRect(IntPS(0), IntPS(1), OutPS(0), OutPS(1), Func.ComponentMath.GetExtendPt(MidArcs(i).OriginPt, MidArcs(i).EndAngle, MidArcs(i).Radius)) Then
                   IsNeedMediPE = True
               Else
                   IsNeedMediPE = False
               End If
           End If
           If IsNeedMediPS Then
               If IsNeedMediPE Then
                   Return 3
               End If
           End If
           If IsNeedMediPE Then
               Return 2
           ElseIf IsNeedMediPS Then
               Return 1
           End If
           Return 0 'FALSE表示不保存
       End Function

       '判断是否需要有新直线的点参与（如直线与多边形相交，新的直线交于边上，那么新直线的头或者尾是不需要添加的，应除去）
       Public Function IsNeedNewLineMediPs(ByVal TempPs() As PointDouble) As Integer
           ' A two-point line has no interior crossing, so both ends are kept.
           If TempPs.Length = 2 Then
               Return 3
           End If
           ' TempPs(1) and TempPs(Length-2) are the crossings next to each end. Both must already
           ' have been recorded by SaveCrossPSAndFid.
           Dim index1 As Integer = CrossPS.IndexOf(TempPs(1))
           Dim index2 As Integer = CrossPS.IndexOf(TempPs(TempPs.Length - 2))
           Dim IsNeedMediPS As Boolean = True '判断是否保存中线头尾，FALSE表示不保存
           Dim IsNeedMediPE As Boolean = True
           '起点的线
           '1.依次检查起点处相交的对象，是否与相交点所在直线相交
           '2.如是，将IsNeedMediPS赋为false，结果是不添加起点
           '3.终点的线也一样
           For i As Integer = 1 To CrossFid(index1).Count
               Dim Temp As GraphicsBlock = CadObj.GetObjValue(fno, CrossFid(index1).Item(i))
               If Temp Is Nothing Then
                   Continue For
               End If
               ' GetPlybyfid's value is halved and converted to Integer, which rounds half to
               ' even: 7 gives 4 and 5 gives 2.
               Dim Ply As Integer = GetPlybyfid(fno, CrossFid(index1).Item(i)) / 2
               If TypeOf Temp Is PolyLineBlock Then
                   Dim TempObj As New PolyLineBlock
                   If CadObj.GetObjValue(TempObj, fno, CrossFid(index1).Item(i)) Then
                       '判断添加点是否在所在的多边形内
                       Dim IntPS(1) As PointDouble, OutPS(1) As PointDouble
                       GetIntOutLine(IntPS, OutPS, TempObj.ps(0), TempObj.ps(1), Ply)
                       If Func.ComponentMath.IsVisibeInRect(IntPS(0), IntPS(1), OutPS(0), OutPS(1), TempPs(0)) Then
                           IsNeedMediPS = False
                           Exit For
                       End If
                   End If
               Else
                   Dim TempObj As New ArcBlock
                   If CadObj.GetObjValue(TempObj, fno, CrossFid(index1).Item(i)) Then
                       Dim LinePt As PointDouble
                       ' The arc band is rebuilt with the same bounding-box centre, radius and
                       ' mirrored angles used in GetOldArcInfoByfid.
                       LinePt.X = (CType(TempObj, GraphicsBlock).DblMbr.XMax + CType(TempObj, GraphicsBlock).DblMbr.XMin) / 2
                       LinePt.Y = (CType(TempObj, GraphicsBlock).DblMbr.YMax + CType(TempObj, GraphicsBlock).DblMbr.YMin) / 2
                       Dim minR As Double = (CType(TempObj, GraphicsBlock).DblMbr.XMax - CType(TempObj, GraphicsBlock).DblMbr.XMin) / 2
                       If Func.ComponentMath.IsVisibeInArc(LinePt, minR, 360 - TempObj.EndAng, 360 - TempObj.StartAng, Ply, TempPs(0)) Then
                           IsNeedMediPS = False
                           Exit For
                       End If
                   End If
               End If
           Next
           '终点的线
           For i As Integer = 1 To CrossFid(index2).Count
               Dim Temp As GraphicsBlock = CadObj.GetObjValue(fno, CrossFid(index2).Item(i))
               If Temp Is Nothing Then
                   Continue For
               End If
               Dim Ply As Integer = GetPlybyfid(fno, CrossFid(index2).Item(i)) / 2
               If TypeOf Temp Is PolyLineBlock Then
                   Dim TempObj As New PolyLineBlock
                   If CadObj.GetObjValue(TempObj, fno, CrossFid(index2).Item(i)) Then
                       '判断添加点是否在所在的多边形内
                       Dim IntPS(1) As PointDouble, OutPS(1) As PointDouble
                       GetIntOutLine(IntPS, OutPS, TempObj.ps(0), TempObj.ps(1), Ply)
                       If Func.ComponentMath.IsVisibeInRect(IntPS(0), IntPS(1), OutPS(0), OutPS(1), TempPs(TempPs.Length - 1)) Then
                           IsNeedMediPE = False
                           Exit For
                       End If
                   End If
               Else
                   Dim TempObj As New ArcBlock
                   If CadObj.GetObjValue(TempObj, fno, CrossFid(index2).Item(i)) Then
                       Dim LinePt As PointDouble
                       LinePt.X = (CType(TempObj, GraphicsBlock).DblMbr.XMax + CType(TempObj, GraphicsBlock).DblMbr.XMin) / 2
                       LinePt.Y = (CType(TempObj, GraphicsBlock).DblMbr.YMax + CType(TempObj, GraphicsBlock).DblMbr.YMin) / 2
                       Dim minR As Double = (CType(TempObj, GraphicsBlock).DblMbr.XMax - CType(TempObj, GraphicsBlock).DblMbr.XMin) / 2
                       If Func.ComponentMath.IsVisibeInArc(LinePt, minR, 360 - TempObj.EndAng, 360 - TempObj.StartAng, Ply, TempPs(TempPs.Length - 1)) Then
                           IsNeedMediPE = False
                           Exit For
                       End If
                   End If
               End If
           Next
           ' Both ends kept gives 3, the start only gives 1, the end only gives 2 and neither
           ' gives 0.
           If IsNeedMediPE Then
               If IsNeedMediPS Then
                   Return 3
               End If
           End If
           If IsNeedMediPS Then
               Return 1
           ElseIf IsNeedMediPE Then
               Return 2
           End If
           Return 0 'FALSE表示不保存
       End Function
   End Class
