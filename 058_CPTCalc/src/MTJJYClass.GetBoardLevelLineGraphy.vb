' Cuts a board's line graphic against each kind of neighbouring component and records, for every
' resulting piece, the top and bottom heights of the component that produced it. The method walks
' girders, ring girders, floors, two pole collections and masonry walls in that order. For each
' element it builds a plan-area block, asks OverlayClass.GetOverObj1Graphy for the parts of
' lineGraphy that fall in it, and appends one LevelLineGraphy per part to a single result
' Collection. Heights come from shared helper routines, or, when a component's XS factor is not 1,
' from its model bounding box converted from feet to millimetres. The board's top height and
' bottom area are read once at the start and steer the girder heights and the girder and wall
' filtering.
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.Attributes
Imports System.Runtime.InteropServices
Imports CPTCalc.GraphyClass
Imports GraphicsMathLib.GraphyOverClass
Imports GraphicsMathLib.OverlayClass
Imports CadLib
Imports GraphicsMathLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Partial Public Class MTJJYClass
    Inherits BaseGraphy
#Region "砖、砌块构件的结合部"

    ''' <summary>
    ''' Returns LevelLineGraphy items grouped as girders, ring girders, floors, KPoles, QPoles, then
    ''' walls, each group in the order of its input collection. A collection that is Nothing or
    ''' empty is skipped, so all-empty input gives an empty Collection. The xs argument is read only
    ''' by the floor test.
    ''' </summary>
    Private Function GetBoardLevelLineGraphy(board As Element, lineGraphy As GraphicsBlock _
                                             , colCrossGirder As Collection _
                                             , colCrossLGirder As Collection, xs As Double _
                                             , colCrossFloor As Collection, colCrossKPole As Collection _
                                             , colCrossQPole As Collection, colCrossTwall As Collection) As Collection
        Dim ResultCol As New Collection
        Dim boardUpHeight, boardDownHeight As Double
        boardUpHeight = 0
        boardDownHeight = 0
        ' The heights come back through the reference arguments; boardUpHeight is the level that
        ' non-unit-XS girders are moved to.
        GetBoardAbsoluteUDHeight(m_doc, board, boardUpHeight, boardDownHeight)
        ' The board's bottom area, passed to IsOverGraphy1 to decide whether pieces lying on a
        ' girder's or wall's path are dropped.
        Dim boardBottomObj As GraphicsBlock = GetBoardBottomAreaObj(board)
        '处理和梁的关系
