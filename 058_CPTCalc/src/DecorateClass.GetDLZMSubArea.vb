' Measures how much of one face of an element's solid is overlapped by each class of neighbouring
' element, works out door, window and opening areas cut by a vertical band over plan lines, and
' splits element solids into the part inside a host solid and the part outside it. GetDLZMSubArea
' splits each neighbour class against the solid with GetInterAndDiffSolid. It then flattens the
' face into 2D regions and passes those regions, with the split pieces, through GetAreaGraphyParam
' and GetModuleOverObj. The areas are summed per priority code into one decSubAreaInfo, and the
' ids of the counted pieces go into the caller's collection. CalcCGDoorWidthHeight adds its areas
' into the caller's ByRef Area, and GetInterAndDiffSolidL fills caller-owned lists and logs
' failures to a caller-owned collection.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CptLib
Imports MTJClass
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' 获取地梁地面面层面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="curSolid"></param>
    ''' <param name="curFace"></param>
    ''' <param name="decInterElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDLZMSubArea(ByVal elem As Element, ByVal curSolid As Solid, ByVal curFace As Face, ByVal decInterElem As decInterElem, ByVal col3DCheckId As Collection, ByVal countItem As String) As decSubAreaInfo
        ' The result starts with every area at its default and is returned unchanged when the face
        ' is missing, is not planar, has no local frame or yields no region.
        Dim subAreaInfo As New decSubAreaInfo
        If curFace Is Nothing Then Return subAreaInfo
        '计算相交立柱，梁，墙
        Dim dicInterZmSolid As New List(Of SolidInfo)
        ' Each neighbour class is split against curSolid into an "inter" list and a "diff" list.
        ' The fifteen calls all share colInterZmEle as one collection, and this method does not
        ' read it afterwards.
        Dim dicDiffZmSolid As New List(Of SolidInfo)
        Dim colInterZmEle As New Collection
        GetInterAndDiffSolid(curSolid, decInterElem.colInterZm, dicInterZmSolid, dicDiffZmSolid, colInterZmEle)
        Dim dicInterPoleSolid As New List(Of SolidInfo)
        Dim dicDiffPoleSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterPole, dicInterPoleSolid, dicDiffPoleSolid, colInterZmEle)

        Dim dicInterTWallSolid As New List(Of SolidInfo)
        Dim dicDiffTWallSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterTWall, dicInterTWallSolid, dicDiffTWallSolid, colInterZmEle)

        Dim dicInterBoardSolid As New List(Of SolidInfo)
        Dim dicDiffBoardSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterBoard, dicInterBoardSolid, dicDiffBoardSolid, colInterZmEle)

        Dim dicInterGirderSolid As New List(Of SolidInfo)
        Dim dicDiffGirderSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterGirder, dicInterGirderSolid, dicDiffGirderSolid, colInterZmEle)

        Dim dicInterFlSolid As New List(Of SolidInfo)
        Dim dicDiffFlSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterFl, dicInterFlSolid, dicDiffFlSolid, colInterZmEle)

        Dim qtgaInterLBSolid As New List(Of SolidInfo)
        Dim qtgaDiffLBSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterLB, qtgaInterLBSolid, qtgaDiffLBSolid, colInterZmEle)

        Dim qtgaInterQWallSolid As New List(Of SolidInfo)
        Dim qtgaDiffQWallSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterQWall, qtgaInterQWallSolid, qtgaDiffQWallSolid, colInterZmEle)
        '通体圆柱
        Dim qtgaInterTYTGSolid As New List(Of SolidInfo)
        Dim qtgaDiffTYTGSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterTYTG, qtgaInterTYTGSolid, qtgaDiffTYTGSolid, colInterZmEle)
        '砖垛
        Dim qtgaInterZDSolid As New List(Of SolidInfo)
        Dim qtgaDiffZDSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterYX, qtgaInterZDSolid, qtgaDiffZDSolid, colInterZmEle)
        '砌体柱
        Dim qtgaInterQTZSolid As New List(Of SolidInfo)
        Dim qtgaDiffQTZSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterKTB, qtgaInterQTZSolid, qtgaDiffQTZSolid, colInterZmEle)
        '构造柱
        Dim GzzInterSolid As New List(Of SolidInfo)
        Dim GzzDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterGL, GzzInterSolid, GzzDiffSolid, colInterZmEle)
        '砌体墙
        Dim QTQInterSolid As New List(Of SolidInfo)
        Dim QTQDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterCT, QTQInterSolid, QTQDiffSolid, colInterZmEle)
        '砖垛
        Dim ZDInterSolid As New List(Of SolidInfo)
        Dim ZDDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterYP, ZDInterSolid, ZDDiffSolid, colInterZmEle)
        '坡道
        Dim KCInterSolid As New List(Of SolidInfo)
        Dim KCDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(curSolid, decInterElem.ColInterRampway, KCInterSolid, KCDiffSolid, colInterZmEle)

        Dim StartLocLine As Line = Nothing
        Dim EndLocLine As Line = Nothing
        Dim originPtLine As XYZ = Nothing
        Dim vectorXLine As XYZ = Nothing
        Dim vectorYLine As XYZ = Nothing
        ' YRefLine and XRefLine stay zero; they are only copied into the axis information below.
        Dim YRefLine As Double = 0
        Dim XRefLine As Double = 0
        ' The reference string comes from a lookup call and is passed to GetRelativeCoordinate
        ' unchanged.
        Dim refXYZLine As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)

        Dim ConstructionAxisInfo As New AxisInformation
        If TypeOf curFace Is PlanarFace Then
            Dim isDZM As Boolean = False
            ' A face counts as horizontal when its normal at the parameter midpoint (0.5, 0.5)
            ' points straight up or down within PRECISION; for example Z = 0.9999 passes if
            ' PRECISION is above 0.0001. Only that one sample point is checked.
            If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                '   面层
                isDZM = True
            End If
            ' The local frame is computed for horizontal and non-horizontal faces alike, so a
            ' failure here returns an empty result even for a horizontal face.
            If Not CalcGeometry3D.GetRelativeCoordinate(curFace, _
                               StartLocLine, EndLocLine, originPtLine, _
                               vectorXLine, vectorYLine, refXYZLine) Then Return subAreaInfo
            ConstructionAxisInfo.axisX = StartLocLine
            ConstructionAxisInfo.axisY = EndLocLine
            ConstructionAxisInfo.originPt = originPtLine
            ConstructionAxisInfo.vectorX = vectorXLine
            ConstructionAxisInfo.vectorY = vectorYLine
            ConstructionAxisInfo.yRef = YRefLine
            ConstructionAxisInfo.xRef = XRefLine
            ConstructionAxisInfo.xyzRef = refXYZLine

            Dim grapyArr() As GraphicsWithHole = Nothing

            ' Horizontal faces are turned into plan regions directly; any other face needs the
            ' constructed axis frame to be flattened into 2D.
            If isDZM Then
                CalcTransform.TransformFaceToAreaGraphy(curFace, grapyArr)
            Else
                CalcTransform.TransformFaceToAreaGraphy(curFace, ConstructionAxisInfo, grapyArr)
            End If
            If grapyArr Is Nothing Then Return subAreaInfo
            ' Each region of the face (an outline with its holes) is processed on its own, and its
            ' results add into the same totals.
            For Each onceArea As GraphicsWithHole In grapyArr
                Dim outLiList As List(Of BasicOverObjClass1) = Nothing
                ' Each call appends overlapping pieces to outLiList, tagged with the priority code
                ' given as the second-to-last argument; codes 1 to 15 match the Select Case below.
                ' The calls with codes 2, 3, 12 and 13 pass only the outside parts, while the
                ' others also pass the inside parts.
                GetAreaGraphyParam(onceArea, curFace, isDZM, dicDiffZmSolid, dicInterZmSolid, ConstructionAxisInfo, 1, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, dicDiffPoleSolid, ConstructionAxisInfo, 2, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, dicDiffTWallSolid, ConstructionAxisInfo, 3, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, dicDiffBoardSolid, dicInterBoardSolid, ConstructionAxisInfo, 4, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, dicDiffGirderSolid, dicInterGirderSolid, ConstructionAxisInfo, 5, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, dicDiffFlSolid, dicInterFlSolid, ConstructionAxisInfo, 6, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, qtgaDiffLBSolid, qtgaInterLBSolid, ConstructionAxisInfo, 7, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, qtgaDiffQWallSolid, qtgaInterQWallSolid, ConstructionAxisInfo, 8, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, qtgaDiffTYTGSolid, qtgaInterTYTGSolid, ConstructionAxisInfo, 9, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, qtgaDiffZDSolid, qtgaInterZDSolid, ConstructionAxisInfo, 10, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, qtgaDiffQTZSolid, qtgaInterQTZSolid, ConstructionAxisInfo, 11, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, GzzDiffSolid, ConstructionAxisInfo, 12, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, QTQDiffSolid, ConstructionAxisInfo, 13, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, ZDDiffSolid, ZDInterSolid, ConstructionAxisInfo, 14, outLiList)
                GetAreaGraphyParam(onceArea, curFace, isDZM, KCDiffSolid, KCInterSolid, ConstructionAxisInfo, 15, outLiList)

                ' A region that no neighbouring element touches adds nothing and records no id.
                If outLiList Is Nothing OrElse outLiList.Count = 0 Then Continue For
                '计算面积作业分类
                Dim onceBasicOverObjClass As New BasicOverObjClass1
                ' The region itself enters as priority 0, so GetModuleOverObj can compare each
                ' neighbour piece (priority 1 or more) against it.
                onceBasicOverObjClass.priority = 0
                onceBasicOverObjClass.obj = onceArea
                Dim moduleOverObj As List(Of BasicOverObjClass) = Nothing

                GetModuleOverObj(onceBasicOverObjClass, _
                                outLiList, moduleOverObj)
                If moduleOverObj Is Nothing OrElse moduleOverObj.Count = 0 Then Continue For

                For Each onceCountBasicOverObjClass As BasicOverObjClass In moduleOverObj
                    ' CalcArea is divided by 1,000,000; for example 2,500,000 becomes 2.5. A
                    ' result piece whose priority is outside 1 to 15 adds no area, but its id is
                    ' still recorded below.
                    Dim newArea As Double = onceCountBasicOverObjClass.obj.CalcArea / 1000 / 1000
                    Select Case onceCountBasicOverObjClass.priority
                        Case 1
                            subAreaInfo.InterZmArea += newArea
                        Case 2
                            subAreaInfo.InterPoleArea += newArea
                        Case 3
                            subAreaInfo.InterTWallArea += newArea
                        Case 4
                            subAreaInfo.InterBoardArea += newArea
                        Case 5
                            subAreaInfo.InterGirderArea += newArea
                        Case 6
                            subAreaInfo.InterFlArea += newArea
                        Case 7
                            subAreaInfo.InterLBArea += newArea
                        Case 8
                            subAreaInfo.InterQWallArea += newArea
                        Case 9
                            subAreaInfo.InterTYTGArea += newArea
                        Case 10
                            subAreaInfo.InterYXArea += newArea
                        Case 11
                            subAreaInfo.InterKTBArea += newArea
                        Case 12
                            subAreaInfo.InterGLArea += newArea
                        Case 13
                            subAreaInfo.InterCTArea += newArea
                        Case 14
                            subAreaInfo.InterYPArea += newArea
                        Case 15
                            subAreaInfo.InterRampwayArea += newArea
                    End Select
                    ' The id string is the key. Checking first avoids the error Collection.Add
                    ' raises on a duplicate key, so each id is stored once across all faces and
                    ' calls that share col3DCheckId.
                    If Not (col3DCheckId.Contains(onceCountBasicOverObjClass.id.ToString)) Then
                        col3DCheckId.Add(onceCountBasicOverObjClass.id, onceCountBasicOverObjClass.id.ToString, Nothing, Nothing)
                    End If
                Next
            Next
        End If
        Return subAreaInfo
    End Function
    ''' <summary>
    ''' 计算疏散出口宽度和高度
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colXfLine"></param>
    ''' <param name="colCrossMCD"></param>
    ''' <remarks></remarks>
    Private Sub CalcCGDoorWidthHeight(ByVal elem As Element, ByVal AddHeight As Double, _
                                   ByVal colXfLine As Collection, _
                                   ByVal colCrossMCD As Collection, ByRef Area As Double)
        ' Nothing is added when there are no crossing doors, windows or openings. Area is never
        ' reset, so the caller's starting value is kept and only increased.
        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count <> 0 Then
            Dim winGraphy As CadLib.GraphicsBlock = Nothing
            Dim winElem As Element = Nothing
            Dim CrossBg As Double = 0
            Dim CrossEd As Double = 0
            ' The band's base is the bottom elevation read for curEle, lowered by 2, and its top
            ' is that base plus AddHeight. For example, a bottom of 3000 gives 2998, and with
            ' AddHeight 2100 the top is 5098.
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, CrossBg, CrossEd)
            CrossBg = CrossBg - 2
            CrossEd = CrossBg + AddHeight
            ' Each plan line or polyline in colXfLine is tested against every item in colCrossMCD.
            For Each onceXFGraphy As GraphicsBlock In colXfLine
                Dim curCrossMCDArr As CurveArray = Nothing
                ' For a polyline, a vertical rectangle is built between its end points, from
                ' CrossBg up to CrossEd. Dividing by 304.8 turns millimetres into Revit's internal
                ' feet. For other block types curCrossMCDArr stays Nothing, and the
                ' non-rectangular branch below is skipped.
                If TypeOf onceXFGraphy Is PolyLineBlock Then
                    Dim polyBeg As PointDouble = New PointDouble
                    Dim polyEnd As PointDouble = New PointDouble
                    onceXFGraphy.GetBegEndPoint(polyBeg, polyEnd)
                    Dim lineDown As Line = Line.CreateBound(New XYZ(polyBeg.X / 304.8, polyBeg.Y / 304.8, CrossBg / 304.8), New XYZ(polyEnd.X / 304.8, polyEnd.Y / 304.8, CrossBg / 304.8))
                    Dim lineUp As Line = Line.CreateBound(New XYZ(polyBeg.X / 304.8, polyBeg.Y / 304.8, CrossEd / 304.8), New XYZ(polyEnd.X / 304.8, polyEnd.Y / 304.8, CrossEd / 304.8))
                    Dim beginOnceXFLine As Line = Line.CreateBound(New XYZ(polyBeg.X / 304.8, polyBeg.Y / 304.8, CrossBg / 304.8), New XYZ(polyBeg.X / 304.8, polyBeg.Y / 304.8, CrossEd / 304.8))
                    Dim endOnceXFLine As Line = Line.CreateBound(New XYZ(polyEnd.X / 304.8, polyEnd.Y / 304.8, CrossBg / 304.8), New XYZ(polyEnd.X / 304.8, polyEnd.Y / 304.8, CrossEd / 304.8))
                    curCrossMCDArr = New CurveArray
                    ' Edges are appended as top, start side, bottom, end side. The normal search
                    ' below relies on the first edge being horizontal and the second vertical.
                    curCrossMCDArr.Append(lineUp)
                    curCrossMCDArr.Append(beginOnceXFLine)
                    curCrossMCDArr.Append(lineDown)
                    curCrossMCDArr.Append(endOnceXFLine)
                End If
                Dim onceDoorCount As Integer = colCrossMCD.Count
                For onceindex As Integer = 1 To onceDoorCount
                    Dim mdbase As Element = Nothing
                    ' The host is taken from family instances and openings; for any other item it
                    ' stays Nothing.
                    If TypeOf colCrossMCD.Item(onceindex) Is FamilyInstance Then
                        mdbase = (CType(colCrossMCD.Item(onceindex), FamilyInstance).Host)
                    ElseIf TypeOf colCrossMCD.Item(onceindex) Is Opening Then
                        mdbase = (CType(colCrossMCD.Item(onceindex), Opening).Host)
                    End If
                    Dim ElementBottom As Double = 0
                    Dim ElementTop As Double = 0
                    ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, colCrossMCD.Item(onceindex), _
                                                                                ElementBottom, ElementTop)
                    Dim winEquHeight As Integer = 0
                    ' Elevations are truncated to integers. IsCross reports whether the band and
                    ' the item's vertical extent overlap, and it sets winEquHeight to the overlap
                    ' height, which is later used as the area's height.
                    If GraphicsMathLib.BaseGraphy.IsCross(CType(CrossEd, Integer), CType(CrossBg, Integer), _
                                                          CType(ElementBottom, Integer), CType(ElementTop, Integer), winEquHeight) Then
                        ' Items without a host are handled only when they are walls.
                        If Not mdbase Is Nothing OrElse TypeOf colCrossMCD.Item(onceindex) Is Wall Then
                            '获取墙厚
                            Dim onceXFDoorHeight As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, mdbase)
                            If TypeOf colCrossMCD.Item(onceindex) Is Wall Then
                                ' The item's plan shape comes from the wall's location, from the
                                ' opening, or from the door or window; items with no shape are
                                ' skipped.
                                winGraphy = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD.Item(onceindex))
                            ElseIf TypeOf colCrossMCD.Item(onceindex) Is Opening Then
                                winGraphy = GraphicsMathLib.BaseGraphy.ConstructHoleLocation(m_doc, colCrossMCD.Item(onceindex))
                            Else
                                winGraphy = GraphicsMathLib.BaseGraphy.ConstructDoorWindowLocation(m_doc, colCrossMCD.Item(onceindex))
                            End If

                            If winGraphy Is Nothing Then
                                Continue For
                            Else
                                winElem = colCrossMCD.Item(onceindex)
                            End If
                            Dim areaGraphy As GraphicsBlock = GraphicsMathLib.BaseGraphy.GetAreaObj(winGraphy, CType(onceXFDoorHeight / 2, Integer))
                            If areaGraphy Is Nothing Then Continue For
                            Dim overlayGraphy As CadLib.GraphicsBlock() = Nothing
                            ' Overlaying the plan line with the widened item area gives the part
                            ' of the line that passes through the item.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, _
                                                                           onceXFGraphy, areaGraphy, overlayGraphy)
                            Dim interGraphy As Object = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(winGraphy, onceXFGraphy)
                            If overlayGraphy Is Nothing Then Continue For
                            ' Only the first overlay piece is measured. For example, a piece 900
                            ' long with a 2100 overlap gives 1,890,000.
                            Dim curGraphy As GraphicsBlock = overlayGraphy(0)
                            Dim curBottom As Integer = 0
                            Dim curTop As Integer = 0
                            ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, winElem, _
                                                                                curBottom, curTop)
                            Dim onceDdArea As Double = curGraphy.CalcLen * winEquHeight
                            Dim StartLocLine As Double = 0
                            Dim EndLocLine As Double = 0
                            Dim XRefLine As Double = 0
                            Dim YRefLine As Double = 0
                            Dim originPtLine As XYZ = Nothing
                            Dim vectorXLine As XYZ = Nothing
                            Dim vectorYLine As XYZ = Nothing
                            Dim ceilLineArr As CurveArrArray = Nothing
                            '是不是四边形
                            Dim isRect As Boolean = MCDisRect(winElem, mdbase, StartLocLine, EndLocLine, ceilLineArr)
                            ' For a non-rectangular item, the length-times-height estimate is
                            ' replaced by the area of its outline loops projected onto the
                            ' vertical rectangle. When there is no rectangle, the estimate is
                            ' kept.
                            If Not isRect Then
                                If Not curCrossMCDArr Is Nothing Then
                                    onceDdArea = 0
                                    Dim onceStartLocLine As Line = Nothing
                                    Dim onceEndLocLine As Line = Nothing
                                    Dim onceoriginPtLine As XYZ = Nothing
                                    Dim oncevectorXLine As XYZ = Nothing
                                    Dim oncevectorYLine As XYZ = Nothing
                                    Dim onceYRefLine As Double = 0
                                    Dim onceXRefLine As Double = 0
                                    Dim oncerefXYZLine As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)
                                    ' The rectangle gets its own local frame, so that both the
                                    ' rectangle and the outlines can be flattened into the same 2D
                                    ' coordinates.
                                    CalcGeometry3D.GetRelativeCoordinate(curCrossMCDArr, _
                                                                         onceStartLocLine, onceEndLocLine, onceoriginPtLine, _
                                                                         oncevectorXLine, oncevectorYLine, oncerefXYZLine)
                                    Dim curXFLineGraphy As GraphicsBlock = _
                                        CalcGeometry3D.Transform3DTo2DGraphy(curCrossMCDArr, onceStartLocLine, onceEndLocLine, _
                                                                             onceoriginPtLine, oncevectorXLine, oncevectorYLine, _
                                                                             oncerefXYZLine)
                                    Dim aclLineDir As XYZ = Nothing
                                    Dim onceLine As Line = curCrossMCDArr.Item(0)
                                    Dim begPtOnceLine As XYZ = onceLine.GetEndPoint(0)
                                    Dim endPtOnceLine As XYZ = onceLine.GetEndPoint(1)
                                    Dim middleLine As Line = _
                                        Line.CreateBound(begPtOnceLine, endPtOnceLine)

                                    ' The first edge that is neither parallel nor antiparallel to
                                    ' the top edge gives the rectangle's normal by cross product.
                                    ' With the edge order above, this is the start side at index
                                    ' 1, at right angles to the top, so the loop stops there.
                                    For LineIndex As Integer = 1 To curCrossMCDArr.Size - 1
                                        Dim twoLine As Line = curCrossMCDArr.Item(LineIndex)
                                        Dim begPtLine As XYZ = twoLine.GetEndPoint(0)
                                        Dim endPtLine As XYZ = twoLine.GetEndPoint(1)
                                        Dim swline As Line = Line.CreateBound(begPtLine, endPtLine)
                                        If Math.Abs(middleLine.Direction.AngleTo(swline.Direction) - Math.PI) < PRECISION Then
                                            Continue For
                                        End If
                                        If Math.Abs(middleLine.Direction.AngleTo(swline.Direction)) < PRECISION Then
                                            Continue For
                                        End If
                                        aclLineDir = middleLine.Direction.CrossProduct(swline.Direction)
                                        Exit For
                                    Next
                                    ' Each outline loop is moved onto the rectangle's plane by its
                                    ' distance along the normal. The positive shift is tried
                                    ' first; if it does not land within PRECISION of the plane,
                                    ' the negative shift is used instead.
                                    For Each onceCurveArr As CurveArray In ceilLineArr
                                        Dim Distance As Double = CalcPointToFaceDistance(onceCurveArr.Item(0).GetEndPoint(0), curCrossMCDArr)
                                        Dim newDistPt As XYZ = aclLineDir.Multiply(Distance)

                                        Dim asclTrans As Transform = Transform.CreateTranslation(newDistPt)
                                        Dim asclTransNeg As Transform = Transform.CreateTranslation(newDistPt.Negate)
                                        Dim ceilCrvArr As New CurveArray
                                        Dim ceilCrvArrNeg As New CurveArray
                                        For Each onceCrv As Curve In onceCurveArr
                                            ceilCrvArr.Append(onceCrv.CreateTransformed(asclTrans))
                                            ceilCrvArrNeg.Append(onceCrv.CreateTransformed(asclTransNeg))
                                        Next
                                        Dim onceCeilLineGraphy As GraphicsBlock = Nothing

                                        If Not CalcPointToFaceDistance(ceilCrvArr.Item(0).GetEndPoint(0), curCrossMCDArr) < PRECISION Then
                                            onceCeilLineGraphy = _
                                                CalcGeometry3D.Transform3DTo2DGraphy(ceilCrvArrNeg, onceStartLocLine, onceEndLocLine, _
                                                                                     onceoriginPtLine, oncevectorXLine, oncevectorYLine, _
                                                                                     oncerefXYZLine)
                                        Else
                                            onceCeilLineGraphy = _
                                                CalcGeometry3D.Transform3DTo2DGraphy(ceilCrvArr, onceStartLocLine, onceEndLocLine, _
                                                                                     onceoriginPtLine, oncevectorXLine, oncevectorYLine, _
                                                                                     oncerefXYZLine)
                                        End If

                                        If Not onceCeilLineGraphy Is Nothing Then
                                            Dim newGraphy() As GraphicsBlock = Nothing
                                            ' The areas of the overlap between each moved outline
                                            ' and the rectangle are summed; unlike the face areas
                                            ' above, they are not divided by 1,000,000.
                                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, curXFLineGraphy, _
                                                                                       onceCeilLineGraphy, newGraphy)
                                            If Not newGraphy Is Nothing Then
                                                '求面积
                                                For Each co As CadLib.GraphicsBlock In newGraphy
                                                    onceDdArea += co.CalcArea
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                            ' The addition happens once per plan line and crossing item, so an
                            ' item crossed by two lines is counted twice.
                            Area += onceDdArea
                        End If
                    End If
                Next onceindex

            Next
        End If

    End Sub
    ''' <summary>
    ''' Splits each element of colInterElem against curSolid: the common part goes to dicInterSolid
    ''' and the remainder to dicDiffSolid, both keyed by element id. The lists are appended to, so
    ''' the caller must create them. Failures are logged to colErrorCpt and set isError, which this
    ''' method never clears.
    ''' </summary>
    Public Sub GetInterAndDiffSolidL(ByVal curSolid As Solid, ByVal colInterElem As Collection, ByVal lineGraphy As GraphicsBlock, ByVal isDedGirderEnd As Boolean, _
                                ByVal isDedGirder As Boolean, _
                                ByRef dicInterSolid As List(Of SolidInfo), ByRef dicDiffSolid As List(Of SolidInfo), _
                                ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        If Not colInterElem Is Nothing AndAlso colInterElem.Count <> 0 Then
            For Each onceElem As Element In colInterElem
                ' Elements whose location curve is parallel to lineGraphy are skipped unless
                ' isDedGirder is set; elements without a location curve are never filtered out.
                If TypeOf onceElem.Location Is LocationCurve Then
                    Dim graphy As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, onceElem)
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(graphy, lineGraphy) Then
                        If Not isDedGirder Then
                            Continue For
                        End If
                    End If
                End If
                Dim solidArr As Solid() = CalcGeometry3D.GetSolids(onceElem, False, ViewDetailLevel.Fine)
                If solidArr Is Nothing OrElse solidArr.Length = 0 Then Continue For
                ' An element's solids are merged into one, so that it yields a single intersection
                ' and a single remainder.
                Dim onceSolid As Solid = Intersect.GetUnionSolid(solidArr)
                Dim interOnceSolid As Solid = Nothing

                Try
                    ' If the intersection throws, the error is logged and interOnceSolid stays
                    ' Nothing, so the whole element solid still goes into the outside list.
                    interOnceSolid = Intersect.GetIntersectSolidNotTry(curSolid, onceSolid)
                Catch ex As Exception
                    CalcLogClass.CptSubErrorlog(onceElem, colErrorCpt)
                    isError = True
                End Try
                ' No intersection means the element lies entirely outside curSolid, and its full
                ' solid is kept as the outside part.
                If interOnceSolid Is Nothing Then
                    dicDiffSolid.Add(New SolidInfo(onceElem.Id.IntegerValue, onceSolid))
                    Continue For
                Else
                    dicInterSolid.Add(New SolidInfo(onceElem.Id.IntegerValue, interOnceSolid))
                End If
                Try
                    ' The remainder is the element minus curSolid. If that throws, subtracting the
                    ' intersection piece instead is tried as a second route, and the element is
                    ' logged only when both fail.
                    Dim diffOnceSolid As Solid = Intersect.GetDifferenceSolidNotTry(onceSolid, curSolid)
                    If Not diffOnceSolid Is Nothing Then
                        dicDiffSolid.Add(New SolidInfo(onceElem.Id.IntegerValue, diffOnceSolid))
                    End If
                Catch ex As Exception
                    Try
                        Dim diffOnceSolid As Solid = Intersect.GetDifferenceSolidNotTry(onceSolid, interOnceSolid)
                        If Not diffOnceSolid Is Nothing Then
                            dicDiffSolid.Add(New SolidInfo(onceElem.Id.IntegerValue, diffOnceSolid))
                        End If
                    Catch ex1 As Exception
                        CalcLogClass.CptSubErrorlog(onceElem, colErrorCpt)
                        isError = True
                    End Try
                End Try
            Next
        End If
    End Sub


End Class
