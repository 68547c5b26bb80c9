' Rebuilds and removes door, window, opening and bay-window components drawn on a CAD canvas. Each
' component is stored under one fid on the RealMCNO layer and the two layer numbers after it, and
' these three are deleted together. ChangeNameCPT and ReDrawByWallfid look up the type's class
' name and graph-type code in the database and dispatch to a routine for that shape. The change
' routines delete the old geometry, compute new key points (GetMps, GetArcMPs, GetCDPs and the
' partial-class helpers) and pass them to Apend* routines. Delete also clears sill and lintel
' pieces on the girder layer that lie on the removed outline. The flag field carries the
' bay-window facing from EnsurDirection into the later drawing calls, so it must be computed
' before those calls.
Imports CadLib
Imports System.Math
Imports Func
Partial Public Class DoorClass : Inherits BaseComponet
    ''' <summary>
    ''' Nominal layer numbers shared by every instance; each instance maps them to real in-layer
    ''' numbers in its constructor.
    ''' </summary>
    Public Shared MCNO As Integer = 501, MCNO1 As Integer = 502, MFCNO As Integer = 503
    Private LabPs(5) As PointDouble
    Private ArcLabPs(4) As PointDouble
    Public length As Integer
    Public RealMCNO As Integer, RealMCNO1 As Integer, RealMFCNO As Integer '实际的层内编号
    Public Sub New()
        ' GetRealCNO is evaluated once here, so a later change to the shared MCNO values does not
        ' reach instances that already exist.
        RealMCNO = GetRealCNO(MCNO)
        RealMCNO1 = GetRealCNO(MCNO1)
        RealMFCNO = GetRealCNO(MFCNO)
    End Sub
    ''' <summary>
    ''' Facing code from EnsurDirection, written by ReDrawByWallfid and ChangePCName and passed on
    ''' to the bay-window point builders; each bay-window path recomputes it before use.
    ''' </summary>
    Private flag As Integer = 0
    ''' <summary>
    ''' Endpoints and label position used by the bay-window redraw; pts and pte are reordered by
    ''' MinPointToX before EnsurDirection reads them.
    ''' </summary>
    Private pts, pte, pto As New PointDouble
    ''' <summary>
    ''' Sill and lintel cleanup must run first, because DeleteGC reads the component's outline from
    ''' fno to find what overlaps it, and that geometry is gone once the three layers are deleted.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        DeleteGC(fno, fid)
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
    End Function
    ''' <summary>
    ''' Removes only the component's own three layers (fno, fno+1, fno+2) and, unlike Delete, leaves
    ''' sill and lintel objects in place.
    ''' </summary>
    Private Function DeleteDoor(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        CadObj.DeleteObject(fno + 2, fid)
    End Function
    ''' <summary>
    ''' Deletes girder-layer objects drawn with the sill or lintel pen (or the pen code one above
    ''' each) that lie on the same line or arc as the component outline.
    ''' </summary>
    Private Function DeleteGC(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim theobj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        ' With the component object gone there is nothing to compare against, so it returns False
        ' without touching the girder layer.
        If theobj Is Nothing Then Return False
        Dim theMBRVar As New MBRVar
        Func.LayerObjectClass.GetMbrValue(theobj, theMBRVar)
        Dim Fids() As Integer = Nothing
        ' The search runs on the girder layer, mapped to its real in-layer number in the same way
        ' as the door layers.
        Dim fno1 As Integer = GetRealCNO(QFGGirderClass.QFGLCNO)
        ' Candidate fids come from a query by bounding box, so the line or arc test below narrows
        ' them further.
        Func.LayerObjectClass.GetObjfidsBymbr(CadObj, theMBRVar, fno1, Fids)
        ' Pen codes are looked up by layer name, so sill and lintel objects are recognised by pen
        ' rather than by object type.
        Dim PenCode As Integer = Func.DBOperationClass.GetLayPenCode("窗台")
        Dim PenCode1 As Integer = Func.DBOperationClass.GetLayPenCode("过梁")
        If Not Fids Is Nothing Then
            For i As Integer = 0 To Fids.Length - 1
                Dim obj As GraphicsBlock = CadObj.GetObjValue(fno1, Fids(i))
                ' A pen code and its successor are both accepted, so both variants of the sill and
                ' lintel pens count.
                If obj.PenCode = PenCode OrElse obj.PenCode = PenCode + 1 OrElse obj.PenCode = PenCode1 OrElse obj.PenCode = PenCode1 + 1 Then
                    ' A polyline is compared only with a polyline and an arc only with an arc;
                    ' mixed pairs are left alone. Only the first two vertices of each polyline
                    ' take part in the test.
                    If TypeOf (obj) Is PolyLineBlock AndAlso TypeOf (theobj) Is PolyLineBlock Then
                        If ComponentMath.IsLineCantionLine(CType(obj, PolyLineBlock).ps(0), CType(obj, PolyLineBlock).ps(1), CType(theobj, PolyLineBlock).ps(0), CType(theobj, PolyLineBlock).ps(1), False) = True Then
                            ' Girder objects also span three consecutive layers, so all three are
                            ' removed for the same fid.
                            CadObj.DeleteObject(fno1, Fids(i))
                            CadObj.DeleteObject(fno1 + 1, Fids(i))
                            CadObj.DeleteObject(fno1 + 2, Fids(i))
                        End If
                    ElseIf TypeOf (obj) Is ArcBlock AndAlso TypeOf (theobj) Is ArcBlock Then
                        Dim OrginPt1 As PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                        Dim Radius1 As Double = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)
                        ' Stored angles are mirrored as 360 minus the value, which also swaps them
                        ' so the stored end becomes the start. For StartAng 30 and EndAng 120 the
                        ' test gets 240 to 330.
                        Dim Ang3 As Double = 360 - CType(obj, ArcBlock).EndAng
                        Dim Ang1 As Double = 360 - CType(obj, ArcBlock).StartAng

                        Dim OrginPt2 As PointDouble = Func.ComponentMath.GetOriginPtByMbr(theobj.DblMbr)
                        Dim Radius2 As Double = Func.ComponentMath.GetRadiusByMbr(theobj.DblMbr)
                        Dim Ang4 As Double = 360 - CType(theobj, ArcBlock).EndAng
                        Dim Ang2 As Double = 360 - CType(theobj, ArcBlock).StartAng
                        If Func.ComponentMath.IsArcOnArc(OrginPt1, Radius1, Ang3, Ang1, _
                   OrginPt2, Radius2, Ang4, Ang2) = True Then
                            CadObj.DeleteObject(fno1, Fids(i))
                            CadObj.DeleteObject(fno1 + 1, Fids(i))
                            CadObj.DeleteObject(fno1 + 2, Fids(i))
                        End If
                    End If
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' The class name is fetched by type code, and 门联窗 is routed with windows and openings. An
    ''' unmatched name changes nothing, but the canvas is still repainted.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim pybm As String = Func.DBOperationClass.GetClassName(type)
        If pybm = "门" Then
            ChangeMName(fids, type)
        ElseIf pybm = "窗" Or pybm = "洞" Or pybm = "门联窗" Then
            ChangeCDName(fids, type)
        ElseIf pybm = "飘窗" Then
            ChangePCName(fids, type)
        ElseIf pybm = "转角飘窗" Then
            ChangeZJPCName(fids, type)
        End If
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Replaces the shared CadObj with the given canvas, so later calls on this instance use it
    ''' too. Doors, windows and simple bay windows take their width from GetMCDWidth(type); corner
    ''' bay windows take their two widths from the existing outline.
    ''' </summary>
    Public Sub ReDrawByWallfid(ByVal theCadObj As CadLib.CadCore, ByVal fid As Integer, ByVal type As Integer)
        CadObj = theCadObj
        Dim fids(0) As Integer
        fids(0) = fid
        Dim pybm As String = Func.DBOperationClass.GetClassName(type)
        Dim wallWidth As Integer = GetMCDWidth(type)
        If pybm = "门" Then
            ReDrawM(RealMCNO, fid, wallWidth, type)
        ElseIf pybm = "窗" Or pybm = "洞" Then
            ReDrawCD(RealMCNO, fid, wallWidth, type)
        ElseIf pybm = "飘窗" Then
            ' The bay window's label text sits on the layer two above RealMCNO; if that object is
            ' not text, pto keeps its previous value.
            Dim theobj As GraphicsBlock = CadObj.GetObjValue(RealMCNO + 2, fid)
            If TypeOf (theobj) Is TextObjectBlock Then
                pto.X = CType(theobj, TextObjectBlock).X
                pto.Y = CType(theobj, TextObjectBlock).Y
            End If

            ' Endpoints are sorted by MinPointToX before EnsurDirection, so the facing is judged
            ' on a fixed order whichever end was drawn first.
            Dim ptt(1) As PointDouble
            ptt(0) = pts
            ptt(1) = pte
            Func.ComponentMath.MinPointToX(ptt)
            pts = ptt(0)
            pte = ptt(1)
            flag = EnsurDirection(pts, pte, pto)

            ' Graph types 46, 47 and 58 to 63 each have their own redraw; any other code draws
            ' nothing.
            Dim grahType As Integer = Func.DBOperationClass.GetGraphytypeByType(type)
            If grahType = 46 Then
                ReDrawPC(RealMCNO, fid, wallWidth, type)
            End If
            If grahType = 47 Then
                ReDrawPCT(RealMCNO, fid, wallWidth, type)
            End If
            If grahType = 58 Then
                ReDrawLPC(RealMCNO, fid, wallWidth, type)
            End If
            If grahType = 59 Then
                ReDrawRPC(RealMCNO, fid, wallWidth, type)
            End If
            If grahType = 60 Then
                ReDrawTXPC(RealMCNO, fid, wallWidth, type)
            End If
            If grahType = 61 Then
                ReDrawTXLPC(RealMCNO, fid, wallWidth, type)
            End If
            If grahType = 62 Then
                ReDrawTXRPC(RealMCNO, fid, wallWidth, type)
            End If
            If grahType = 63 Then
                ReDrawTXDPC(RealMCNO, fid, wallWidth, type)
            End If
        ElseIf pybm = "转角飘窗" Then
            ' The current outline is read from RealMCNO and must be a polyline for ptt to be
            ' filled.
            Dim grahType As Integer = Func.DBOperationClass.GetGraphytypeByType(type)
            Dim wallWidth1, wallWidth2 As Integer
            Dim ptt() As PointDouble = Nothing
            Dim theobj As GraphicsBlock = CadObj.GetObjValue(RealMCNO, fid)
            If TypeOf (theobj) Is PolyLineBlock Then
                ' The array grows by one per vertex to copy the outline. Its first three vertices
                ' are used below, so the outline needs at least three.
                For i As Integer = 0 To CType(theobj, PolyLineBlock).ps.Length - 1
                    If ptt Is Nothing Then
                        ReDim Preserve ptt(0)
                    Else
                        ReDim Preserve ptt(ptt.Length)
                    End If
                    ptt(i) = CType(theobj, PolyLineBlock).ps(i)
                Next
            End If

            ' Leg lengths are converted to Integer by CType, which rounds halves to even, so
            ' 1200.5 becomes 1200.
            wallWidth1 = CType(Func.ComponentMath.CalcDistance(ptt(0), ptt(1)), Integer)
            wallWidth2 = CType(Func.ComponentMath.CalcDistance(ptt(1), ptt(2)), Integer)
            If grahType = 64 Then
                ReDrawZJPC(RealMCNO, fid, wallWidth1, wallWidth2, type)
            ElseIf grahType = 65 Then
                ReDrawZJLPC(RealMCNO, fid, wallWidth1, wallWidth2, type)
            ElseIf grahType = 66 Then
                ReDrawZJRPC(RealMCNO, fid, wallWidth1, wallWidth2, type)
            ElseIf grahType = 67 Then
                ReDrawZJDPC(RealMCNO, fid, wallWidth1, wallWidth2, type)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds each listed door for the new type. A missing outline, or a host lookup that leaves
    ''' Pfno at 0, ends the whole loop rather than only the current fid, and the remaining fids stay
    ''' as they are.
    ''' </summary>
    Public Sub ChangeMName(ByVal fids() As Integer, ByVal type As Integer)
        If fids Is Nothing Then Return
        If fids.Length = 0 Then Return
        For i As Integer = 0 To fids.Length - 1
            Dim theobj As GraphicsBlock = CadObj.GetObjValue(RealMCNO, fids(i))
            If theobj Is Nothing Then Return
            Dim Pfid As Integer = 0
            Dim Pfno As Integer = 0
            GetDoorPfid(RealMCNO, fids(i), Pfid, Pfno)
            If Pfno = 0 Then Return
            ' Old geometry is deleted before the new points are built, so if the point builder
            ' returns Nothing or too few points the door is removed and not redrawn.
            DeleteDoor(RealMCNO, fids(i))
            If TypeOf (theobj) Is PolyLineBlock Then
                Dim pt() As PointDouble = Nothing
                Dim pt1 As PointDouble = CType(theobj, PolyLineBlock).ps(0)
                Dim pt2 As PointDouble = CType(theobj, PolyLineBlock).ps(1)
                Dim pt0 As PointDouble
                ' The midpoint of the first segment is the anchor: for endpoints (0,0) and
                ' (1000,0) the new door is centred on (500,0).
                pt0.X = (pt1.X + pt2.X) / 2
                pt0.Y = (pt1.Y + pt2.Y) / 2
                GetMps(pt0, pt1, pt2, type, pt)
                If pt Is Nothing Then Continue For
                ' Three points mean a single leaf and five a double leaf, matching the two shapes
                ' GetMps builds.
                If pt.Length >= 3 Then
                    If pt.Length = 3 Then
                        ApendM(type, pt)
                    Else
                        ApendM1(type, pt)
                    End If
                End If
            Else
                Dim arcM As New ArcBlock
                arcM = CType(theobj, ArcBlock)
                Dim pts() As PointDouble = Nothing
                ' Arc angles are mirrored and swapped as in DeleteGC before they are passed as
                ' start and end.
                GetArcMPs(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                          360 - arcM.EndAng, 360 - arcM.StartAng, pts)

                If pts Is Nothing Then Continue For
                If pts.Length >= 3 Then
                    If pts.Length = 3 Then
                        ApendArcM(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                    Else
                        ApendArcM1(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same flow as ChangeMName for windows and openings. The host wall's fno and fid from
    ''' GetDoorPfid are handed to GetCDPs, which reads the wall geometry from them.
    ''' </summary>
    Public Sub ChangeCDName(ByVal fids() As Integer, ByVal type As Integer)
        If fids Is Nothing Then Return
        If fids.Length = 0 Then Return
        For i As Integer = 0 To fids.Length - 1
            Dim theobj As GraphicsBlock = CadObj.GetObjValue(RealMCNO, fids(i))
            If theobj Is Nothing Then Return
            Dim Pfid As Integer = 0
            Dim Pfno As Integer = 0
            GetDoorPfid(RealMCNO, fids(i), Pfno, Pfid)
            If Pfid = 0 Then Return
            DeleteDoor(RealMCNO, fids(i))
            If TypeOf (theobj) Is PolyLineBlock Then
                Dim pt() As PointDouble = Nothing
                Dim pt1 As PointDouble = CType(theobj, PolyLineBlock).ps(0)
                Dim pt2 As PointDouble = CType(theobj, PolyLineBlock).ps(1)
                Dim graphytype As Integer = Func.DBOperationClass.GetGraphytypeByType(type)
                ' Straight outlines are redrawn only for graph types 25 to 28, 84, 123 and 124;
                ' for any other code the old window was already deleted and nothing replaces it.
                If graphytype = 25 Or graphytype = 26 Or graphytype = 27 Or graphytype = 28 Or graphytype = 84 Or graphytype = 123 Or graphytype = 124 Then
                    GetCDPs(pt1, pt2, type, Pfno, Pfid, pt)
                    If pt Is Nothing Then Continue For
                    ' When the wall is found, GetCDPs returns exactly ten points, so ApendCD runs
                    ' in that case.
                    If pt.Length >= 10 Then
                        ApendCD(type, pt)
                    End If
                End If
            Else
                Dim arcM As New ArcBlock
                arcM = CType(theobj, ArcBlock)

                Dim graphytype As Integer = Func.DBOperationClass.GetGraphytypeByType(type)
                Dim pts() As PointDouble = Nothing
                ' Arc outlines accept a narrower set, 25, 26, 27 and 84, and need at least eight
                ' points from GetArcCDPs.
                If graphytype = 25 Or graphytype = 26 Or graphytype = 27 Or graphytype = 84 Then
                    GetArcCDPs(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                        360 - arcM.EndAng, 360 - arcM.StartAng, Pfno, Pfid, type, pts)
                    If pts Is Nothing Then Continue For
                    If pts.Length >= 8 Then
                        ApendArcCD(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                    End If
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds bay windows. The outline on RealMCNO and the label on RealMFCNO must both exist, or
    ''' processing stops for all remaining fids.
    ''' </summary>
    Public Sub ChangePCName(ByVal fids() As Integer, ByVal type As Integer)
        If fids Is Nothing Then Return
        If fids.Length = 0 Then Return
        For i As Integer = 0 To fids.Length - 1
            Dim theobj As GraphicsBlock = CadObj.GetObjValue(RealMCNO, fids(i))
            If theobj Is Nothing Then Return
            Dim theobj1 As GraphicsBlock = CadObj.GetObjValue(RealMFCNO, fids(i))
            If theobj1 Is Nothing Then Return
            Dim Pfid As Integer = 0
            Dim Pfno As Integer = 0
            GetDoorPfid(RealMCNO, fids(i), Pfno, Pfid)
            If Pfid = 0 Then Return
            DeleteDoor(RealMCNO, fids(i))
            If TypeOf (theobj) Is PolyLineBlock Then
                Dim pt3 As PointDouble
                Dim pt1 As PointDouble = CType(theobj, PolyLineBlock).ps(0)
                Dim pt2 As PointDouble = CType(theobj, PolyLineBlock).ps(1)

                Dim graphytype As Integer = Func.DBOperationClass.GetGraphytypeByType(type)
                Dim pt() As PointDouble = Nothing
                ' The label must be a TextObjectBlock; its position is the side reference
                ' EnsurDirection uses to pick the facing.
                pt3.X = CType(theobj1, TextObjectBlock).X
                pt3.Y = CType(theobj1, TextObjectBlock).Y
                Dim ptt(1) As PointDouble
                ptt(0) = pt1
                ptt(1) = pt2
                Func.ComponentMath.MinPointToX(ptt)
                ' flag is computed from the sorted copy, while the Get*ps builders below still
                ' receive the unsorted pt1 and pt2 together with it.
                flag = EnsurDirection(ptt(0), ptt(1), pt3)

                ' Each straight bay-window shape must produce at least 14 points before ApendPc is
                ' called; with fewer, the fid is skipped after its old geometry was already
                ' deleted.
                If graphytype = 46 Then
                    GetPCps(pt1, pt2, type, Pfno, Pfid, flag, pt)
                    If pt Is Nothing OrElse pt.Length < 14 Then Continue For
                    ApendPc(type, Pfno, Pfid, flag, pt)
                End If
                If graphytype = 47 Then
                    GetPCTps(pt1, pt2, type, Pfno, Pfid, flag, pt)
                    If pt Is Nothing OrElse pt.Length < 14 Then Continue For
                    ApendPc(type, Pfno, Pfid, flag, pt)
                End If
                If graphytype = 58 Then
                    GetLPCps(pt1, pt2, type, Pfno, Pfid, flag, pt)
                    If pt Is Nothing OrElse pt.Length < 14 Then Continue For
                    ApendPc(type, Pfno, Pfid, flag, pt)
                End If
                If graphytype = 59 Then
                    GetRPCps(pt1, pt2, type, Pfno, Pfid, flag, pt)
                    If pt Is Nothing OrElse pt.Length < 14 Then Continue For
                    ApendPc(type, Pfno, Pfid, flag, pt)
                End If

                If graphytype = 60 Then
                    GetTXPCps(pt1, pt2, type, Pfno, Pfid, flag, pt)
                    If pt Is Nothing OrElse pt.Length < 14 Then Continue For
                    ApendPc(type, Pfno, Pfid, flag, pt)
                End If
                If graphytype = 61 Then
                    GetTXLPCps(pt1, pt2, type, Pfno, Pfid, flag, pt)
                    If pt Is Nothing OrElse pt.Length < 14 Then Continue For
                    ApendPc(type, Pfno, Pfid, flag, pt)
                End If
                If graphytype = 62 Then
                    GetTXRPCps(pt1, pt2, type, Pfno, Pfid, flag, pt)
                    If pt Is Nothing OrElse pt.Length < 14 Then Continue For
                    ApendPc(type, Pfno, Pfid, flag, pt)
                End If
                If graphytype = 63 Then
                    GetTXDPCps(pt1, pt2, type, Pfno, Pfid, flag, pt)
                    If pt Is Nothing OrElse pt.Length < 14 Then Continue For
                    ApendPc(type, Pfno, Pfid, flag, pt)
                End If
            Else
                Dim arcM As New ArcBlock
                arcM = CType(theobj, ArcBlock)
                Dim graphytype As Integer = Func.DBOperationClass.GetGraphytypeByType(type)
                Dim pts() As PointDouble = Nothing

                ' Arc bay windows do not use flag. Each shape builds from the mirrored arc angles
                ' and also needs at least 14 points.
                If graphytype = 46 Then
                    GetArcPCps(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                          360 - arcM.EndAng, 360 - arcM.StartAng, Pfno, Pfid, type, pts)
                    If pts Is Nothing OrElse pts.Length < 14 Then Continue For
                    ApendArcPC(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                End If
                If graphytype = 47 Then
                    GetArcPCTps(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                         360 - arcM.EndAng, 360 - arcM.StartAng, Pfno, Pfid, type, pts)
                    If pts Is Nothing OrElse pts.Length < 14 Then Continue For
                    ApendArcPC(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                End If
                If graphytype = 58 Then
                    GetArcLPCps(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                         360 - arcM.EndAng, 360 - arcM.StartAng, Pfno, Pfid, type, pts)
                    If pts Is Nothing OrElse pts.Length < 14 Then Continue For
                    ApendArcPC(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                End If
                If graphytype = 59 Then
                    GetArcRPCps(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                         360 - arcM.EndAng, 360 - arcM.StartAng, Pfno, Pfid, type, pts)
                    If pts Is Nothing OrElse pts.Length < 14 Then Continue For
                    ApendArcPC(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                End If

                If graphytype = 60 Then
                    GetArcTXPCps(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                        360 - arcM.EndAng, 360 - arcM.StartAng, Pfno, Pfid, type, pts)
                    If pts Is Nothing OrElse pts.Length < 14 Then Continue For
                    ApendArcPC(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                End If
                If graphytype = 61 Then
                    GetArcTXLPCps(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                         360 - arcM.EndAng, 360 - arcM.StartAng, Pfno, Pfid, type, pts)
                    If pts Is Nothing OrElse pts.Length < 14 Then Continue For
                    ApendArcPC(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                End If
                If graphytype = 62 Then
                    GetArcTXRPCps(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                         360 - arcM.EndAng, 360 - arcM.StartAng, Pfno, Pfid, type, pts)
                    If pts Is Nothing OrElse pts.Length < 14 Then Continue For
                    ApendArcPC(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                End If
                If graphytype = 63 Then
                    GetArcTXDPCps(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), _
                         360 - arcM.EndAng, 360 - arcM.StartAng, Pfno, Pfid, type, pts)
                    If pts Is Nothing OrElse pts.Length < 14 Then Continue For
                    ApendArcPC(Func.ComponentMath.GetOriginPtByMbr(arcM.DblMbr), ComponentMath.GetRadiusByMbr(arcM.DblMbr), type, pts)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Corner bay windows are redrawn from their current outline without a DeleteDoor call here,
    ''' and each ReDrawZJ* routine is given both leg lengths. A non-polyline outline returns from
    ''' the whole loop.
    ''' </summary>
    Public Sub ChangeZJPCName(ByVal fids() As Integer, ByVal type As Integer)
        If fids Is Nothing Then Return
        If fids.Length = 0 Then Return
        For i As Integer = 0 To fids.Length - 1
            Dim wallWidth1, wallWidth2 As Integer
            Dim ptt() As PointDouble = Nothing
            Dim theobj As GraphicsBlock = CadObj.GetObjValue(RealMCNO, fids(i))
            If TypeOf (theobj) Is PolyLineBlock Then
                For j As Integer = 0 To CType(theobj, PolyLineBlock).ps.Length - 1
                    If ptt Is Nothing Then
                        ReDim Preserve ptt(0)
                    Else
                        ReDim Preserve ptt(ptt.Length)
                    End If
                    ptt(j) = CType(theobj, PolyLineBlock).ps(j)
                Next
            End If

            If ptt Is Nothing Then Return
            ' The first leg runs from vertex 0 to vertex 1, and the second from vertex 1 to vertex
            ' 2.
            wallWidth1 = CType(Func.ComponentMath.CalcDistance(ptt(0), ptt(1)), Integer)
            wallWidth2 = CType(Func.ComponentMath.CalcDistance(ptt(1), ptt(2)), Integer)
            Dim grahType As Integer = Func.DBOperationClass.GetGraphytypeByType(type)
            If grahType = 64 Then
                ReDrawZJPC(RealMCNO, fids(i), wallWidth1, wallWidth2, type)
            ElseIf grahType = 65 Then
                ReDrawZJLPC(RealMCNO, fids(i), wallWidth1, wallWidth2, type)
            ElseIf grahType = 66 Then
                ReDrawZJRPC(RealMCNO, fids(i), wallWidth1, wallWidth2, type)
            ElseIf grahType = 67 Then
                ReDrawZJDPC(RealMCNO, fids(i), wallWidth1, wallWidth2, type)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds door key points from the width stored against the type's public id, taken as the
    ''' first entry from GetMapInfoById. When no map info exists it returns with ps unchanged.
    ''' </summary>
    Private Sub GetMps(ByVal pt As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer, ByRef ps() As PointDouble)
        Dim angle As Double
        Dim pubId As Integer = Func.DBOperationClass.GetPubId(type)
        Dim id() As Integer = Nothing
        Func.DBOperationClass.GetMapInfoById(pubId, id)
        If id Is Nothing Then Return
        Dim width As Integer = id(0)
        angle = Func.ComponentMath.GetLineAngle(pt1, pt2)
        ' Angles strictly between 0 and 180 are turned to the opposite direction, so 90 becomes
        ' 270, the same value the reversed segment gives; 0 and 180 are left as they are.
        If angle > 0 AndAlso angle < 180 Then
            angle += 180
        End If
        ' Under 1500 the door gets one leaf: two jamb points half a width either side of the
        ' centre, and a third point a full width out at right angles from ps(0). For width 900 the
        ' jambs are 450 from the centre and the leaf tip is 900 from ps(0).
        If width < 1500 Then
            ReDim ps(2)
            ps(0) = ComponentMath.GetExtendPt(pt, angle, width / 2)
            ps(1) = ComponentMath.GetExtendPt(pt, angle + 180, width / 2)
            ps(2) = ComponentMath.GetExtendPt(ps(0), angle + 90, width)
        Else
            ' From 1500 up the door gets two leaves, each half the width. ps(2) is the centre,
            ' ps(1) and ps(3) are the jambs, and ps(0) and ps(4) are leaf tips drawn from each
            ' jamb 45 degrees off the wall line, on the angle+90 side. For width 1800 each leaf is
            ' 900 long.
            ReDim ps(4)
            Dim rad As Double = width / 2
            ps(1) = ComponentMath.GetExtendPt(pt, angle, rad)
            ps(0) = ComponentMath.GetExtendPt(ps(1), angle + 135, rad)
            ps(2) = pt
            ps(3) = ComponentMath.GetExtendPt(pt, angle + 180, rad)
            ps(4) = ComponentMath.GetExtendPt(ps(3), angle + 45, rad)
        End If
    End Sub
    ''' <summary>
    ''' Arc doors always get three points: the two arc ends from GetArcTowPs, and a third reached
    ''' from the first end along startAngle by the chord length, so the leaf is as long as the
    ''' opening.
    ''' </summary>
    Private Sub GetArcMPs(ByVal originPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, _
                          ByRef ps() As PointDouble)
        ReDim ps(2)
        Dim pts(1) As PointDouble
        Func.ComponentMath.GetArcTowPs(originPt, radius, startAngle, endAngle, pts)
        ps(0) = pts(0)
        ps(1) = pts(1)
        Dim distance As Double = Func.ComponentMath.CalcDistance(pts(0), pts(1))
        ps(2) = Func.ComponentMath.GetExtendPt(pts(0), startAngle, distance)
    End Sub
    ''' <summary>
    ''' Builds ten window or opening points in a frame aligned with the wall, then turns them by the
    ''' wall angle. The parameters named PointDouble and PointDouble1 are the outline's endpoints
    ''' and hide the type name inside this method. If the wall object is missing, ps is left as
    ''' passed.
    ''' </summary>
    Private Sub GetCDPs(ByVal PointDouble As PointDouble, ByVal PointDouble1 As PointDouble, _
                               ByVal type As Integer, ByVal wallfno As Integer, _
                               ByVal wallfid As Integer, ByRef ps() As PointDouble)
        Dim grafR As New GraphyRec
        Dim theobj As GraphicsBlock = CadObj.GetObjValue(wallfno, wallfid, grafR)
        If theobj Is Nothing Then Return
        Dim wall_hdt As Integer = 0
        ' Wall type 0 means zero thickness, so all four side rows collapse onto the centre row.
        If grafR.type = 0 Then
            wall_hdt = 0
        Else
            ' Half the wall thickness, rounded to Integer; a thickness of 240 gives 120.
            wall_hdt = CType((Func.DBOperationClass.GetWallPlyByType(grafR.type)) / 2, Integer)
        End If
        Dim pt As New PointDouble
        ' The midpoint is rounded to whole units before EnsurCritical adjusts it against the
        ' wall's first segment.
        pt.X = CType((PointDouble.X + PointDouble1.X) / 2, Integer)
        pt.Y = CType((PointDouble.Y + PointDouble1.Y) / 2, Integer)
        Dim pt1 As PointDouble
        pt1 = EnsurCritical(pt, CType(theobj, PolyLineBlock).ps(0), CType(theobj, PolyLineBlock).ps(1))

        Dim cdwidth As Integer = GetMCDWidth(type)
        ReDim ps(9)
        ' Points come in pairs at X = pt1.X ± cdwidth/2, in rows at −wall_hdt, −wall_hdt/2,
        ' +wall_hdt/2, +wall_hdt and 0 in Y. With cdwidth 1200 and wall_hdt 120, ps(0) is (x+600,
        ' y−120), ps(2) is (x+600, y−60) and ps(8) is (x+600, y).
        ps(0).X = pt1.X + CType((cdwidth / 2), Integer)
        ps(0).Y = pt1.Y - CType(wall_hdt, Integer)
        ps(1).X = pt1.X - CType((cdwidth / 2), Integer)
        ps(1).Y = ps(0).Y
        ps(2).X = ps(0).X
        ' Integer conversion rounds halves to even, so a wall_hdt of 125 gives a quarter offset of
        ' 62, not 63.
        ps(2).Y = pt1.Y - CType(wall_hdt / 2, Integer)
        ps(3).X = ps(1).X
        ps(3).Y = ps(2).Y
        ps(4).X = ps(0).X
        ps(4).Y = pt1.Y + CType(wall_hdt / 2, Integer)
        ps(5).X = ps(1).X
        ps(5).Y = ps(4).Y
        ps(6).X = ps(0).X
        ps(6).Y = pt1.Y + CType(wall_hdt, Integer)
        ps(7).X = ps(1).X
        ps(7).Y = ps(6).Y
        ps(8).X = pt1.X + CType((cdwidth / 2), Integer)
        ps(8).Y = pt1.Y
        ps(9).X = pt1.X - CType((cdwidth / 2), Integer)
        ps(9).Y = pt1.Y

        Dim angle As Double
        ' Rotating about pt1 by the wall angle turns the horizontal layout onto the wall, and the
        ' pairs stay symmetric about the opening's centre.
        angle = Func.ComponentMath.GetLineAngle(CType(theobj, PolyLineBlock).ps(0), CType(theobj, PolyLineBlock).ps(1))
        For I As Integer = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(I), angle, pt1)
        Next
    End Sub

End Class