#Region "处理梁关系"
        ' One GriderClass instance serves both girder loops; GetExtendGirderLocation receives each
        ' girder together with the whole collection it came from.
        Dim newGriderClass As New GriderClass
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girder As Element In colCrossGirder
                Dim girderUpheight As Integer = 0
                Dim girderDownheight As Integer = 0
                Dim g As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, girder)
                g = newGriderClass.GetExtendGirderLocation(g, girder, colCrossGirder)
                If Not g Is Nothing Then
                    ' A girder whose XS is 1 within 0.0001 takes its absolute heights directly;
                    ' that helper fills the bottom height first, then the top.
                    If Abs(GriderClass.GetGirderXS(g, girder) - 1) < 0.0001 Then
                        GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderDownheight, girderUpheight)
                        girderUpheight = Round(girderUpheight)
                        girderDownheight = Round(girderDownheight)
                    Else
                        ' For a model element OwnerViewId is invalid, so GetElement returns
                        ' Nothing and get_BoundingBox gives the model-space box; its Z values are
                        ' in feet, hence the 304.8 factor to millimetres.
                        Dim bbox As BoundingBoxXYZ = girder.get_BoundingBox(m_doc.GetElement(girder.OwnerViewId))
                        Dim girderMax As Double = bbox.Max.Z * 304.8
                        Dim girderMin As Double = bbox.Min.Z * 304.8
                        ' Despite its name, girderBottom is the box mid-height, and the girder
                        ' depth g1 is centred on it.
                        Dim girderBottom As Double = (girderMax + girderMin) / 2
                        Dim g1 As Integer = 0

                        ' Only the third argument, the depth, is wanted here; the literal 0 fills
                        ' the other slot.
                        GetGriderHeight(m_doc, girder, g1, 0, m_app)
                        g1 = Round(g1)
                        girderUpheight = Round(girderBottom + g1 / 2)
                        girderDownheight = Round(girderBottom - g1 / 2)
                        '切换标高
                        Dim deltaHeight = boardUpHeight - girderUpheight
                        girderUpheight = Round(girderUpheight + deltaHeight)
                        girderDownheight = Round(girderDownheight + deltaHeight)
                    End If

                    Dim girderLineDiameter As Integer = 0
                    Dim girderLineMaxGirder As Integer = 0
                    GetGriderHeight(m_doc, girder, 0, girderLineMaxGirder, m_app)
                    ' Half of the fourth GetGriderHeight value becomes the width handed to
                    ' GetAreaObj. Math.Round uses banker's rounding, so 451/2 = 225.5 rounds to
                    ' 226 but 449/2 = 224.5 rounds to 224.
                    girderLineDiameter = Round(girderLineMaxGirder / 2)
                    Dim tareaObj As GraphicsBlock = GetAreaObj(g, girderLineDiameter)
                    If Not tareaObj Is Nothing Then
                        '查找交点
                        Dim TempIntersestObj(-1) As CadLib.GraphicsBlock
                        ' TempIntersestObj starts as an empty array, not Nothing, so the Nothing
                        ' test below passes unless the overlay call clears it; an empty array just
                        ' makes the loops add nothing.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tareaObj, TempIntersestObj)
                        If Not TempIntersestObj Is Nothing Then
                            ' When IsOverGraphy1 holds for the board bottom and the girder area,
                            ' and the rule name contains 板构件, pieces for which IsOnObjPath is true
                            ' against the girder area are left out; otherwise every piece is kept.
                            If IsOverGraphy1(boardBottomObj, tareaObj) AndAlso PubModule.curCalcRuleName.Contains("板构件") Then
                                For Each inteObj As CadLib.GraphicsBlock In TempIntersestObj
                                    If Not IsOnObjPath(tareaObj, inteObj) Then
                                        ' Each piece gets its own LevelLineGraphy carrying the
                                        ' girder's heights and element, so one girder may
                                        ' contribute several entries.
                                        Dim data As New LevelLineGraphy
                                        data.lineGraphy = inteObj
                                        data.upheight = girderUpheight
                                        data.downheight = girderDownheight
                                        data.elem = girder
                                        ResultCol.Add(data)
                                    End If
                                Next
                            Else
                                For Each inteObj As CadLib.GraphicsBlock In TempIntersestObj
                                    Dim data As New LevelLineGraphy
                                    data.lineGraphy = inteObj
                                    data.upheight = girderUpheight
                                    data.downheight = girderDownheight
                                    data.elem = girder
                                    ResultCol.Add(data)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
#End Region
        '处理和边圈梁的关系
#Region "处理边圈梁关系"

        ' Ring girders go through the same steps as girders, including the shift to the board top.
        ' The only difference is that extension is computed against colCrossLGirder; apart from
        ' that, the two blocks are line-for-line the same.
        If Not colCrossLGirder Is Nothing AndAlso colCrossLGirder.Count > 0 Then
            For Each girder As Element In colCrossLGirder
                Dim girderUpheight As Integer = 0
                Dim girderDownheight As Integer = 0
                Dim g As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, girder)
                g = newGriderClass.GetExtendGirderLocation(g, girder, colCrossLGirder)
                If Not g Is Nothing Then
                    If Abs(GriderClass.GetGirderXS(g, girder) - 1) < 0.0001 Then
                        GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderDownheight, girderUpheight)
                        girderUpheight = Round(girderUpheight)
                        girderDownheight = Round(girderDownheight)
                    Else
                        Dim bbox As BoundingBoxXYZ = girder.get_BoundingBox(m_doc.GetElement(girder.OwnerViewId))
                        Dim girderMax As Double = bbox.Max.Z * 304.8
                        Dim girderMin As Double = bbox.Min.Z * 304.8
                        Dim girderBottom As Double = (girderMax + girderMin) / 2
                        Dim g1 As Integer = 0

                        GetGriderHeight(m_doc, girder, g1, 0, m_app)
                        g1 = Round(g1)
                        girderUpheight = Round(girderBottom + g1 / 2)
                        girderDownheight = Round(girderBottom - g1 / 2)
                        '切换标高
                        Dim deltaHeight = boardUpHeight - girderUpheight
                        girderUpheight = Round(girderUpheight + deltaHeight)
                        girderDownheight = Round(girderDownheight + deltaHeight)
                    End If

                    Dim girderLineDiameter As Integer = 0
                    Dim girderLineMaxGirder As Integer = 0
                    ' As in the girder block, the half-width here comes from the fourth argument
                    ' of GetGriderHeight.
                    GetGriderHeight(m_doc, girder, 0, girderLineMaxGirder, m_app)
                    girderLineDiameter = Round(girderLineMaxGirder / 2)
                    Dim tareaObj As GraphicsBlock = GetAreaObj(g, girderLineDiameter)
                    If Not tareaObj Is Nothing Then
                        '查找交点
                        Dim TempIntersestObj(-1) As CadLib.GraphicsBlock
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tareaObj, TempIntersestObj)
                        If Not TempIntersestObj Is Nothing Then
                            If IsOverGraphy1(boardBottomObj, tareaObj) AndAlso PubModule.curCalcRuleName.Contains("板构件") Then
                                For Each inteObj As CadLib.GraphicsBlock In TempIntersestObj
                                    If Not IsOnObjPath(tareaObj, inteObj) Then
                                        Dim data As New LevelLineGraphy
                                        data.lineGraphy = inteObj
                                        data.upheight = girderUpheight
                                        data.downheight = girderDownheight
                                        data.elem = girder
                                        ResultCol.Add(data)
                                    End If
                                Next
                            Else
                                For Each inteObj As CadLib.GraphicsBlock In TempIntersestObj
                                    Dim data As New LevelLineGraphy
                                    data.lineGraphy = inteObj
                                    data.upheight = girderUpheight
                                    data.downheight = girderDownheight
                                    data.elem = girder
                                    ResultCol.Add(data)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

