' Decides, for pairs of CAD graphics blocks, whether one contains, overlaps, lies along or stands
' out beside the other, and deletes objects from layers by layer number and pen. Each check first
' branches on whether the blocks are PolyLineBlock or ArcBlock. A polyline is judged only by its
' segment from ps(0) to ps(1). An arc is judged by the centre and radius derived from its DblMbr
' and by its start and end angles. Segment pairs go through the shared helpers IsParallel,
' IsLineOnLine, IsLineAtLine, GetPtToLine, GetMoveObj and GetCrossPartLen, while arc pairs go
' through IsArcOnArc, IsArcAtArc, GetArcAngle or GetConnerAngle. All methods are Shared and keep
' no state; ClearLayer acts only through the CadCore passed to it.
Option Strict Off
Option Explicit On
Imports CadLib
Partial Public Class LayerObjectClass

    ''' <summary>
    ''' An area gate comes first. A polyline MCDObj then needs a polyline LineQFGObj whose first
    ''' segment IsParallel accepts. When MCDObj is not a polyline and LineQFGObj is an arc, only the
    ''' two centres are compared, whatever MCDObj's type is. When neither branch applies, the
    ''' function reaches End Function without a Return and yields False, the Boolean default.
    ''' </summary>
    Public Shared Function MCDContainQFG(ByVal MCDObj As CadLib.GraphicsBlock, ByVal AreaQFGObj As CadLib.GraphicsBlock, ByVal LineQFGObj As CadLib.GraphicsBlock) As Boolean
        ' Or does not short-circuit, so LineArea runs even when IsFullContain has already
        ' succeeded. Either a full containment or a positive LineArea result opens the gate.
        If IsFullContain(AreaQFGObj, MCDObj) Or LineArea(MCDObj, AreaQFGObj, Nothing) > 0 Then
            If TypeOf MCDObj Is CadLib.PolyLineBlock Then
                If TypeOf LineQFGObj Is CadLib.PolyLineBlock Then
                    If IsParallel(CType(MCDObj, CadLib.PolyLineBlock).ps(0), CType(MCDObj, CadLib.PolyLineBlock).ps(1), CType(LineQFGObj, CadLib.PolyLineBlock).ps(0), CType(LineQFGObj, CadLib.PolyLineBlock).ps(1)) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            ElseIf TypeOf LineQFGObj Is CadLib.ArcBlock Then
                ' Both centres come from each block's bounding rectangle through GetOriginPtByMbr,
                ' so radius and sweep play no part in this branch.
                Dim Arc0Center As CadLib.PointDouble = GetOriginPtByMbr(LineQFGObj.DblMbr)
                Dim Arc1Center As CadLib.PointDouble = GetOriginPtByMbr(MCDObj.DblMbr)
                If IsSamePoint(Arc0Center, Arc1Center) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' A two-block form with no area gate. Polyline pairs need IsLineAtLine on their first segments
    ''' and arc pairs need IsArcOnArc. A polyline MCDObj paired with any non-polyline QFGObj returns
    ''' False, and any other pairing falls to the final Return False.
    ''' </summary>
    Public Shared Function MCDContainQFG(ByVal MCDObj As CadLib.GraphicsBlock, ByVal QFGObj As CadLib.GraphicsBlock) As Boolean
        If TypeOf MCDObj Is CadLib.PolyLineBlock Then
            If TypeOf QFGObj Is CadLib.PolyLineBlock Then
                If IsLineAtLine(CType(MCDObj, CadLib.PolyLineBlock).ps(0), CType(MCDObj, CadLib.PolyLineBlock).ps(1), CType(QFGObj, CadLib.PolyLineBlock).ps(0), CType(QFGObj, CadLib.PolyLineBlock).ps(1)) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        ElseIf TypeOf QFGObj Is CadLib.ArcBlock AndAlso TypeOf MCDObj Is CadLib.ArcBlock Then
            Dim Arc0Center As CadLib.PointDouble = GetOriginPtByMbr(MCDObj.DblMbr)
            Dim Arc0R As Double = GetRadiusByMbr(MCDObj.DblMbr)
            Dim Arc0S, Arc0E As Double
            ' The angles are mirrored and swapped before the helper sees them: the new start is
            ' 360 minus EndAng and the new end is 360 minus StartAng. An arc with StartAng 30 and
            ' EndAng 90 is therefore passed as 270 to 330. Every helper call in this file that
            ' takes arc angles gets them in this converted form, while GirderContainUnGirder
            ' compares the raw StartAng and EndAng instead.
            Arc0S = 360 - CType(MCDObj, CadLib.ArcBlock).EndAng
            Arc0E = 360 - CType(MCDObj, CadLib.ArcBlock).StartAng
            Dim Arc1Center As CadLib.PointDouble = GetOriginPtByMbr(QFGObj.DblMbr)
            Dim Arc1R As Double = GetRadiusByMbr(QFGObj.DblMbr)
            Dim Arc1S, Arc1E As Double
            Arc1S = 360 - CType(QFGObj, CadLib.ArcBlock).EndAng
            Arc1E = 360 - CType(QFGObj, CadLib.ArcBlock).StartAng
            If IsArcOnArc(Arc0Center, Arc0R, Arc0S, Arc0E, Arc1Center, Arc1R, Arc1S, Arc1E) Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same pairing rules as the two-block MCDContainQFG, but segments are tested with IsLineOnLine
    ''' instead of IsLineAtLine. Mixed or other block types return False.
    ''' </summary>
    Public Shared Function LineArecObjsContain(ByVal srcObj As CadLib.GraphicsBlock, ByVal destObj As CadLib.GraphicsBlock) As Boolean
        If TypeOf srcObj Is CadLib.PolyLineBlock AndAlso TypeOf destObj Is CadLib.PolyLineBlock Then
            If IsLineOnLine(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(0), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                Return True
            Else
                Return False
            End If
        ElseIf TypeOf srcObj Is CadLib.ArcBlock AndAlso TypeOf destObj Is CadLib.ArcBlock Then
            Dim Arc0Center As CadLib.PointDouble = GetOriginPtByMbr(srcObj.DblMbr)
            Dim Arc1Center As CadLib.PointDouble = GetOriginPtByMbr(destObj.DblMbr)
            Dim Arc0R As Double = GetRadiusByMbr(srcObj.DblMbr)
            Dim Arc1R As Double = GetRadiusByMbr(destObj.DblMbr)
            Dim Arc0S, Arc0E As Double
            Arc0S = 360 - CType(srcObj, CadLib.ArcBlock).EndAng
            Arc0E = 360 - CType(srcObj, CadLib.ArcBlock).StartAng
            Dim Arc1S, Arc1E As Double
            Arc1S = 360 - CType(destObj, CadLib.ArcBlock).EndAng
            Arc1E = 360 - CType(destObj, CadLib.ArcBlock).StartAng
            If IsArcOnArc(Arc0Center, Arc0R, Arc0S, Arc0E, Arc1Center, Arc1R, Arc1S, Arc1E) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' srcObj's first segment is tested against destObj's first segment. A pair that passes
    ''' IsParallel is then settled by IsLineOnLine alone. The arc branch is the same IsArcOnArc test
    ''' used by LineArecObjsContain.
    ''' </summary>
    Public Shared Function WallContainDoor(ByVal srcObj As CadLib.GraphicsBlock, ByVal destObj As CadLib.GraphicsBlock) As Boolean
        If TypeOf srcObj Is CadLib.PolyLineBlock AndAlso TypeOf destObj Is CadLib.PolyLineBlock Then
            If IsParallel(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(0), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                If IsLineOnLine(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(0), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf CType(destObj, CadLib.PolyLineBlock).ps.Length = 3 Then
                If IsParallel(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(2), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                    If IsLineOnLine(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(2), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
                Return False
            End If
        ElseIf TypeOf srcObj Is CadLib.ArcBlock AndAlso TypeOf destObj Is CadLib.ArcBlock Then
            Dim Arc0Center As CadLib.PointDouble = GetOriginPtByMbr(srcObj.DblMbr)
            Dim Arc1Center As CadLib.PointDouble = GetOriginPtByMbr(destObj.DblMbr)
            Dim Arc0R As Double = GetRadiusByMbr(srcObj.DblMbr)
            Dim Arc1R As Double = GetRadiusByMbr(destObj.DblMbr)
            Dim Arc0S, Arc0E As Double
            Arc0S = 360 - CType(srcObj, CadLib.ArcBlock).EndAng
            Arc0E = 360 - CType(srcObj, CadLib.ArcBlock).StartAng
            Dim Arc1S, Arc1E As Double
            Arc1S = 360 - CType(destObj, CadLib.ArcBlock).EndAng
            Arc1E = 360 - CType(destObj, CadLib.ArcBlock).StartAng
            If IsArcOnArc(Arc0Center, Arc0R, Arc0S, Arc0E, Arc1Center, Arc1R, Arc1S, Arc1E) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Follows the shape of WallContainDoor but uses IsLineAtLine for segments and IsArcAtArc for
    ''' arcs. A destObj that fails IsParallel and does not have exactly three points also ends
    ''' without a Return, giving False.
    ''' </summary>
    Public Shared Function WallPartContainDoor(ByVal srcObj As CadLib.GraphicsBlock, ByVal destObj As CadLib.GraphicsBlock) As Boolean
        If TypeOf srcObj Is CadLib.PolyLineBlock AndAlso TypeOf destObj Is CadLib.PolyLineBlock Then
            If IsParallel(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(0), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                If IsLineAtLine(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(0), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf CType(destObj, CadLib.PolyLineBlock).ps.Length = 3 Then
                If IsParallel(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(2), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                    If IsLineAtLine(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(2), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        ElseIf TypeOf srcObj Is CadLib.ArcBlock AndAlso TypeOf destObj Is CadLib.ArcBlock Then
            Dim Arc0Center As CadLib.PointDouble = GetOriginPtByMbr(srcObj.DblMbr)
            Dim Arc1Center As CadLib.PointDouble = GetOriginPtByMbr(destObj.DblMbr)
            Dim Arc0R As Double = GetRadiusByMbr(srcObj.DblMbr)
            Dim Arc1R As Double = GetRadiusByMbr(destObj.DblMbr)
            Dim Arc0S, Arc0E As Double
            Arc0S = 360 - CType(srcObj, CadLib.ArcBlock).EndAng
            Arc0E = 360 - CType(srcObj, CadLib.ArcBlock).StartAng
            Dim Arc1S, Arc1E As Double
            Arc1S = 360 - CType(destObj, CadLib.ArcBlock).EndAng
            Arc1E = 360 - CType(destObj, CadLib.ArcBlock).StartAng
            ' This is the only arc test here that uses IsArcAtArc. The angles are converted the
            ' same way as in the other checks.
            If IsArcAtArc(Arc0Center, Arc0R, Arc0S, Arc0E, Arc1Center, Arc1R, Arc1S, Arc1E) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Segment pairs must pass IsParallel and then IsLineOnLine on their first segments. Arc pairs
    ''' need a matching centre from IsSamePoint before their radius and angle range are checked.
    ''' </summary>
    Public Shared Function GirderContainUnGirder(ByVal srcObj As CadLib.GraphicsBlock, ByVal destObj As CadLib.GraphicsBlock) As Boolean
        If TypeOf srcObj Is CadLib.PolyLineBlock AndAlso TypeOf destObj Is CadLib.PolyLineBlock Then
            If IsParallel(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(0), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                If IsLineOnLine(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(0), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        ElseIf TypeOf srcObj Is CadLib.ArcBlock AndAlso TypeOf destObj Is CadLib.ArcBlock Then
            If IsSamePoint(GetOriginPtByMbr(srcObj.DblMbr), GetOriginPtByMbr(destObj.DblMbr)) Then
                ' Radii must differ by less than 0.1, and srcObj's raw angle range must enclose
                ' destObj's. For example, src 10 to 120 holds dest 20 to 100. If this test fails
                ' after the centres have matched, the function leaves without a Return and yields
                ' False.
                If Math.Abs(GetRadiusByMbr(srcObj.DblMbr) - GetRadiusByMbr(destObj.DblMbr)) < 0.1 AndAlso CType(srcObj, CadLib.ArcBlock).StartAng <= CType(destObj, CadLib.ArcBlock).StartAng AndAlso CType(srcObj, CadLib.ArcBlock).EndAng >= CType(destObj, CadLib.ArcBlock).EndAng Then
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only partial cover is required. Parallel segments go to IsPartLineAtLine. Arcs need the same
    ''' centre, radii within 0.1, and IsPartArcAtArc on the converted angles. An arc pair that
    ''' matches in centre but fails the inner test falls through to the default False.
    ''' </summary>
    Public Shared Function WallContainGL(ByVal srcObj As CadLib.GraphicsBlock, ByVal destObj As CadLib.GraphicsBlock) As Boolean
        If TypeOf srcObj Is CadLib.PolyLineBlock AndAlso TypeOf destObj Is CadLib.PolyLineBlock Then
            If IsParallel(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(0), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                If IsPartLineAtLine(CType(srcObj, CadLib.PolyLineBlock).ps(0), CType(srcObj, CadLib.PolyLineBlock).ps(1), CType(destObj, CadLib.PolyLineBlock).ps(0), CType(destObj, CadLib.PolyLineBlock).ps(1)) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        ElseIf TypeOf srcObj Is CadLib.ArcBlock AndAlso TypeOf destObj Is CadLib.ArcBlock Then
            If IsSamePoint(GetOriginPtByMbr(srcObj.DblMbr), GetOriginPtByMbr(destObj.DblMbr)) Then
                If Math.Abs(GetRadiusByMbr(srcObj.DblMbr) - GetRadiusByMbr(destObj.DblMbr)) < 0.1 AndAlso IsPartArcAtArc(GetOriginPtByMbr(srcObj.DblMbr), GetRadiusByMbr(srcObj.DblMbr), 360 - CType(srcObj, CadLib.ArcBlock).EndAng, 360 - CType(srcObj, CadLib.ArcBlock).StartAng, GetOriginPtByMbr(destObj.DblMbr), GetRadiusByMbr(destObj.DblMbr), 360 - CType(destObj, CadLib.ArcBlock).EndAng, 360 - CType(destObj, CadLib.ArcBlock).StartAng) Then
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only the first two points of each polyline are used. Once IsParallel passes, GetPtToLine
    ''' measures from the wall's start point to the girder segment. The result is assigned to an
    ''' Integer, so under Option Strict Off any fractional value is rounded.
    ''' </summary>
    Public Shared Function IsAnGirder(ByVal wallobj As CadLib.GraphicsBlock, ByVal wallPly As Integer, ByVal girderLineObj As CadLib.GraphicsBlock, ByVal griderWidth As Integer) As Boolean
        If TypeOf girderLineObj Is CadLib.PolyLineBlock AndAlso TypeOf wallobj Is CadLib.PolyLineBlock Then
            Dim bGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(0)
            Dim eGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(1)
            Dim bWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(0)
            Dim eWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(1)
            If IsParallel(bGirder, eGirder, bWall, eWall) Then
                Dim girderToWall As Integer = GetPtToLine(bGirder, eGirder, bWall)
                ' The girder counts only if girderToWall plus half griderWidth exceeds half
                ' wallPly. With wallPly 240 and griderWidth 200, an offset of 10 gives 110 <= 120
                ' and returns False, while an offset of 30 gives 130 > 120 and returns True.
                If girderToWall + griderWidth / 2 <= wallPly / 2 Then
                    Return False
                Else
                    Return True

                End If
            Else
                Return False
            End If
        ElseIf TypeOf girderLineObj Is CadLib.ArcBlock AndAlso TypeOf wallobj Is CadLib.ArcBlock Then
            ' For arcs, radii must be within half the wall thickness and centres within 0.1.
            ' Then only a girder wider than the wall counts; for example, wallPly 240 and
            ' griderWidth 250 gives True.
            If Math.Abs(GetRadiusByMbr(CType(girderLineObj, CadLib.ArcBlock).DblMbr) - GetRadiusByMbr(CType(wallobj, CadLib.ArcBlock).DblMbr)) < wallPly / 2 AndAlso CalcDistance(GetOriginPtByMbr(girderLineObj.DblMbr), GetOriginPtByMbr(wallobj.DblMbr)) < 0.1 Then
                If griderWidth <= wallPly Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Applies the same offset and width test as IsAnGirder, then also requires a real overlap
    ''' along the run. For segments, any nonzero GetCrossPartLen result is enough. For arcs, the
    ''' converted angle ranges are compared through GetArcAngle.
    ''' </summary>
    Public Shared Function HaveWallUpGirder(ByVal wallobj As CadLib.GraphicsBlock, ByVal wallPly As Integer, ByVal girderLineObj As CadLib.GraphicsBlock, ByVal griderWidth As Integer) As Boolean
        If TypeOf girderLineObj Is CadLib.PolyLineBlock AndAlso TypeOf wallobj Is CadLib.PolyLineBlock Then
            Dim bGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(0)
            Dim eGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(1)
            Dim bWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(0)
            Dim eWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(1)
            If IsParallel(bGirder, eGirder, bWall, eWall) Then
                Dim girderToWall As Integer = GetPtToLine(bGirder, eGirder, bWall)
                If girderToWall + griderWidth / 2 <= wallPly / 2 Then
                    Return False
                Else
                    ' GetMoveObj builds a block from the wall, the offset girderToWall and
                    ' bGirder. GetCrossPartLen then measures how much of it runs alongside the
                    ' girder segment.
                    Dim MoveWall As CadLib.GraphicsBlock = GetMoveObj(wallobj, girderToWall, bGirder)
                    Dim tmpint As Integer = GetCrossPartLen(MoveWall, girderLineObj)
                    If tmpint = 0 Then
                        Return False
                    Else
                        Return True

                    End If
                End If
            Else
                Return False
            End If
        ElseIf TypeOf girderLineObj Is CadLib.ArcBlock AndAlso TypeOf wallobj Is CadLib.ArcBlock Then
            If Math.Abs(GetRadiusByMbr(CType(girderLineObj, CadLib.ArcBlock).DblMbr) - GetRadiusByMbr(CType(wallobj, CadLib.ArcBlock).DblMbr)) < wallPly / 2 AndAlso CalcDistance(GetOriginPtByMbr(girderLineObj.DblMbr), GetOriginPtByMbr(wallobj.DblMbr)) < 0.1 Then
                If griderWidth <= wallPly Then
                    Return False
                Else
                    Dim bGirder, bWall, eGirder, eWall As CadLib.PointDouble
                    Call GetBegEndPt(girderLineObj, bGirder, eGirder)
                    Call GetBegEndPt(wallobj, bWall, eWall)
                    Dim girderS, girderE As Double
                    girderS = 360 - CType(girderLineObj, CadLib.ArcBlock).EndAng
                    girderE = 360 - CType(girderLineObj, CadLib.ArcBlock).StartAng
                    Dim wallS, wallE As Double
                    wallS = 360 - CType(wallobj, CadLib.ArcBlock).EndAng
                    wallE = 360 - CType(wallobj, CadLib.ArcBlock).StartAng
                    Dim girderAng, wallAng As Double
                    ' girderAng and wallAng are the GetArcAngle values of each arc's own converted
                    ' start and end. The larger one picks which arc serves as the reference below.
                    girderAng = GetArcAngle(girderS, girderE)
                    wallAng = GetArcAngle(wallS, wallE)
                    ' When the girder's value is larger, both GetArcAngle values from girderS to
                    ' the wall ends must stay below girderAng. Otherwise, both values from wallS
                    ' to the girder ends must stay below wallAng. For example, girderAng 90 with
                    ' values of 30 and 60 to the wall ends gives True.
                    If girderAng > wallAng Then
                        If girderAng > GetArcAngle(girderS, wallS) And girderAng > GetArcAngle(girderS, wallE) Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        If wallAng > GetArcAngle(wallS, girderS) And wallAng > GetArcAngle(wallS, girderE) Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' This variant takes no girder width. For segments, the offset itself must not exceed half the
    ''' wall thickness, and the crossing must cover at least half of wallobj.CalcLen; a wall with
    ''' CalcLen 3000 needs a tmpint of at least 1500. The arc branch skips any width comparison and
    ''' goes straight to the sweep test of the four-argument form.
    ''' </summary>
    Public Shared Function HaveWallUpGirder(ByVal wallobj As CadLib.GraphicsBlock, ByVal wallPly As Integer, ByVal girderLineObj As CadLib.GraphicsBlock) As Boolean
        If TypeOf girderLineObj Is CadLib.PolyLineBlock AndAlso TypeOf wallobj Is CadLib.PolyLineBlock Then
            Dim bGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(0)
            Dim eGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(1)
            Dim bWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(0)
            Dim eWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(1)
            If IsParallel(bGirder, eGirder, bWall, eWall) Then
                Dim girderToWall As Integer = GetPtToLine(bGirder, eGirder, bWall)
                ' CInt rounds half to even, so wallPly 241 gives a limit of 120 and wallPly 243
                ' gives 122. An offset equal to the limit still passes.
                If girderToWall > CInt(wallPly / 2) Then
                    Return False
                Else
                    Dim MoveWall As CadLib.GraphicsBlock = GetMoveObj(wallobj, girderToWall, bGirder)
                    Dim tmpint As Integer = GetCrossPartLen(MoveWall, girderLineObj)
                    If tmpint = 0 Then
                        Return False
                    Else
                        If tmpint >= wallobj.CalcLen / 2 Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                Return False
            End If
        ElseIf TypeOf girderLineObj Is CadLib.ArcBlock AndAlso TypeOf wallobj Is CadLib.ArcBlock Then
            ' Radii may differ by up to half the wall thickness, but the centres must lie within
            ' 0.1 of each other.
            If Math.Abs(GetRadiusByMbr(CType(girderLineObj, CadLib.ArcBlock).DblMbr) - GetRadiusByMbr(CType(wallobj, CadLib.ArcBlock).DblMbr)) < wallPly / 2 AndAlso CalcDistance(GetOriginPtByMbr(girderLineObj.DblMbr), GetOriginPtByMbr(wallobj.DblMbr)) < 0.1 Then
                Dim bGirder, bWall, eGirder, eWall As CadLib.PointDouble
                Call GetBegEndPt(girderLineObj, bGirder, eGirder)
                Call GetBegEndPt(wallobj, bWall, eWall)
                Dim girderS, girderE As Double
                girderS = 360 - CType(girderLineObj, CadLib.ArcBlock).EndAng
                girderE = 360 - CType(girderLineObj, CadLib.ArcBlock).StartAng
                Dim wallS, wallE As Double
                wallS = 360 - CType(wallobj, CadLib.ArcBlock).EndAng
                wallE = 360 - CType(wallobj, CadLib.ArcBlock).StartAng
                Dim girderAng, wallAng As Double
                girderAng = GetArcAngle(girderS, girderE)
                wallAng = GetArcAngle(wallS, wallE)
                If girderAng > wallAng Then
                    If girderAng > GetArcAngle(girderS, wallS) And girderAng > GetArcAngle(girderS, wallE) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    If wallAng > GetArcAngle(wallS, girderS) And wallAng > GetArcAngle(wallS, girderE) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' For segments, the wall's start point must be strictly nearer the girder segment than
    ''' CInt(girderPly / 2). The crossing found by GetCrossPartLen must then reach half of
    ''' girderLineObj.CalcLen. For arcs, IsArcParallel gates an angle comparison made with
    ''' GetConnerAngle around the girder's centre.
    ''' </summary>
    Public Shared Function HaveGirderUnderWall(ByVal girderLineObj As CadLib.GraphicsBlock, ByVal girderPly As Integer, ByVal wallobj As CadLib.GraphicsBlock) As Boolean
        If TypeOf girderLineObj Is CadLib.PolyLineBlock AndAlso TypeOf wallobj Is CadLib.PolyLineBlock Then
            Dim bGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(0)
            Dim eGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(1)
            Dim bWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(0)
            Dim eWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(1)
            If IsParallel(bGirder, eGirder, bWall, eWall) Then
                Dim girderToWall As Integer = GetPtToLine(bGirder, eGirder, bWall)
                ' Using >= makes the boundary fail here, unlike the > in HaveGirderUnderWall1.
                ' With girderPly 200, an offset of 100 returns False here but passes there.
                If girderToWall >= CInt(girderPly / 2) Then
                    Return False
                Else
                    Dim MoveWall As CadLib.GraphicsBlock = GetMoveObj(wallobj, girderToWall, bGirder)
                    Dim tmpint As Integer = GetCrossPartLen(MoveWall, girderLineObj)
                    If tmpint = 0 Then
                        Return False
                    Else
                        If tmpint >= girderLineObj.CalcLen / 2 Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                Return False
            End If
        ElseIf TypeOf girderLineObj Is CadLib.ArcBlock AndAlso TypeOf wallobj Is CadLib.ArcBlock Then
            Dim Arc0Center As CadLib.PointDouble = GetOriginPtByMbr(girderLineObj.DblMbr)
            Dim Arc0R As Double = GetRadiusByMbr(girderLineObj.DblMbr)
            Dim Arc0S, Arc0E As Double
            Arc0S = 360 - CType(girderLineObj, CadLib.ArcBlock).EndAng
            Arc0E = 360 - CType(girderLineObj, CadLib.ArcBlock).StartAng
            Dim Arc1Center As CadLib.PointDouble = GetOriginPtByMbr(wallobj.DblMbr)
            Dim Arc1R As Double = GetRadiusByMbr(wallobj.DblMbr)
            ' IsArcParallel gets the girder's converted angles and half girderPly as its
            ' tolerance, while the wall contributes only its centre and radius.
            If IsArcParallel(Arc0Center, Arc0R, Arc0S, Arc0E, Arc1Center, Arc1R, girderPly / 2) Then
                Dim b0, b1, e0, e1 As CadLib.PointDouble
                ' GetBegEndPt fills b0/e0 and b1/e1. The angle tests below work on these end
                ' points rather than on StartAng and EndAng.
                Call GetBegEndPt(girderLineObj, b0, e0)
                Call GetBegEndPt(wallobj, b1, e1)
                ' angle is the girder's span from b0 to e0, seen from the girder's centre. angle1
                ' and angle2 run from b0 to the wall's b1 and e1. A wall end whose value is below
                ' angle is treated as falling within the girder.
                Dim angle As Double = GetConnerAngle(b0, e0, Arc0Center)
                Dim angle1 As Double = GetConnerAngle(b0, b1, Arc0Center)
                Dim angle2 As Double = GetConnerAngle(b0, e1, Arc0Center)
                If angle > angle1 OrElse angle > angle2 Then
                    ' When both wall ends fall within the girder, the girder's span may be at most
                    ' twice the wall's own span. When only one end does, the span may be at most
                    ' twice the angle to that end. For example, angle 90 with only angle1 30
                    ' inside gives 90 > 60 and False, while angle1 50 gives 90 <= 100 and True.
                    If angle > angle1 AndAlso angle > angle2 Then
                        If angle > GetConnerAngle(b1, e1, Arc0Center) * 2 Then
                            Return False
                        Else
                            Return True
                        End If
                    ElseIf angle > angle1 Then
                        If angle > angle1 * 2 Then
                            Return False
                        Else
                            Return True
                        End If
                    Else
                        If angle > angle2 * 2 Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                Else
                    ' Neither wall end falls within the girder, so the test is turned around.
                    ' Measured at the wall's centre, the girder start b0 must lie within the
                    ' wall's span from b1.
                    angle = GetConnerAngle(b1, e1, Arc1Center)
                    angle1 = GetConnerAngle(b1, b0, Arc1Center)
                    If angle > angle1 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        Else
            Return False

        End If
    End Function
    ''' <summary>
    ''' A looser form of HaveGirderUnderWall. For segments, an offset equal to CInt(girderPly / 2)
    ''' still passes, and any nonzero GetCrossPartLen counts. For arcs, the tolerances are the
    ''' reverse of IsAnGirder's: radii must agree within 0.1, while centres may be up to half
    ''' girderPly apart.
    ''' </summary>
    Public Shared Function HaveGirderUnderWall1(ByVal girderLineObj As CadLib.GraphicsBlock, ByVal girderPly As Integer, ByVal wallobj As CadLib.GraphicsBlock) As Boolean
        If TypeOf girderLineObj Is CadLib.PolyLineBlock AndAlso TypeOf wallobj Is CadLib.PolyLineBlock Then
            Dim bGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(0)
            Dim eGirder As CadLib.PointDouble = CType(girderLineObj, CadLib.PolyLineBlock).ps(1)
            Dim bWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(0)
            Dim eWall As CadLib.PointDouble = CType(wallobj, CadLib.PolyLineBlock).ps(1)
            If IsParallel(bGirder, eGirder, bWall, eWall) Then
                Dim girderToWall As Integer = GetPtToLine(bGirder, eGirder, bWall)
                If girderToWall > CInt(girderPly / 2) Then
                    Return False
                Else
                    Dim MoveWall As CadLib.GraphicsBlock = GetMoveObj(wallobj, girderToWall, bGirder)
                    Dim tmpint As Integer = GetCrossPartLen(MoveWall, girderLineObj)
                    If tmpint = 0 Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            Else
                Return False
            End If
        ElseIf TypeOf girderLineObj Is CadLib.ArcBlock AndAlso TypeOf wallobj Is CadLib.ArcBlock Then
            If Math.Abs(GetRadiusByMbr(CType(girderLineObj, CadLib.ArcBlock).DblMbr) - GetRadiusByMbr(CType(wallobj, CadLib.ArcBlock).DblMbr)) < 0.1 AndAlso CalcDistance(GetOriginPtByMbr(girderLineObj.DblMbr), GetOriginPtByMbr(wallobj.DblMbr)) < girderPly / 2 Then
                Dim angleBE0, angleBE1, angleBCGlider As Double
                Dim b0, b1, e0, e1 As CadLib.PointDouble
                Call GetBegEndPt(girderLineObj, b0, e0)
                Call GetBegEndPt(wallobj, b1, e1)
                Dim Center As CadLib.PointDouble = GetOriginPtByMbr(girderLineObj.DblMbr)
                angleBE0 = GetConnerAngle(b0, e0, Center)
                angleBE1 = GetConnerAngle(b0, b1, Center)
                angleBCGlider = GetConnerAngle(b0, e1, Center)
                ' Any single wall end whose GetConnerAngle from b0 is below the girder's own span
                ' is enough here. No ratio limit applies.
                If angleBE0 > angleBE1 OrElse angleBE0 > angleBCGlider Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False

        End If
    End Function
    ''' <summary>
    ''' Full containment of the girder in the board is checked first through
    ''' ComponentMath.IsFullContain. IsLineOverAreaGraphy runs only if that check fails, and either
    ''' one being true gives True.
    ''' </summary>
    Public Shared Function HaveGirderUpBaord(ByVal girderLineObj As CadLib.GraphicsBlock, ByVal boardObj As CadLib.GraphicsBlock) As Boolean
        If ComponentMath.IsFullContain(boardObj, girderLineObj) Then
            Return True
        ElseIf OverlayClass.IsLineOverAreaGraphy(girderLineObj, boardObj) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' GetFNO of the first layer number picks the mode. A value of 1 empties every listed layer
    ''' outright and ignores PenCode. Any other value takes the object ids of the first layer only
    ''' and deletes each of them from every listed layer. PenCode -1 removes all of those ids, while
    ''' any other value removes only objects whose PenCode equals PenCode or PenCode + 1.
    ''' </summary>
    Public Shared Sub ClearLayer(ByVal fnos() As Integer, ByVal PenCode As Integer, ByVal CadObj As CadLib.CadCore)
        Dim CurOids() As Integer = Nothing

        ' A Nothing array returns at once. Otherwise fnos must hold at least one entry, because
        ' fnos(0) is read next.
        If fnos Is Nothing Then Exit Sub

        Dim fno As Integer = fnos(0)

        If GetFNO(fno) = 1 Then
            For i As Integer = 0 To fnos.Length - 1
                ' In this mode, each layer's own ids are fetched and deleted from that same layer
                ' only.
                CadObj.GetAllObjs(fnos(i), CurOids)
                If CurOids Is Nothing Then Continue For
                For j As Integer = 0 To CurOids.Length - 1
                    CadObj.DeleteObject(fnos(i), CurOids(j))
                Next
            Next
        Else
            CadObj.GetAllObjs(fno, CurOids)
            ' An empty first layer ends the call here, which also skips the extra pass over layer
            ' fno + 1 below.
            If CurOids Is Nothing Then Exit Sub
            If CurOids.Length = 0 Then Exit Sub

            If PenCode = -1 Then
                For j As Integer = 0 To CurOids.Length - 1
                    For i As Integer = 0 To fnos.Length - 1
                        CadObj.DeleteObject(fnos(i), CurOids(j))
                    Next
                Next
            Else
                Dim tmpgo As CadLib.GraphicsBlock
                For j As Integer = 0 To CurOids.Length - 1
                    ' The pen is read from the first layer's object alone, and that id is then
                    ' deleted from every listed layer whatever its pen is there. With PenCode 5,
                    ' ids whose first-layer object uses pen 5 or 6 are removed.
                    tmpgo = CadObj.GetObjValue(fno, CurOids(j))
                    If tmpgo Is Nothing Then Continue For
                    If tmpgo.PenCode = PenCode Or tmpgo.PenCode = PenCode + 1 Then
                        For i As Integer = 0 To fnos.Length - 1
                            CadObj.DeleteObject(fnos(i), CurOids(j))
                        Next
                    End If
                Next
            End If

            ' When GetFNO gives 201, layer fno + 1 is cleared as well, with the same PenCode
            ' filter. It uses its own ids and acts on that layer only.
            Dim fv As Integer = GetFNO(fno)
            If fv = 201 Then
                ' Reset so that the Nothing check below cannot pass on the first layer's list.
                CurOids = Nothing
                CadObj.GetAllObjs(fno + 1, CurOids)
                If CurOids Is Nothing Then Exit Sub
                If PenCode = -1 Then
                    For j As Integer = 0 To CurOids.Length - 1
                        CadObj.DeleteObject(fno + 1, CurOids(j))
                    Next
                Else
                    Dim tmpgo As CadLib.GraphicsBlock
                    For j As Integer = 0 To CurOids.Length - 1
                        tmpgo = CadObj.GetObjValue(fno + 1, CurOids(j))
                        If tmpgo Is Nothing Then Continue For
                        If tmpgo.PenCode = PenCode Or tmpgo.PenCode = PenCode + 1 Then
                            CadObj.DeleteObject(fno + 1, CurOids(j))
                        End If
                    Next
                End If
            End If
        End If
    End Sub
End Class
