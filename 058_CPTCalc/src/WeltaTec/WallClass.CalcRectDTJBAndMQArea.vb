' Computes two wall quantities for one Revit wall from its crossing elements. CalcRectDTJB keeps
' the colCrossDTJB elements that sit at the wall's base level and lie on the line of its outer or
' inner face. It clips each one to that face's area and sums the clipped lengths. Each clipped
' segment goes twice through GetWallModuleGirderBoardAreaByEntity, which fills ByRef deduction
' totals that are subtracted from length times height. GetMQArea projects a face of an element
' onto a local plane, cuts six tagged groups of crossing elements with it, and subtracts each
' group's overlap from the face area.
Imports CPTCalc
Imports System.Collections.ObjectModel
Imports System.Math

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Imports CADLib
Imports CADLib.CADOperation
Imports CADLib.Element_Renamed
Imports CADLib.FileOperation
Imports GraphicsMathLib
Imports GraphicsMathLib.BaseFacade
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.OverlayClass
Imports RevitGeometryLib
Imports RevitCXConversionLib


Imports ComponentLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports ValbetorLib


Namespace Global.WeltaTec
Partial Public Class WallClass
    Inherits WeltaTec.BaoWenDecorateBase

    Dim ply As Integer
    ''' <summary>
    ''' Integer field read by CalcRectDTJB as the face height; at its default of 0 the gross area is
    ''' zero or negative, so the result is only meaningful once it is set.
    ''' </summary>
    Dim height As Integer