#End Region


        '处理和楼板的关系
#Region "处理楼板关系"

        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each floor As Element In colCrossFloor
                ' floorxs stays 1 for family instances, so those are processed only when the
                ' board's own xs differs from 1.
                Dim floorxs As Double = 1
                '过滤真地梁
                If TypeOf floor Is FamilyInstance AndAlso ElevationLib.MemoryProperDataClass.GetComponentXS(m_doc, m_app, floor) <= 1 Then
                    Continue For
                End If
                If Not TypeOf floor Is FamilyInstance Then
                    floorxs = BoardClass.GetBoardXS(m_doc, m_app, floor, False)
                End If
                ' A floor is used only if the board's xs or the floor's XS departs from 1; when
                ' both are 1 within tolerance, the floor adds nothing. Example: xs = 1 with
                ' floorxs = 1.2 passes, while xs = 1 with floorxs = 1 is skipped.
                If Abs(xs - 1) > 0.0001 OrElse Abs(floorxs - 1) >= 0.0001 Then
                    Dim floorUpheight As Integer = 0
                    Dim floorDownheight As Integer = 0
                    ' A unit-XS floor, reached only because xs is not 1, uses absolute heights;
                    ' this helper fills the top first, unlike the girder helper.
                    If Abs(floorxs - 1) < 0.0001 Then
                        GetBoardAbsoluteUDHeight(m_doc, floor, floorUpheight, floorDownheight)
                        floorUpheight = Round(floorUpheight)
                        floorDownheight = Round(floorDownheight)
                    Else
                        '获取构件厚度
                        Dim type As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, floor)
                        Dim bbox As BoundingBoxXYZ = floor.get_BoundingBox(m_doc.GetElement(floor.OwnerViewId))
                        Dim floorMax As Double = bbox.Max.Z * 304.8
                        Dim floorMin As Double = bbox.Min.Z * 304.8
                        If type = 0 Then
                            floorUpheight = Round(floorMax)
                            floorDownheight = Round(floorMin)
                        Else
                            floorUpheight = Round((floorMax + floorMin + type) / 2)
                            floorDownheight = Round((floorMax + floorMin - type) / 2)
                        End If

                    End If
                    Dim floorBottomObj As GraphicsBlock = GetBoardBottomAreaObj(floor)
                    If Not floorBottomObj Is Nothing Then
                        '查找交点
                        Dim TempIntersestObj(-1) As CadLib.GraphicsBlock
                        ' Floor pieces are cut by the floor's bottom area and are all kept, with
                        ' no path filtering.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, floorBottomObj, TempIntersestObj)
                        If Not TempIntersestObj Is Nothing Then
                            For Each inteObj As CadLib.GraphicsBlock In TempIntersestObj
                                Dim data As New LevelLineGraphy
                                data.lineGraphy = inteObj
                                data.upheight = floorUpheight
                                data.downheight = floorDownheight
                                data.elem = floor
                                ResultCol.Add(data)
                            Next
                        End If
                    End If
                End If
            Next
        End If
#End Region

        '处理和构造柱的关系
