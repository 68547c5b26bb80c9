' Collects the pieces of one line graphic that are cut off by each element crossing the current
' element, and tags each piece with its source id, rounded top and bottom heights and a priority
' number. The sources are handled in a fixed order, and pieces are appended in that order: walls,
' then the YZZ, YZB, YZQ (twice, through two solid getters) and YZL solid collections, then poles,
' then PoleInfo records, then the caller's girder pieces. Every source except the girder pieces
' must first pass IsCross against the host height range. Its outline is then clipped against
' lineGraphy with OverlayClass.GetOverObj1Graphy. Most pieces also go into the ByRef
' twallPoleLineParam, which is created if Nothing and is never cleared here, so it keeps entries
' from earlier calls.
Imports System.Data.OleDb
Imports System.Math
Imports System.Xml.Serialization

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI

Imports CADLib
Imports CADLib.constant
Imports CADLib.Command
Imports GrapFunc
Imports GrapFunc.dataClass
Imports GrapFunc.SpecialDataClass
Imports GraphicsMathLib
Imports ProjRevitDataClass

Imports CPTCalc.PubModule
Imports System.Windows.Forms
Imports Func
Imports [lib]
Imports CptLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' NoInlining stops the JIT from inlining this routine, so it always runs as its own stack
    ''' frame.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function GetLevelLineGraphyWithWallPole1(
                                                     ByVal host As Element,
             ByVal xs As Double,
             ByVal hostUpheight As Double, ByVal hostDownheight As Double, ByVal lineGraphy As GraphicsBlock, ByVal poleWallGirderLineParam As List(Of OverObjClass),
             ByVal colCrossYZZ As Microsoft.VisualBasic.Collection, ByVal colCrossYZL As Microsoft.VisualBasic.Collection, ByVal colCrossYZQ As Microsoft.VisualBasic.Collection,
             ByVal colCrossWall As Microsoft.VisualBasic.Collection, ByVal isQWall As Boolean, ByVal colCrossPole As Microsoft.VisualBasic.Collection,
             ByVal colCrossRFQPole As List(Of PoleInfo), ByVal isCalcEdgeOverlay As Boolean,
             ByRef twallPoleLineParam As List(Of OverObjClass), ByVal colCrossYZB As Microsoft.VisualBasic.Collection) As List(Of OverObjClass)
        ' This is the result list, and each section below appends to it in turn.
        Dim poleLineParam As New List(Of OverObjClass)
        ' The solids of curEle are merged once into sol, which only the pole section uses for its
        ' volume test. This is the only exit that returns Nothing rather than a list, so callers
        ' must handle both.
        Dim sols() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        If sols Is Nothing OrElse sols.Length = 0 Then Return Nothing
        Dim sol As Solid = Intersect.GetUnionSolid(sols)
        ' The list is created here when the caller passes Nothing, and the new list is handed back
        ' through ByRef.
        If twallPoleLineParam Is Nothing Then twallPoleLineParam = New List(Of OverObjClass)
        ' When every crossing collection is Nothing or empty, an empty list is returned at once.
        ' poleWallGirderLineParam is not checked, so girder pieces are not passed through in that
        ' case.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso
        (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso
       (colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0) AndAlso
       (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso
       (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso
       (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso
             (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then Return poleLineParam
        ' areaGraphy is the host's outline, and it is used only by IsOverGraphy1 to choose between
        ' filtered and unfiltered segment handling for walls and PoleInfo records.
        Dim areaGraphy As GraphicsBlock = Nothing
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_App, host, areaGraphy)
        ' Without a host outline the result is empty, and girder pieces are dropped as well.
        If areaGraphy Is Nothing Then Return poleLineParam
        ' hostName is reset for each crossing wall and holds that wall's class name, not the
        ' host's.
        Dim hostName As String = String.Empty
        If colCrossWall IsNot Nothing AndAlso colCrossWall.Count <> 0 Then
            For Each ele As Element In colCrossWall
                ' Only Wall instances are handled, and other element types in colCrossWall add
                ' nothing.
                If TypeOf (ele) Is Wall Then
                    ' realRatio is fixed at 1.
                    Dim realRatio As Double = 1.0#
                    ' Because realRatio is 1, any xs more than 0.0001 away from 1 skips every
                    ' wall. For example, xs = 1.00005 passes and xs = 1.5 skips.
                    If Abs(xs - 1) > 0.0001 AndAlso Abs(realRatio - 1) < 0.0001 Then Continue For

                    Dim upHeight As Integer = 0
                    Dim downHeight As Integer = 0
                    ' When realRatio is 1, the integer heights are filled by reference from
                    ' GetWallAbsoluteUDHeight using the wall's own document.
                    If Abs(realRatio - 1) < 0.0001 Then
                        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(ele.Document, ele, upHeight, downHeight)
                    Else
                        ' Otherwise the Z extents of the bounding box in the wall's owner view are
                        ' used. They are converted from feet to millimetres (304.8 mm per foot)
                        ' and rounded with Math.Round, which rounds halves to even, so 2.5 becomes
                        ' 2.
                        Dim box As BoundingBoxXYZ = ele.BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                        Dim dUpheight As Double = box.Max.Z * 304.8
                        Dim dDownheight As Double = box.Min.Z * 304.8
                        upHeight = Round(dUpheight)
                        downHeight = Round(dDownheight)
                    End If

                    ' IsCross takes the host range first and the wall range second, and a failing
                    ' wall adds nothing.
                    If IsCross(hostUpheight, hostDownheight, upHeight, downHeight) Then
                        ' The third argument is the same literal that is tested below when
                        ' deciding whether pieces also go into twallPoleLineParam.
                        hostName = ElevationLib.MemoryProperDataClass.GetComponentClassName(ele, m_doc, "t8dYYsA4MOO51gP4")
                        Dim wallGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(ele)
                        ' A wall that yields no graphic is skipped before any clipping.
                        If wallGraphy Is Nothing Then Continue For
                        Dim lineGraphys() As GraphicsBlock = Nothing
                        '计算出该墙上的线截取出的所有线段
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, wallGraphy, lineGraphys)
                        ' The clipped pieces come back through the output array, and Nothing means
                        ' this wall adds nothing.
                        If lineGraphys Is Nothing Then Continue For
                        ' If the wall outline overlaps the host outline, the pieces are filtered
                        ' by the rules below. Otherwise every piece is kept.
                        If OverlayClass.IsOverGraphy1(areaGraphy, wallGraphy) Then
                            For Each g As GraphicsBlock In lineGraphys
                                ' Without edge overlay, a piece that IsOnObjPath reports as lying
                                ' on the wall graphic's path is dropped.
                                If Not isCalcEdgeOverlay Then
                                    If Not OverlayClass.IsOnObjPath(wallGraphy, g) Then
                                        Dim overObj21 As New OverObjClass
                                        overObj21.obj = g
                                        overObj21.upHeight = upHeight
                                        overObj21.downHeight = downHeight
                                        overObj21.id = ele.Id.IntegerValue
                                        ' Walls get 6 when isQWall is set and 5 otherwise, which
                                        ' are the highest priorities assigned in this routine.
                                        If isQWall Then
                                            overObj21.priority = 6
                                        Else
                                            overObj21.priority = 5
                                        End If
                                        poleLineParam.Add(overObj21)
                                        ' Only walls whose class name equals one of these two
                                        ' literals are also added to twallPoleLineParam.
                                        If hostName = "t8dYYsA4MOO51gP4" OrElse hostName = "t8dYYsPQJn4l6lQ" Then twallPoleLineParam.Add(overObj21)
                                    End If
                                Else
                                    ' With edge overlay, pieces on the wall path are dropped only
                                    ' for these two other class names. For every other wall, all
                                    ' pieces are kept, including those on its path.
                                    If (hostName = "t8dYYs0kmPxHRq8" OrElse hostName = "t8dYYsj6yrcUKfx") AndAlso OverlayClass.IsOnObjPath(wallGraphy, g) Then
                                    Else
                                        Dim overObj21 As New OverObjClass
                                        overObj21.obj = g
                                        overObj21.upHeight = upHeight
                                        overObj21.downHeight = downHeight
                                        overObj21.id = ele.Id.IntegerValue
                                        If isQWall Then
                                            overObj21.priority = 6
                                        Else
                                            overObj21.priority = 5
                                        End If
                                        poleLineParam.Add(overObj21)
                                        If hostName = "t8dYYsA4MOO51gP4" OrElse hostName = "t8dYYsPQJn4l6lQ" Then twallPoleLineParam.Add(overObj21)
                                    End If
                                End If
                            Next
                        Else
                            ' When the wall outline does not overlap the host outline, every
                            ' clipped piece is kept whatever isCalcEdgeOverlay is.
                            For Each g As GraphicsBlock In lineGraphys
                                Dim overObj21 As New OverObjClass
                                overObj21.obj = g
                                overObj21.upHeight = upHeight
                                overObj21.downHeight = downHeight
                                overObj21.id = ele.Id.IntegerValue
                                If isQWall Then
                                    overObj21.priority = 6
                                Else
                                    overObj21.priority = 5
                                End If
                                poleLineParam.Add(overObj21)
                                If hostName = "t8dYYsA4MOO51gP4" OrElse hostName = "t8dYYsPQJn4l6lQ" Then twallPoleLineParam.Add(overObj21)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        '20200901建模添加异形柱
        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count <> 0 Then
            ' The solid sections all follow one pattern: get the solid, skip it if Nothing, gate
            ' it by height, clip its lowest bottom face, then add every piece with priority 2 to
            ' both lists.
            For Each id As Element In colCrossYZZ
                Dim yzz As Solid = GetYZZSolid(id)
                If yzz IsNot Nothing Then
                    ' Solid.GetBoundingBox is expressed in the box's own frame, so the Z of the
                    ' transform origin is added to get a model Z before converting to millimetres.
                    Dim box As BoundingBoxXYZ = yzz.GetBoundingBox
                    ' For example, Max.Z 3 ft with origin Z 0 gives 914.4 mm, which is stored as
                    ' 914.
                    Dim upHeight As Integer = Round((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downHeight As Integer = Round((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    If IsCross(hostUpheight, hostDownheight, upHeight, downHeight) Then
                        ' The lowest bottom face acts as the solid's plan outline, and a solid
                        ' without one is skipped.
                        Dim btm As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzz)
                        If btm IsNot Nothing Then
                            Dim lineGraphys() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, btm, lineGraphys)
                            If lineGraphys IsNot Nothing Then
                                For Each g As GraphicsBlock In lineGraphys
                                    Dim overObj21 As New OverObjClass
                                    overObj21.obj = g
                                    overObj21.upHeight = upHeight
                                    overObj21.downHeight = downHeight
                                    overObj21.id = id.Id.IntegerValue
                                    overObj21.priority = 2
                                    poleLineParam.Add(overObj21)
                                    twallPoleLineParam.Add(overObj21)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' YZB elements follow the same pattern, using GetYZBSolid.
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count <> 0 Then
            For Each id As Element In colCrossYZB
                Dim yzb As Solid = GetYZBSolid(id)
                If yzb IsNot Nothing Then
                    Dim box As BoundingBoxXYZ = yzb.GetBoundingBox
                    Dim upHeight As Integer = Round((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downHeight As Integer = Round((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    If IsCross(hostUpheight, hostDownheight, upHeight, downHeight) Then
                        Dim btm As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzb)
                        If btm IsNot Nothing Then
                            Dim lineGraphys() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, btm, lineGraphys)
                            If lineGraphys IsNot Nothing Then
                                For Each g As GraphicsBlock In lineGraphys
                                    Dim overObj21 As New OverObjClass
                                    overObj21.obj = g
                                    overObj21.upHeight = upHeight
                                    overObj21.downHeight = downHeight
                                    overObj21.id = id.Id.IntegerValue
                                    overObj21.priority = 2
                                    poleLineParam.Add(overObj21)
                                    twallPoleLineParam.Add(overObj21)
                                Next
                            End If
                        End If
                    End If
                End If
            Next

        End If


        ' YZQ elements follow the same pattern, using GetYZQSolid.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
            For Each id As Element In colCrossYZQ
                Dim yzq As Solid = GetYZQSolid(id)
                If yzq IsNot Nothing Then
                    Dim box As BoundingBoxXYZ = yzq.GetBoundingBox
                    Dim upHeight As Integer = Round((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downHeight As Integer = Round((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    If IsCross(hostUpheight, hostDownheight, upHeight, downHeight) Then
                        Dim btm As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzq)
                        If btm IsNot Nothing Then
                            Dim lineGraphys() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, btm, lineGraphys)
                            If lineGraphys IsNot Nothing Then
                                For Each g As GraphicsBlock In lineGraphys
                                    Dim overObj21 As New OverObjClass
                                    overObj21.obj = g
                                    overObj21.upHeight = upHeight
                                    overObj21.downHeight = downHeight
                                    overObj21.id = id.Id.IntegerValue
                                    overObj21.priority = 2
                                    poleLineParam.Add(overObj21)
                                    twallPoleLineParam.Add(overObj21)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' colCrossYZQ is walked a second time with GetYZQBWSolid, so one element can add pieces
        ' twice, each set with its own height range.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
            For Each id As Element In colCrossYZQ
                Dim yzqbw As Solid = GetYZQBWSolid(id)
                If yzqbw IsNot Nothing Then
                    Dim box As BoundingBoxXYZ = yzqbw.GetBoundingBox
                    Dim upHeight As Integer = Round((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downHeight As Integer = Round((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    If IsCross(hostUpheight, hostDownheight, upHeight, downHeight) Then
                        Dim btm As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzqbw)
                        If btm IsNot Nothing Then
                            Dim lineGraphys() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, btm, lineGraphys)
                            If lineGraphys IsNot Nothing Then
                                For Each g As GraphicsBlock In lineGraphys
                                    Dim overObj21 As New OverObjClass
                                    overObj21.obj = g
                                    overObj21.upHeight = upHeight
                                    overObj21.downHeight = downHeight
                                    overObj21.id = id.Id.IntegerValue
                                    overObj21.priority = 2
                                    poleLineParam.Add(overObj21)
                                    twallPoleLineParam.Add(overObj21)
                                Next
                            End If
                        End If
                    End If
                End If

            Next
        End If

        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            ' cl is untyped and is converted to Element on assignment, so a non-Element item
            ' throws InvalidCastException here, just as the typed For Each loops do.
            For Each cl In colCrossYZL
                Dim recs As Element = cl
                Dim yzl As Solid = GetYZLSolid(recs)
                If yzl IsNot Nothing Then
                    Dim box As BoundingBoxXYZ = yzl.GetBoundingBox
                    Dim upHeight As Integer = Round((box.Max.Z + box.Transform.Origin.Z) * 304.8)
                    Dim downHeight As Integer = Round((box.Min.Z + box.Transform.Origin.Z) * 304.8)
                    If IsCross(hostUpheight, hostDownheight, upHeight, downHeight) Then
                        Dim btm As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzl)
                        If btm IsNot Nothing Then
                            Dim lineGraphys() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, btm, lineGraphys)
                            If lineGraphys IsNot Nothing Then
                                For Each g As GraphicsBlock In lineGraphys
                                    Dim overObj21 As New OverObjClass
                                    overObj21.obj = g
                                    overObj21.upHeight = upHeight
                                    overObj21.downHeight = downHeight
                                    overObj21.id = recs.Id.IntegerValue
                                    overObj21.priority = 2
                                    poleLineParam.Add(overObj21)
                                    twallPoleLineParam.Add(overObj21)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0 Then
            For Each ele As Element In colCrossPole

                Dim upHeight As Integer = 0
                Dim downHeight As Integer = 0
                ' Pole heights are filled by reference using m_doc, whereas walls use their own
                ' document.
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ele, upHeight, downHeight)

                If IsCross(hostUpheight, hostDownheight, upHeight, downHeight) Then
                    Dim areaObj As GraphicsBlock = Nothing
                    ' colLine holds the pole outline broken into lines, which are searched below
                    ' for a part crossing lineGraphy.
                    ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_App, ele, areaObj)
                    Dim colLine As Microsoft.VisualBasic.Collection = BaseGraphy.TransAreaobjToLineObj(areaObj)
                    ' A pole without an outline is skipped before clipping.
                    If areaObj Is Nothing Then Continue For
                    Dim lineGraphys() As GraphicsBlock = Nothing
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaObj, lineGraphys)
                    If lineGraphys IsNot Nothing Then
                        Dim colSols() As Solid = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
                        ' A pole with no solids is skipped, even when it produced clipped pieces.
                        If colSols Is Nothing OrElse colSols.Length = 0 Then Continue For
                        Dim solPole As Solid = Intersect.GetUnionSolid(colSols)
                        Dim solWallUnion As Solid = Nothing
                        ' If the intersection throws, the exception is swallowed and solWallUnion
                        ' stays Nothing, so every clipped piece of this pole is kept.
                        Try
                            solWallUnion = Intersect.GetIntersectSolidNotTry(sol, solPole)
                        Catch ex As Exception
                        End Try

                        For Each g As GraphicsBlock In lineGraphys
                            ' An overlap volume above 0.01 (cubic feet in Revit internal units)
                            ' turns on filtering. Pieces are kept unfiltered when the solids
                            ' barely touch or do not meet.
                            If solWallUnion IsNot Nothing AndAlso solWallUnion.Volume > 0.01 Then
                                Dim crossObj As GraphicsBlock = Nothing
                                Dim isAddToPole As Boolean = False
                                ' For a piece lying on the pole outline, crossObj becomes the
                                ' first outline line for which GetCrossPartObj returns something.
                                ' Later lines are still visited but do not replace it.
                                If OverlayClass.IsOnObjPath(areaObj, g) Then
                                    isAddToPole = True
                                    For Each l As Object In colLine
                                        If crossObj Is Nothing Then
                                            crossObj = GetCrossPartObj(lineGraphy, l)
                                        End If
                                    Next
                                End If
                                ' A piece on the outline is dropped if no outline line gives a
                                ' crossing part, or if one does and the pole id is above curEle's
                                ' id. For example, with curEle id 100, a pole with id 120 drops
                                ' the piece and one with id 80 keeps it.
                                If (crossObj Is Nothing AndAlso isAddToPole <> False) OrElse (crossObj IsNot Nothing AndAlso ele.Id.IntegerValue > curEle.Id.IntegerValue) Then Continue For
                            End If
                            Dim overObj21 As New OverObjClass
                            overObj21.obj = g
                            overObj21.upHeight = upHeight
                            overObj21.downHeight = downHeight
                            overObj21.id = ele.Id.IntegerValue
                            ' Poles are given priority 3 and go into both lists.
                            overObj21.priority = 3
                            poleLineParam.Add(overObj21)
                            twallPoleLineParam.Add(overObj21)
                        Next
                    End If
                End If
            Next
        End If

        '处理转换为异形梁的扶壁柱
        If colCrossRFQPole IsNot Nothing AndAlso colCrossRFQPole.Count <> 0 Then
            For Each rfq As PoleInfo In colCrossRFQPole
                ' PoleInfo heights are rounded as stored, with no 304.8 conversion.
                Dim upHeight As Integer = Round(rfq.upHeight)
                Dim downHeight As Integer = Round(rfq.downHeight)
                If IsCross(hostUpheight, hostDownheight, upHeight, downHeight) Then
                    ' The record carries its outline already built, and records without one are
                    ' skipped.
                    Dim areaObj As GraphicsBlock = rfq.areaObj
                    If areaObj Is Nothing Then Continue For
                    Dim lineGraphys() As GraphicsBlock = Nothing
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaObj, lineGraphys)
                    If lineGraphys IsNot Nothing Then
                        ' This mirrors the wall rule. If the record's outline overlaps the host
                        ' outline, pieces on its path are dropped, and isCalcEdgeOverlay is not
                        ' consulted here.
                        If OverlayClass.IsOverGraphy1(areaGraphy, areaObj) Then
                            For Each g As GraphicsBlock In lineGraphys
                                If Not OverlayClass.IsOnObjPath(areaObj, g) Then
                                    Dim overObj21 As New OverObjClass
                                    overObj21.obj = g
                                    overObj21.upHeight = upHeight
                                    overObj21.downHeight = downHeight
                                    overObj21.id = rfq.id
                                    ' PoleInfo pieces are given priority 4.
                                    overObj21.priority = 4
                                    poleLineParam.Add(overObj21)
                                    twallPoleLineParam.Add(overObj21)
                                End If
                            Next
                        Else
                            ' With no overlap with the host outline, every clipped piece is kept.
                            For Each g As GraphicsBlock In lineGraphys
                                Dim overObj21 As New OverObjClass
                                overObj21.obj = g
                                overObj21.upHeight = upHeight
                                overObj21.downHeight = downHeight
                                overObj21.id = rfq.id
                                overObj21.priority = 4
                                poleLineParam.Add(overObj21)
                                twallPoleLineParam.Add(overObj21)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' Girder pieces from the caller are appended last, without any clipping or height gating,
        ' and are not added to twallPoleLineParam.
        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            For Each g As OverObjClass In poleWallGirderLineParam
                ' Entries that are Nothing or have id 0 are skipped, and each kept entry has its
                ' priority set to 1 before it is appended.
                If g IsNot Nothing AndAlso g.id <> 0 Then
                    g.priority = 1
                    poleLineParam.Add(g)
                End If
            Next
        End If

        ' The list is empty when nothing crossed, and never Nothing past the solid check at the
        ' top.
        Return poleLineParam
    End Function

End Class