#Region "窗台砖面"
#Region "一层的窗台砖面"
    ''' <summary>
    ''' Returns the net face area scaled by 1/1,000,000 and writes its breakdown to formula. The ply
    ''' parameter hides the ply field inside this function. Ids of counted elements are passed on to
    ''' col3DCheckId through the helper calls.
    ''' </summary>
    Private Function CalcRectDTJB(colCrossDTJB As Collection, isDedParallel1 As Boolean _
    , isDedParallel2 As Boolean, isDedParallel3 As Boolean, isDedUnparallel As Boolean _
    , isUltra As Boolean _
    , wallInterElem As TWallInterElem, colCrossTwall As Collection, colCrossGirder As Collection _
    , colCrossFloor As Collection, colYXParam As Collection, colLJYParam As Collection _
    , DTJBDoorWindowArea As Double _
    , Wall As Element, ply As Double, wallSideObjs As Collection,
    ByRef formula As String, ByRef col3DCheckId As Collection) As Double
        '矩形墙柱
        Dim DTJB_L As Double = 0 '内侧台阶板长度
        ' Both guards return before any geometry work. Indexes 1 and 2 below need at least two
        ' side objects, because a VB Collection is 1-based.
        If wallSideObjs Is Nothing OrElse wallSideObjs.Count = 0 Then Return 0
        If colCrossDTJB Is Nothing OrElse colCrossDTJB.Count = 0 Then Return 0
        Dim WallOutSideObj As GraphicsBlock = wallSideObjs(1) '外侧墙面
        Dim WallInSideObj As GraphicsBlock = wallSideObjs(2) '内侧墙面
        ' Wall and every element of colCrossDTJB must have a LocationCurve, or the CType casts
        ' throw InvalidCastException. The start point's Z serves as the base level for matching.
        Dim basePoint As Double = CType(Wall.Location, LocationCurve).Curve.GetEndPoint(0).Z
        ' Polyline sides are replaced by the GetIntOutWallObj1 result before their begin and end
        ' points are read below.
        If TypeOf WallOutSideObj Is PolyLineBlock Then
            WallOutSideObj = Me.GetIntOutWallObj1(CType(Wall, Autodesk.Revit.DB.Wall), WallOutSideObj)
        End If
        If TypeOf WallInSideObj Is PolyLineBlock Then
            WallInSideObj = Me.GetIntOutWallObj1(CType(Wall, Autodesk.Revit.DB.Wall), WallInSideObj)
        End If
        Dim outPtBeg As PointDouble = New PointDouble
        Dim outPtEnd As PointDouble = New PointDouble
        Dim inPtBeg As PointDouble = New PointDouble
        Dim inPtEnd As PointDouble = New PointDouble
        WallOutSideObj.GetBegEndPoint(outPtBeg, outPtEnd)
        WallInSideObj.GetBegEndPoint(inPtBeg, inPtEnd)
        Dim CGCondition As Double
        ' When isUltra is False, CGCondition stays 0 and the full height is used. Note that both
        ' helper calls always receive PubModule.CGCondition whatever isUltra is.
        If isUltra Then
            CGCondition = PubModule.CGCondition
        End If
        '需要计算的五个面积 带木砖的面积是三列梁板柱。
        '门窗洞口，室内地台，圈过梁梁底的，踢脚线底下的。
        Dim TJXArea, TJXAreaL, TJXAreaB1, TJXAreaZ1 As Double
        Dim LBAreaL, LBAreaB1, LBAreaQ As Double
        Dim KNDTAreaL, KNDTAreaB1, KNDTAreaQ As Double
        Dim DCSMWAreaL, DCSMWAreaB1, DCSMWAreaQ As Double
        Dim DLMZAreaL, DLMZAreaB1, DLMZAreaQ As Double
        Dim ltdbParentheses As Double
        TJXArea = 0
        KNDTAreaB1 = 0
        TJXAreaL = 0
        TJXAreaB1 = 0
        TJXAreaZ1 = 0
        LBAreaL = 0
        DCSMWAreaB1 = 0
        DLMZAreaB1 = 0
        LBAreaB1 = 0
        KNDTAreaL = 0
        DLMZAreaL = 0
        DCSMWAreaL = 0
        ltdbParentheses = 0
        LBAreaQ = 0
        KNDTAreaQ = 0
        DCSMWAreaQ = 0
        DLMZAreaQ = 0
        For Each elem As Element In colCrossDTJB
            Dim elemBasePoint As Double = CType(elem.Location, LocationCurve).Curve.GetEndPoint(0).Z
            ' Only elements whose start Z matches the wall's within PRECISION are measured; others
            ' at a different level are ignored.
            If Math.Abs(basePoint - elemBasePoint) < PRECISION Then
                Dim lineGraphy As CADLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, elem)
                Dim ltdbPtBeg As PointDouble = New PointDouble
                Dim ltdbPtEnd As PointDouble = New PointDouble
                If lineGraphy IsNot Nothing Then
                    lineGraphy.GetBegEndPoint(ltdbPtBeg, ltdbPtEnd)
                    ' An element collinear with the outer face line is clipped by the outer face
                    ' area. The inner test below runs independently, so one element can count on
                    ' both sides.
                    If ComponentMath.IsLineCantionLine(outPtBeg, outPtEnd, ltdbPtBeg, ltdbPtEnd, False) Then
                        '在同一条线上 --用区域搜索
                        Dim WallSideArea As GraphicsBlock = GetAreaObj(WallOutSideObj, CInt(ply))
                        ' Continue For skips the whole element, including the inner-side test,
                        ' when the outer area or overlay yields nothing.
                        If WallSideArea Is Nothing Then Continue For
                        Dim ltdbGraphys() As GraphicsBlock = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, WallSideArea, ltdbGraphys)
                        If ltdbGraphys Is Nothing Then Continue For
                        Dim collineGraphy As Collection
                        For Each graphy In ltdbGraphys
                            ' The gross length is the sum of the clipped pieces. For example,
                            ' pieces of 1800 and 1200 give DTJB_L = 3000.
                            DTJB_L += graphy.CalcLen
                            ' collineGraphy is reset for each segment and handed to both helper
                            ' calls for that same segment.
                            collineGraphy = Nothing
                            '第一列
                            GetWallModuleGirderBoardAreaByEntity(curEle, isDedParallel1, isDedParallel2, isDedParallel3 _
                            , isDedUnparallel, isUltra, PubModule.CGCondition, graphy, 1.0, colCrossTwall, wallInterElem.colInterYZL, wallInterElem.colInterPole, wallInterElem.colInterMCD, wallInterElem.listInterRFQPole _
                            , wallInterElem.colInterHJD _
                            , colCrossGirder, wallInterElem.listInterRFQGirder _
                            , Nothing, Nothing, Nothing, Nothing, collineGraphy, LBAreaB1, KNDTAreaB1, DCSMWAreaB1, DLMZAreaB1 _
                            , LBAreaL, KNDTAreaL, DCSMWAreaL, DLMZAreaL, ltdbParentheses, 0, 0, 0, 0 _
                            , New Collection, col3DCheckId, TJXAreaL, wallInterElem.colInterYZQ, TJXAreaZ1, wallInterElem.colInterYZB _
                            , TJXAreaB1, TJXArea, wallInterElem.colInterYZZ)
                            '第二列
                            GetWallModuleGirderBoardAreaByEntity(curEle, isDedParallel1, isDedParallel2, isDedParallel3, True _
                            , isUltra, PubModule.CGCondition, graphy, 1.0, colCrossTwall, wallInterElem.colInterYZL, wallInterElem.colInterPole, wallInterElem.colInterMCD, wallInterElem.listInterRFQPole _
                            , wallInterElem.colInterHJD _
                            , colCrossGirder, wallInterElem.listInterRFQGirder _
                            , colCrossFloor, wallInterElem.colInterStairsLanding _
                            , colYXParam, colLJYParam, collineGraphy, 0, 0, 0, 0 _
                            , 0, 0, 0, 0, 0, LBAreaQ, KNDTAreaQ, DCSMWAreaQ, DLMZAreaQ, col3DCheckId _
                            , New Collection, 0, wallInterElem.colInterYZQ _
                            , 0, wallInterElem.colInterYZB, 0, 0, wallInterElem.colInterYZZ)
                        Next
                    End If
                    ' This repeats the outer-face logic for the inner face, using the inner begin
                    ' and end points and the inner side area.
                    If ComponentMath.IsLineCantionLine(inPtBeg, inPtEnd, ltdbPtBeg, ltdbPtEnd, False) Then

                        Dim WallSideArea As GraphicsBlock = GetAreaObj(WallInSideObj, CInt(ply))
                        If WallSideArea Is Nothing Then Continue For
                        Dim ltdbGraphys() As GraphicsBlock = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, WallSideArea, ltdbGraphys)
                        If ltdbGraphys IsNot Nothing Then
                            Dim collineGraphy As Collection
                            For Each graphy In ltdbGraphys
                                DTJB_L += graphy.CalcLen
                                collineGraphy = Nothing
                                '第一列
                                GetWallModuleGirderBoardAreaByEntity(curEle, isDedParallel1, isDedParallel2, isDedParallel3 _
                                , isDedUnparallel, isUltra, PubModule.CGCondition, graphy, 1.0, colCrossTwall, wallInterElem.colInterYZL, wallInterElem.colInterPole, wallInterElem.colInterMCD, wallInterElem.listInterRFQPole _
                                , wallInterElem.colInterHJD _
                                , colCrossGirder, wallInterElem.listInterRFQGirder _
                                , Nothing, Nothing, Nothing, Nothing, collineGraphy, LBAreaB1, KNDTAreaB1, DCSMWAreaB1, DLMZAreaB1 _
                                , LBAreaL, KNDTAreaL, DCSMWAreaL, DLMZAreaL, ltdbParentheses, 0, 0, 0, 0 _
                                , New Collection, col3DCheckId, TJXAreaL, wallInterElem.colInterYZQ, TJXAreaZ1, wallInterElem.colInterYZB _
                                , TJXAreaB1, TJXArea, wallInterElem.colInterYZZ)

                                '第二列
                                GetWallModuleGirderBoardAreaByEntity(curEle, isDedParallel1, isDedParallel2, isDedParallel3, True _
                                , isUltra, PubModule.CGCondition, graphy, 1.0, colCrossTwall, wallInterElem.colInterYZL, wallInterElem.colInterPole, wallInterElem.colInterMCD, wallInterElem.listInterRFQPole _
                                , wallInterElem.colInterHJD _
                                , colCrossGirder, wallInterElem.listInterRFQGirder _
                                , colCrossFloor, wallInterElem.colInterStairsLanding _
                                , colYXParam, colLJYParam, collineGraphy, 0, 0, 0, 0 _
                                , 0, 0, 0, 0, 0, LBAreaQ, KNDTAreaQ, DCSMWAreaQ, DLMZAreaQ, col3DCheckId _
                                , New Collection, 0, wallInterElem.colInterYZQ _
                                , 0, wallInterElem.colInterYZB, 0, 0, wallInterElem.colInterYZZ)
                            Next
                        End If
                    End If
                End If
            End If
        Next
        ' Lengths are divided by 1000 and areas by 1000 twice, matching the scaling of the
        ' returned value.
        formula = "单侧长度=" & CTDbl(DTJB_L / 1000) & "；墙体高度=" & CTDbl((height - CGCondition) / 1000) & "；梁截面积=" & CTDbl(TJXArea / 1000 / 1000) & _
            "；礅计=" & CTDbl(KNDTAreaB1 / 1000 / 1000) & "；矩形梁矩形柱=" & CTDbl(TJXAreaL / 1000 / 1000) _
            & "；设备带槽=" & CTDbl(TJXAreaB1 / 1000 / 1000) & "；带木砖=" & CTDbl(TJXAreaZ1 / 1000 / 1000) & "；圈梁=" & CTDbl(LBAreaL / 1000 / 1000) _
            & "；柱=" & CTDbl(DCSMWAreaB1 / 1000 / 1000) & "；现浇构件=" & CTDbl(DLMZAreaB1 / 1000 / 1000) & "；大角窗=" & CTDbl(LBAreaB1 / 1000 / 1000) _
            & "；带木砖=" & CTDbl(DCSMWAreaL / 1000 / 1000) & "；圈梁=" & CTDbl(ltdbParentheses / 1000 / 1000) & "；梁=" & CTDbl(KNDTAreaL / 1000 / 1000) _
            & "；现浇构件=" & CTDbl(DLMZAreaL / 1000 / 1000) & "；扶手=" & CTDbl(LBAreaQ / 1000 / 1000) & "；带木砖=" & CTDbl(KNDTAreaQ / 1000 / 1000) _
            & "；圈梁=" & CTDbl(DCSMWAreaQ / 1000 / 1000) & "；下实=" & CTDbl(DLMZAreaQ / 1000 / 1000) & "；扣洞面积=" & CTDbl(DTJBDoorWindowArea / 1000 / 1000)
        ' Net area equals length times (height − CGCondition), minus every deduction total and the
        ' door/window area, divided by 1,000,000. For example, with DTJB_L 3000, height 2800,
        ' CGCondition 0 and deductions of 400,000, the result is (8,400,000 − 400,000)/1,000,000 =
        ' 8.0.
        Return (DTJB_L * (height - CGCondition) - TJXArea - KNDTAreaB1 - TJXAreaL - TJXAreaB1 - TJXAreaZ1 - LBAreaL - DCSMWAreaB1 _
        - DLMZAreaB1 - LBAreaB1 - DCSMWAreaL - ltdbParentheses - KNDTAreaL - DLMZAreaL - LBAreaQ - KNDTAreaQ - DCSMWAreaQ _
        - DLMZAreaQ - DTJBDoorWindowArea) / 1000 / 1000
    End Function
#End Region
#End Region

#Region "墙模板"
    ''' <summary>
    ''' Computes the formwork face area of elem net of crossing elements and stores formula and
    ''' result in calcResult. On early exit calcResult is left unchanged.
    ''' </summary>
    Private Sub GetMQArea(elem As Element, colCrossPole As Collection, colCrossWall As Collection, colCrossGirder As Collection _
    , colCrossBoard As Collection, colCrossQF As Collection, colCrossMCD As Collection, ByRef calcResult As CalcResult, ByRef col3DCheckId As Collection)
        ' facePtArr holds the curves bounding the chosen face. An empty or missing face ends the
        ' call.
        Dim facePtArr = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, elem, False)
        If facePtArr Is Nothing OrElse facePtArr.Count = 0 Then Exit Sub
        Dim allCrossSolid As New Collection
        Dim yOZAxisX As Line = Nothing
        Dim yOZAxisY As Line = Nothing
        Dim yOZOriginPt As XYZ = Nothing
        Dim yOZVectorX As XYZ = Nothing
        Dim yOZVectorY As XYZ = Nothing
        Dim yOZxyAngle As Double = 0
        Dim yOZyzAngle As Double = 0
        Dim yOZxyzAngle As String = "xy"
        Dim accessPlane As New MTJClass.AxisInformation
        ' This builds a local 2D frame on the face. If that fails nothing is computed, and
        ' accessPlane is what later maps 3D cuts and the face into one plane.
        If Not CalcGeometry3D.GetRelativeCoordinate(facePtArr, yOZAxisX, yOZAxisY, yOZOriginPt, yOZVectorX, yOZVectorY, yOZxyzAngle) Then Exit Sub
        accessPlane.axisX = yOZAxisX
        accessPlane.axisY = yOZAxisY
        accessPlane.originPt = yOZOriginPt
        accessPlane.vectorX = yOZVectorX
        accessPlane.vectorY = yOZVectorY
        ' yOZyzAngle and yOZxyAngle are never changed after declaration, so both references are
        ' stored as 0.
        accessPlane.yRef = yOZyzAngle
        accessPlane.xRef = yOZxyAngle
        accessPlane.xyzRef = yOZxyzAngle
        '获取表面法向量
        Dim vz As XYZ = XYZ.BasisZ
        Dim zBasePt As XYZ = XYZ.BasisZ
        If facePtArr.Count >= 2 Then
            Dim curve1 As Curve = facePtArr.Item(1)
            Dim pt1 As XYZ = curve1.GetEndPoint(0)
            zBasePt = curve1.GetEndPoint(0)
            Dim pt2 As XYZ = curve1.GetEndPoint(1)
            Dim line1 As Line = Line.CreateBound(pt1, pt2)
            ' Items 2 through Count−1 are compared with item 1. AngleTo returns values from 0 to
            ' π, so both ends of that range count as parallel. The first non-parallel pair gives
            ' the normal through its cross product.
            For curveIndex = 2 To facePtArr.Count - 1
                Dim curve2 As Curve = facePtArr.Item(curveIndex)
                Dim stPt As XYZ = curve2.GetEndPoint(0)
                Dim edPt As XYZ = curve2.GetEndPoint(1)
                Dim line2 As Line = Line.CreateBound(stPt, edPt)
                If Abs(line1.Direction.AngleTo(line2.Direction) - Math.PI) < PRECISION OrElse Abs(line1.Direction.AngleTo(line2.Direction)) < PRECISION Then Continue For
                vz = line1.Direction.CrossProduct(line2.Direction)
                Exit For
            Next
        End If
        ' Two planes through the same point with opposite normals are passed together, so both
        ' sides of the face are available to GetPlaneCutSolid.
        Dim partPlane As Plane = RevitLib.RevitVersionClass.NewPlane(vz, zBasePt)
        Dim partPlane1 As Plane = RevitLib.RevitVersionClass.NewPlane(vz * -1, zBasePt)
        Dim crossOverObjs As List(Of BasicOverObjClass1) = Nothing
        ''柱子
        Dim colCrossSolidPoleInfo As New List(Of SolidInfo)
        '获得相交柱的相交实体
        GetPlaneCutSolid(partPlane, partPlane1, colCrossPole, colCrossSolidPoleInfo, allCrossSolid)
        ' The number passed becomes the priority of the overlap pieces: 1 for columns, 2 for
        ' walls, 3 for girders, 4 for boards, 5 for railings and 6 for doors/windows. All of them
        ' land in the one crossOverObjs list.
        GetAreaParam(partPlane, colCrossSolidPoleInfo, accessPlane, 1, crossOverObjs)
        ''墙
        Dim colCrossSolidWallInfo As New List(Of SolidInfo)
        '获得相交墙的相交实体
        GetPlaneCutSolid(partPlane, partPlane1, colCrossWall, colCrossSolidWallInfo, allCrossSolid)
        GetAreaParam(partPlane, colCrossSolidWallInfo, accessPlane, 2, crossOverObjs)
        ''梁
        Dim colCrossSolidGirderInfo As New List(Of SolidInfo)
        '获得相交梁的相交实体
        GetPlaneCutSolid(partPlane, partPlane1, colCrossGirder, colCrossSolidGirderInfo, allCrossSolid)
        GetAreaParam(partPlane, colCrossSolidGirderInfo, accessPlane, 3, crossOverObjs)

        ''板
        Dim colCrossSolidBoardInfo As New List(Of SolidInfo)
        '获得相交板的相交实体
        GetPlaneCutSolid(partPlane, partPlane1, colCrossBoard, colCrossSolidBoardInfo, allCrossSolid)
        GetAreaParam(partPlane, colCrossSolidBoardInfo, accessPlane, 4, crossOverObjs)
        ''栏杆扶手
        Dim colCrossSolidQFInfo As New List(Of SolidInfo)
        '获得相交栏杆扶手的相交实体
        GetPlaneCutSolid(partPlane, partPlane1, colCrossQF, colCrossSolidQFInfo, allCrossSolid)
        GetAreaParam(partPlane, colCrossSolidQFInfo, accessPlane, 5, crossOverObjs)

        ''门窗
        Dim colCrossSolidMCDInfo As New List(Of SolidInfo)
        '获得相交门窗的相交实体
        GetPlaneCutSolidMCD(partPlane, partPlane1, colCrossMCD, colCrossSolidMCDInfo, allCrossSolid)
        GetAreaParam(partPlane, colCrossSolidMCDInfo, accessPlane, 6, crossOverObjs)
        '获得当前墙对象的面域
        Dim facegraphs() As GraphicsWithHole = Nothing
        ' The face curves are converted into planar regions with holes in the accessPlane frame,
        ' the same frame used for the cut pieces.
        CalcTransform.TransformFaceToAreaGraphy(facePtArr, accessPlane, facegraphs)
        Dim wallArea As Double = 0
        Dim gzArea As Double = 0
        Dim girArea As Double = 0
        Dim boardArea As Double = 0
        Dim accessArea As Double = 0
        Dim rfqArea As Double = 0
        Dim mcdArea As Double = 0
        If facegraphs Is Nothing Then Exit Sub
        For Each graphWithhole In facegraphs
            ' Each region's area is counted even when there are no crossing pieces to subtract.
            wallArea += graphWithhole.CalcArea / 1000 / 1000
            If crossOverObjs Is Nothing OrElse crossOverObjs.Count = 0 Then Continue For
            Dim basicOverEntity As New BasicOverObjClass1
            basicOverEntity.priority = 0
            basicOverEntity.obj = graphWithhole
            Dim overEntity As List(Of BasicOverObjClass) = Nothing
            ' The region is given priority 0 and intersected with the tagged pieces. Each returned
            ' piece keeps the tag of its source group.
            GetModuleOverObj(basicOverEntity, crossOverObjs, overEntity)
            If overEntity Is Nothing OrElse overEntity.Count = 0 Then Continue For
            For Each overobj In overEntity
                Dim area As Double = overobj.obj.CalcArea / 1000 / 1000
                ' Tags are summed in order: 1 into gzArea, 2 into girArea, 3 into boardArea, 4
                ' into accessArea, 5 into rfqArea and 6 into mcdArea. The formula prints them in
                ' that same order.
                Select Case overobj.priority
                    Case 1
                        gzArea += area
                    Case 2
                        girArea += area
                    Case 3
                        boardArea += area
                    Case 4
                        accessArea += area
                    Case 5
                        rfqArea += area
                    Case 6
                        mcdArea += area
                End Select
                '记录构件ID
                If Not col3DCheckId.Contains(overobj.id.ToString) Then
                    col3DCheckId.Add(overobj.id, overobj.id.ToString)
                End If
            Next
        Next
        calcResult.formula = "墙面积=" & CTDbl(wallArea) & "；柱=" & CTDbl(gzArea) _
        & "；墙=" & CTDbl(girArea) & "；梁=" & CTDbl(boardArea) _
        & "；板=" & CTDbl(accessArea) & "；扶手=" & CTDbl(rfqArea) _
        & "；门窗=" & CTDbl(mcdArea)
        ' Net area is the face area minus all six groups. For example, 12.0 − 0.5 (column) − 2.1
        ' (door) = 9.4.
        calcResult.result = wallArea - gzArea - girArea - boardArea - accessArea - rfqArea - mcdArea
    End Sub

#End Region


End Class
End Namespace