#Region "处理和构造柱的关系"
        '查找构造柱
        If Not colCrossKPole Is Nothing AndAlso colCrossKPole.Count > 0 Then
            For Each elem As Element In colCrossKPole
                ' Pole heights stay as unrounded Doubles, unlike the girder and floor heights.
                Dim elemUpheight As Double = 0.0
                Dim elemDowheight As Double = 0.0
                GetPoleAbsoluteUDHeight(m_doc, elem, elemUpheight, elemDowheight)
                Dim elemBottomObj As CadLib.GraphicsBlock = Nothing
                ' The area block comes back through the last argument; a pole without one is
                ' skipped.
                GetComponentAreaGraphy(m_doc, m_app, elem, elemBottomObj)
                If Not elemBottomObj Is Nothing Then
                    Dim TempIntersestObj(-1) As CadLib.GraphicsBlock
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, elemBottomObj, TempIntersestObj)
                    If Not TempIntersestObj Is Nothing Then
                        For Each inteObj As CadLib.GraphicsBlock In TempIntersestObj
                            Dim data As New LevelLineGraphy
                            data.lineGraphy = inteObj
                            data.upheight = elemUpheight
                            data.downheight = elemDowheight
                            data.elem = elem
                            ResultCol.Add(data)
                        Next
                    End If
                End If
            Next
        End If
#End Region
        '处理和圈构造柱的关系
#Region "处理和圈构造柱的关系"
        '查找圈构造柱
        If Not colCrossQPole Is Nothing AndAlso colCrossQPole.Count > 0 Then
            ' The second pole collection is handled exactly like the first.
            For Each elem As Element In colCrossQPole
                Dim elemUpheight As Double = 0.0
                Dim elemDowheight As Double = 0.0
                GetPoleAbsoluteUDHeight(m_doc, elem, elemUpheight, elemDowheight)
                Dim elemBottomObj As CadLib.GraphicsBlock = Nothing
                GetComponentAreaGraphy(m_doc, m_app, elem, elemBottomObj)
                If Not elemBottomObj Is Nothing Then
                    Dim TempIntersestObj(-1) As CadLib.GraphicsBlock
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, elemBottomObj, TempIntersestObj)
                    If Not TempIntersestObj Is Nothing Then
                        For Each inteObj As CadLib.GraphicsBlock In TempIntersestObj
                            Dim data As New LevelLineGraphy
                            data.lineGraphy = inteObj
                            data.upheight = elemUpheight
                            data.downheight = elemDowheight
                            data.elem = elem
                            ResultCol.Add(data)
                        Next
                    End If
                End If
            Next
        End If
#End Region
        '处理和砖石墙的关系
#Region "处理砖石墙关系"

        If Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count > 0 Then
            For Each twall As Element In colCrossTwall
                Dim twallUpheight As Double = 0.0
                Dim twallDownheight As Double = 0.0
                ' Heights are read through the wall's own Document rather than m_doc.
                GetWallAbsoluteUDHeight(twall.Document, twall, twallUpheight, twallDownheight)
                Dim twallObj As GraphicsBlock = Nothing
                twallObj = GetWallGraphy(twall)
                If Not twallObj Is Nothing Then
                    Dim TempIntersestObj(-1) As CadLib.GraphicsBlock
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, twallObj, TempIntersestObj)
                    If Not TempIntersestObj Is Nothing Then
                        ' Unlike the girder filter, this one does not depend on the calculation
                        ' rule name: whenever IsOverGraphy1 holds for the board bottom and the
                        ' wall graphic, pieces on the wall's path are dropped.
                        If IsOverGraphy1(boardBottomObj, twallObj) Then
                            For Each inteObj As CadLib.GraphicsBlock In TempIntersestObj
                                If Not IsOnObjPath(twallObj, inteObj) Then
                                    Dim data As LevelLineGraphy
                                    data = New LevelLineGraphy
                                    data.lineGraphy = inteObj
                                    data.upheight = twallUpheight
                                    data.downheight = twallDownheight
                                    data.elem = twall
                                    ResultCol.Add(data)
                                End If
                            Next
                        Else
                            For Each inteObj As CadLib.GraphicsBlock In TempIntersestObj
                                Dim data As LevelLineGraphy
                                data = New LevelLineGraphy
                                data.lineGraphy = inteObj
                                data.upheight = twallUpheight
                                data.downheight = twallDownheight
                                data.elem = twall
                                ResultCol.Add(data)
                            Next
                        End If
                    End If
                End If
            Next
        End If
#End Region

        ' Items are LevelLineGraphy objects, and the Collection is 1-based as usual for VB
        ' collections.
        Return ResultCol
    End Function


#End Region
End Class
