' Works out, for one wall bounding a room, how the openings in the class field colMCD cut into a
' band of that wall running up from the room's floor level. The results go into the caller's ByRef
' accumulators: a rail length (mcdLen), a deducted window area with its formula text (windownArea,
' formula), and a side reveal area with its labelled formula (mcdSideArea, mcdSideFormula). Work
' happens only when the wall's material_type is not "黏土砖" and the band has positive height. For
' each opening of an accepted material type, the opening is projected onto the wall's 2D line and
' crossed with it, and its vertical span is compared with the band. The positive overlaps are then
' added to the totals. Every accumulator is added to rather than reset, so the caller sets the
' starting values, and col3DCheckId gathers each counted element id once.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Imports System.Security.Cryptography

Imports CadLib
Imports CPTCalc.LimitQiangChe

Partial Public Class RoomDecorateClass
        Inherits CPTCalc.BaoWenDecorateBase

#Region "获取砖混墙下门窗洞图元面积及长度"
        ''' <summary>
        ''' qjHeight is overwritten only when qjElem is not Nothing and the band check passes.
        ''' mcdLen, windownArea and mcdSideArea only grow. formula and mcdSideFormula are appended
        ''' to, and formula is then wrapped whole in parentheses, including any text it held on
        ''' entry.
        ''' </summary>
        Private Sub GetSubMCDAreaL(ByVal ldmElem As Element, ByVal RoomCurEle As Element, ByVal IsCalcLDM As Boolean, ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                                  ByRef qjHeight As Integer, ByVal FSHeightCondition As Double, ByRef mcdLen As Double, ByVal DedMcmPRECISION As Double, ByRef fszcLen As Double, ByRef windownArea As Double, _
                                  ByRef formula As String, ByRef mcdSideArea As Double, ByRef mcdSideFormula As String, ByRef col3DCheckId As Collection, ByVal qjLineObj As GraphicsBlock, _
                                  ByVal qjElem As Element)
            ' The material is read from qjElem but through curEle.Document, a class field. When it
            ' equals "黏土砖", the sub returns without touching any ByRef argument.
            Dim qjMaterial As String = RevitLib.RevitDBOClass.GetProperValue(qjElem, curEle.Document, "material_type")
            If qjMaterial <> "黏土砖" Then
                ' FSZCHeight stays 0 unless the class field fsHeight exceeds FSHeightCondition,
                ' and then it is capped to FSHeightCondition. For example, fsHeight 1500 with a
                ' condition of 1200 gives 1200, while fsHeight 900 gives 0, so the band top falls
                ' to roomLowH itself.
                Dim FSZCHeight As Double = 0

                If (fsHeight > FSHeightCondition) Then
                    FSZCHeight = FSHeightCondition
                End If

                Dim roomLowNone As Integer = 0
                Dim roomLowH As Integer = 0
                ' Fills the two ByRef integers for the room element. The second one, roomLowH, is
                ' the base the band top is built on. Both are used in the midpoint filter of the
                ' ConstMcdQh branch.
                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, RoomCurEle, roomLowNone, roomLowH)

                Dim mcdLowNone As Integer = 0
                Dim mcdLowH As Integer = 0

                ' The same lookup for ldmElem. Only its first output, mcdLowNone, feeds the band
                ' bottom, and only when IsCalcLDM is True.
                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, ldmElem, mcdLowNone, mcdLowH)

                ' The band top is the room level plus the capped height, rounded by CInt. For
                ' example, roomLowH 3000 plus FSZCHeight 1200 gives 4200.
                Dim qjtopHeight As Integer = CInt(roomLowH + FSZCHeight)
                ' Without IsCalcLDM, the ldmElem value is discarded and the band starts at the
                ' room level. With FSZCHeight 0, that makes qjLowH equal qjtopHeight, so the band
                ' test below fails and nothing is counted.
                If Not IsCalcLDM Then
                    mcdLowNone = roomLowH
                End If

                ' qjLowH is the band bottom used in every comparison below. The block runs only
                ' for a band of positive height.
                Dim qjLowH As Integer = mcdLowNone
                If qjLowH < qjtopHeight Then
                    Dim roomPly As Integer = 0

                    ' roomPly stays 0 when qjElem is Nothing. That narrows the search area built
                    ' around each opening's host wall further down.
                    If qjElem IsNot Nothing Then
                        Dim qjDownHeight As Double = 0
                        Dim qjuUpHeight As Double = 0
                        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, qjElem, qjDownHeight, qjuUpHeight)

                        ' qjHeight becomes the band's height, not an absolute level: 3000 + 1200 −
                        ' 3000 gives 1200. The absolute sub-line heights below are compared
                        ' against this relative value.
                        qjHeight = roomLowH + FSZCHeight - mcdLowNone
                        ' The thickness of the wall being measured. Half of it is added to the
                        ' host wall's half thickness when testing whether an opening belongs to
                        ' this wall.
                        roomPly = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, qjElem)
                    End If
                    Dim qjSideFace As Face = CalcGeometry3D.GetWallSideFace(qjElem)
                    Dim wallLine As Line = Nothing
                    Dim wallCurve As Line = Nothing
                    Dim faceWidth As Double = 0
                    Dim faceHeight As Double = 0
                    Dim sideLine As String = "宽度"
                    ' Fills wallLine, wallCurve, faceHeight and faceWidth from the side face. The
                    ' same frame is passed to each later Transform3DTo2DGraphy call, so the wall
                    ' face and the opening outlines end up in one shared 2D coordinate system.
                    CalcGeometry3D.GetRelativeCoordinate(qjSideFace, wallLine, wallCurve, faceHeight, faceWidth, sideLine)
                    ' The 2D outline of the wall face. Projected opening outlines are compared
                    ' against it to find their edges that do not overlap the face.
                    Dim qjLineArcObj = CalcGeometry3D.Transform3DTo2DGraphy(qjSideFace, wallLine, wallCurve, sideLine, faceWidth, faceHeight)
                    ' Four buffers collect reveal-formula terms, one per material: qjSelfWind for
                    ' "防护栏杆(中间门窗洞口)", qjOtherWind for "窗下钢防护栏杆", Cell for "幕墙" and qjSelfQh for
                    ' ConstMcdQh. Each term ends with FORMULA_PLUS, and the last character is
                    ' trimmed after the loop.
                    Dim qjSelfWind As String = ""
                    Dim qjOtherWind As String = ""

                    Dim Cell As String = ""
                    Dim qjSelfQh As String = ""
                    ' colMCD is a class-level Collection and is read by 1-based index.
                    For i As Integer = 1 To colMCD.Count
                        Dim ele As Element = colMCD(i)
                        Dim typeMaterail = RevitLib.RevitDBOClass.GetProperValue(ele, PubModule.m_doc, "material_type")
                        ' Only these six material types are processed. "带形底窗" and "空调搁板" pass this
                        ' filter, but in the non-ConstMcdQh branch they match none of the three
                        ' reveal cases, so they add only to windownArea or mcdLen.
                        If typeMaterail = "防护栏杆(中间门窗洞口)" OrElse typeMaterail = "窗下钢防护栏杆" OrElse typeMaterail = "幕墙" _
                            OrElse typeMaterail = "带形底窗" OrElse typeMaterail = "空调搁板" OrElse typeMaterail = ConstMcdQh Then

                            Dim width As Double = 0
                            ' The width comes from the element's type parameter named by
                            ' gcstrCommonWidth. If that value is missing or not numeric, width
                            ' stays 0, and the reveal depth then becomes half the host wall
                            ' thickness.
                            Dim comStr As String = RevitLib.RevitDBOClass.GetProperValue(ele.Document.GetElement(ele.GetTypeId()), ele.Document, gcstrCommonWidth)
                            If comStr IsNot Nothing AndAlso IsNumeric(comStr) Then
                                width = CDbl(comStr)
                            End If

                            ' In the ConstMcdQh branch, ConstructMLCLocation splits the element
                            ' into several sub-lines. Each sub-line carries its own upheight and
                            ' downheight and is measured on its own.
                            If typeMaterail = ConstMcdQh Then
                                Dim hostWall As Wall = Nothing
                                ' The host wall is read from a FamilyInstance or an Opening. For
                                ' any other element type, hostWall stays Nothing.
                                If TypeOf (ele) Is FamilyInstance Then
                                    hostWall = CType(CType(ele, FamilyInstance).Host, Wall)
                                ElseIf TypeOf (ele) Is Opening Then
                                    hostWall = CType(CType(ele, Opening).Host, Wall)
                                End If

                                Dim mcdMidLine As GraphicsBlock = GetWallMidlineObj(hostWall)
                                Dim wallPly As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, hostWall)
                                ' The reveal depth on each side of the opening is (wallPly −
                                ' width) / 2. For example, a 240 wall with an 80 frame gives 80.
                                Dim mcdEdgeLen As Double = (wallPly - width) / 2
                                ' Builds a region around the host wall's midline using the
                                ' distance (wallPly + roomPly) / 2 + DedMcmPRECISION. For example,
                                ' 240 and 200 with a precision of 10 gives 230. The opening is
                                ' taken as lying on this wall only when qjLineObj overlaps that
                                ' region.
                                Dim mcdArea As GraphicsBlock = GetAreaObj(mcdMidLine, (wallPly + roomPly) / 2 + DedMcmPRECISION)
                                If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(qjLineObj, mcdArea) Then
                                    Dim arr As Collection = ConstructMLCLocation(PubModule.m_doc, ele)
                                    For Each mcdSubLine As LevelLineGraphy In arr
                                        ' Each sub-line is moved onto qjElem and crossed with the
                                        ' wall line. Only a crossing of positive length is
                                        ' counted, and that length is the horizontal extent used
                                        ' in every term below.
                                        Dim canHostMcdBlock As GraphicsBlock = MoveMCDEdgeToMid1(PubModule.m_doc, PubModule.m_app, qjElem, mcdSubLine.lineGraphy)
                                        Dim crossMcdLine As GraphicsBlock = Nothing
                                        crossMcdLine = GetCrossPartObj(canHostMcdBlock, qjLineObj)

                                        If crossMcdLine IsNot Nothing AndAlso crossMcdLine.CalcLen() > 0 Then
                                            Dim subAreaLen As Double = 0
                                            Dim subAreaLenHeight As Double = 0
                                            subAreaLen = crossMcdLine.CalcLen()
                                            subAreaLenHeight = mcdSubLine.upheight - mcdSubLine.downheight
                                            ' The arguments run top, bottom, top, bottom: the band
                                            ' [qjLowH, qjtopHeight] against the sub-line's
                                            ' [downheight, upheight]. Sub-lines entirely outside
                                            ' the band are skipped.
                                            If IsCross(qjtopHeight, qjLowH, mcdSubLine.upheight, mcdSubLine.downheight) Then
                                                Dim mcdSubLow As Integer = mcdSubLine.downheight
                                                Dim mcdSubUp As Integer = mcdSubLine.upheight
                                                ' A second filter uses the midpoint of roomLowNone
                                                ' and roomLowH. For example, 2900 and 3000 give
                                                ' 2950, so with qjHeight 1200 the sub-line must end
                                                ' above 2950 and start below 4150.
                                                If mcdSubLine.upheight > (roomLowNone + roomLowH) / 2 AndAlso mcdSubLine.downheight < qjHeight + (roomLowNone + roomLowH) / 2 Then
                                                    ' The cases split on where the sub-line starts
                                                    ' against the band bottom: equal to it, above it, or
                                                    ' below it.
                                                    If mcdSubLow = qjLowH Then
                                                        ' When it starts at the band bottom and its top
                                                        ' passes qjHeight, only the crossing length goes
                                                        ' into mcdLen. Otherwise the area crossing ×
                                                        ' (downheight + height) is added, with a formula
                                                        ' term in metres. For example, 1500 × (900 + 600)
                                                        ' adds 2,250,000 to windownArea.
                                                        If mcdSubLow + subAreaLenHeight > qjHeight Then  '高于地板高度,可计算为防护栏杆  
                                                            mcdLen = mcdLen + crossMcdLine.CalcLen()
                                                            ' A VB Collection throws on a duplicate key. The
                                                            ' Contains test keeps each element id in
                                                            ' col3DCheckId once, even when several sub-lines or
                                                            ' cases count it.
                                                            If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                            End If
                                                        Else
                                                            windownArea = windownArea + crossMcdLine.CalcLen * (mcdSubLine.downheight + subAreaLenHeight)
                                                            formula = formula & CTDbl(crossMcdLine.CalcLen / 1000) & FORMULA_MULITI & CTDbl((mcdSubLine.downheight + subAreaLenHeight) / 1000) & FORMULA_PLUS
                                                            If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                            End If
                                                        End If
                                                    ElseIf mcdSubLow > qjLowH Then
                                                        ' When the sub-line starts above the band bottom and
                                                        ' its top passes qjHeight, its height is clipped to
                                                        ' the band top: roomLowH + FSZCHeight − mcdSubLow.
                                                        ' For example, 4200 − 3300 gives 900. Otherwise its
                                                        ' full own height is used.
                                                        If mcdSubLow + subAreaLenHeight > qjHeight Then  '高于地板高度,可计算为防护栏杆  
                                                            windownArea = windownArea + crossMcdLine.CalcLen * (roomLowH + FSZCHeight - mcdSubLow)
                                                            formula = formula & CTDbl(crossMcdLine.CalcLen / 1000) & FORMULA_MULITI & CTDbl((roomLowH + FSZCHeight - mcdSubLow) / 1000) & FORMULA_PLUS
                                                            If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                            End If
                                                        Else
                                                            windownArea = windownArea + crossMcdLine.CalcLen * subAreaLenHeight
                                                            formula = formula & CTDbl(crossMcdLine.CalcLen / 1000) & FORMULA_MULITI & CTDbl(subAreaLenHeight / 1000) & FORMULA_PLUS
                                                            If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                            End If
                                                        End If
                                                    Else '介于二者之间
                                                        ' When the sub-line starts below the band bottom,
                                                        ' only its top matters. If the top passes qjHeight,
                                                        ' the length goes to mcdLen; otherwise the area uses
                                                        ' mcdSubUp as the height.
                                                        If mcdSubUp > qjHeight Then '高于地板高度,可计算为防护栏杆  
                                                            mcdLen = mcdLen + crossMcdLine.CalcLen()
                                                            If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                            End If
                                                        Else
                                                            windownArea = windownArea + crossMcdLine.CalcLen * mcdSubUp
                                                            formula = formula & CTDbl(crossMcdLine.CalcLen / 1000) & FORMULA_MULITI & CTDbl(mcdSubUp / 1000) & FORMULA_PLUS
                                                            If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                            End If
                                        End If
                                    Next
                                    ' After the sub-lines are handled, the opening's 3D outline is
                                    ' gathered for the reveal. An Opening uses its boundary at the
                                    ' host wall's width, and other elements use GetAppointLineArc.
                                    ' The outline is then filtered against hostWall.
                                    Dim father As Collection
                                    If TypeOf ele Is Opening AndAlso TypeOf hostWall Is Wall Then
                                        father = CalcGeometry3D.GetOpeningBoundary(ele, hostWall.Width)
                                    Else
                                        father = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, ele, True)
                                    End If
                                    CalcGeometry3D.FilterLineArc(father, hostWall)

                                    ' WindbDataCurtain collects closed loops. Only its first loop
                                    ' is projected further down.
                                    Dim WindbData As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(father)
                                    Dim WindbDataCurtain As New CurveArrArray
                                    ' When no outline curves were found and the element is a
                                    ' curtain wall, each curtain cell's loops are gathered
                                    ' instead. A cell that throws while being read is silently
                                    ' skipped.
                                    If father Is Nothing OrElse father.Count = 0 Then
                                        If TypeOf ele Is Wall AndAlso CType(PubModule.m_doc.GetElement(ele.GetTypeId()), WallType).Kind = WallKind.Curtain Then
                                            Dim curtGrid As CurtainGrid = CType(CType(ele, Wall).CurtainGrid, CurtainGrid)
                                            Dim CurtainCellList As List(Of CurtainCell) = CType(curtGrid.GetCurtainCells(), List(Of CurtainCell))
                                            If CurtainCellList IsNot Nothing AndAlso CurtainCellList.Count > 0 Then
                                                For Each curtCell As CurtainCell In CurtainCellList
                                                    Try
                                                        For Each eachCur As CurveArray In curtCell.CurveLoops
                                                            WindbDataCurtain.Append(eachCur)
                                                        Next
                                                    Catch ex As Exception

                                                    End Try

                                                Next
                                            End If
                                        End If
                                    ElseIf WindbData IsNot Nothing AndAlso WindbData.Count > 0 Then
                                        ' Otherwise, the closed curve from GetDoorWindowCloseCurve
                                        ' becomes a single loop.
                                        Dim curvearray As New CurveArray
                                        For Each lineCurve As Curve In WindbData
                                            curvearray.Append(lineCurve)
                                        Next
                                        WindbDataCurtain.Append(curvearray)
                                    End If

                                    Dim windowEdgeLen As Double = 0
                                    Dim sideObjList() As GraphicsBlock = Nothing

                                    ' Reveal edges are measured only when qjElem's location curve
                                    ' is a straight Line and at least one loop exists.
                                    If TypeOf CType(qjElem.Location, LocationCurve).Curve Is Line AndAlso Not WindbDataCurtain.IsEmpty Then

                                        ' The loop's distance from the side face is taken at the
                                        ' first curve's start point. The loop is then shifted by
                                        ' that distance along the face normal in both directions,
                                        ' because the code does not know which side of the face
                                        ' the loop lies on.
                                        Dim calDistancewindow As Double = CalcPointToFaceDistance(WindbDataCurtain(0)(0).GetEndPoint(0), qjSideFace)
                                        ' The normal is sampled at the face's UV midpoint (0.5,
                                        ' 0.5). Both shifted copies use that one vector.
                                        Dim length As XYZ = qjSideFace.ComputeNormal(New UV(0.5, 0.5)) * calDistancewindow
                                        Dim length1 As XYZ = length.Negate()
                                        Dim move As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(length)
                                        Dim move1 As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(length1)
                                        Dim lijuscur As New CurveArray
                                        Dim lijucur As New CurveArray
                                        For Each cur As Curve In WindbDataCurtain(0)
                                            lijuscur.Append(cur.CreateTransformed(move))
                                            lijucur.Append(cur.CreateTransformed(move1))
                                        Next


                                        Dim pointdoorWinInWallObj As GraphicsBlock = Nothing
                                        '投影到墙上
                                        If CalcPointToFaceDistance(lijuscur(0).GetEndPoint(0), qjSideFace) < PRECISION Then
                                            pointdoorWinInWallObj = CalcGeometry3D.Transform3DTo2DGraphy(lijuscur, wallLine, wallCurve, sideLine, faceWidth, faceHeight)
                                        Else
                                            pointdoorWinInWallObj = CalcGeometry3D.Transform3DTo2DGraphy(lijucur, wallLine, wallCurve, sideLine, faceWidth, faceHeight)
                                        End If

                                        If pointdoorWinInWallObj IsNot Nothing Then
                                            ' sideObjList receives the parts of the projected
                                            ' opening outline that do not overlap the wall face
                                            ' outline. Their summed length is the reveal edge
                                            ' length.
                                            GraphicsMathLib.OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, pointdoorWinInWallObj, qjLineArcObj, sideObjList)
                                            If sideObjList IsNot Nothing Then
                                                For Each curve1 As GraphicsBlock In sideObjList
                                                    windowEdgeLen = windowEdgeLen + curve1.CalcLen()
                                                Next
                                                ' The reveal area is edge length × depth, converted
                                                ' from mm² to m². For example, 3000 × 80 / 10⁶ gives
                                                ' 0.24. mcdSideArea is kept in m², while windownArea
                                                ' stays in raw mm².
                                                If windowEdgeLen > 0 Then
                                                    qjSelfQh = qjSelfQh & CTDbl(windowEdgeLen / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                    mcdSideArea = mcdSideArea + windowEdgeLen * mcdEdgeLen / 1000 / 1000
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            Else
                                ' The non-ConstMcdQh branch gives each element a single 2D
                                ' location graphic. The host comes from the FamilyInstance or
                                ' Opening, or for a Wall from a search through colWall. Any other
                                ' type leaves host1 Nothing and is skipped.
                                Dim eleLineArc As GraphicsBlock = Nothing
                                Dim host1 As Element = Nothing
                                If TypeOf ele Is FamilyInstance Then

                                    eleLineArc = ConstructDoorWindowLocation(PubModule.m_doc, ele)

                                    host1 = CType(ele, FamilyInstance).Host
                                ElseIf TypeOf ele Is Opening Then
                                    eleLineArc = ConstructHoleLocation(PubModule.m_doc, ele)
                                    host1 = CType(ele, Opening).Host
                                ElseIf TypeOf ele Is Wall Then
                                    eleLineArc = Graphics2DLib.Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, ele)
                                    ' A wall element's host is the first wall in colWall whose
                                    ' inserts include its id. FindInserts is called with
                                    ' rectangular openings, shadows, embedded walls and shared
                                    ' embedded inserts all included. The inner Exit For leaves
                                    ' only the id loop, so the check below stops the outer loop.
                                    For Each wall1 As Wall In colWall
                                        For Each id As ElementId In CType(wall1, HostObject).FindInserts(True, True, True, True)
                                            If ele.Id.IntegerValue = id.IntegerValue Then
                                                host1 = wall1
                                                Exit For
                                            End If
                                        Next
                                        If host1 IsNot Nothing Then Exit For
                                    Next

                                End If

                                If host1 IsNot Nothing Then
                                    Dim mcdMidLine As GraphicsBlock = GetWallMidlineObj(host1)
                                    Dim wallPly As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, host1)
                                    Dim mcdEdgeLen As Double = (wallPly - width) / 2
                                    Dim mcdArea As GraphicsBlock = GetAreaObj(mcdMidLine, (wallPly + roomPly) / 2 + DedMcmPRECISION)
                                    ' This branch also requires the host midline to be parallel to
                                    ' the wall line, in addition to the region overlap.
                                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(mcdMidLine, qjLineObj) AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(qjLineObj, mcdArea) Then
                                        ''墙面裙带窗分为两部分: 侧边围护、门窗上下槛墙面积
                                        If eleLineArc IsNot Nothing Then
                                            Dim qdCanHostMcdBlock As GraphicsBlock = MoveMCDEdgeToMid1(PubModule.m_doc, PubModule.m_app, qjElem, eleLineArc)
                                            Dim crossMcdLine As GraphicsBlock = Nothing
                                            crossMcdLine = GetCrossPartObj(qdCanHostMcdBlock, qjLineObj)
                                            If crossMcdLine IsNot Nothing AndAlso crossMcdLine.CalcLen() > 0 Then
                                                Dim width1 As Double = 0
                                                Dim width2 As Double = 0
                                                Dim width3 As Double = 0
                                                crossMcdLine.CalcLen()
                                                ' width3, the second output of GetMCDWH, is used
                                                ' below as the opening's height above its bottom.
                                                Call ElevationLib.MemoryProperDataClass.GetMCDWH(PubModule.m_doc, ele, 0, width3)

                                                Dim mcdSubLow As Integer = 0
                                                Dim mcdSubUp As Integer = 0
                                                ' Whatever their names, width2 is used as the
                                                ' opening's top and width1 as its bottom: mcdSubUp
                                                ' and mcdSubLow are copied from them.
                                                Call ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, ele, width2, width1)
                                                Dim repairH As Double = 0
                                                ' repairH, passed as IsCross's fifth argument, is
                                                ' the vertical jamb length that every reveal term
                                                ' below multiplies.
                                                If IsCross(qjtopHeight, qjLowH, width2, width1, repairH) Then
                                                    mcdSubLow = width1
                                                    mcdSubUp = width2
                                                    ' In the "防护栏杆(中间门窗洞口)" case, when the opening's top
                                                    ' stays below qjHeight, the reveal covers the
                                                    ' crossing plus two jambs: (1200 + 2 × 900) × 80 /
                                                    ' 10⁶ gives 0.24 m². Otherwise it covers only the
                                                    ' two jambs: 1800 × 80 / 10⁶ gives 0.144 m².
                                                    If typeMaterail = "防护栏杆(中间门窗洞口)" Then

                                                        If qjHeight > mcdSubUp Then
                                                            qjSelfWind = qjSelfWind & FORMULA_PLUS & CTDbl(crossMcdLine.CalcLen() / 1000) & FORMULA_STAR & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                            mcdSideArea = mcdSideArea + ((crossMcdLine.CalcLen() + repairH * 2) * mcdEdgeLen / 1000 / 1000)
                                                        Else
                                                            qjSelfWind = qjSelfWind & "+" & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                            mcdSideArea = mcdSideArea + repairH * 2 * mcdEdgeLen / 1000 / 1000
                                                        End If
                                                    ElseIf typeMaterail = "窗下钢防护栏杆" Then
                                                        ' For "窗下钢防护栏杆" starting at or above the band bottom
                                                        ' with its top below qjHeight, the area is (crossing
                                                        ' + repairH) × 2 × depth, counting the crossing
                                                        ' twice: (1200 + 900) × 2 × 80 / 10⁶ gives 0.336.
                                                        ' The formula text joins those terms with
                                                        ' FORMULA_PLUS, while the other cases use
                                                        ' FORMULA_STAR.
                                                        If mcdSubLow >= qjLowH Then
                                                            If qjHeight > mcdSubUp Then

                                                                qjOtherWind = qjOtherWind & FORMULA_PLUS & CTDbl(crossMcdLine.CalcLen() / 1000) & FORMULA_PLUS & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                                mcdSideArea = mcdSideArea + ((crossMcdLine.CalcLen() + repairH) * 2 * mcdEdgeLen / 1000 / 1000)
                                                            Else
                                                                qjOtherWind = qjOtherWind & FORMULA_PLUS & CTDbl(crossMcdLine.CalcLen() / 1000) & FORMULA_STAR & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                                mcdSideArea = mcdSideArea + ((crossMcdLine.CalcLen() + repairH * 2) * mcdEdgeLen / 1000 / 1000)
                                                            End If
                                                        Else
                                                            ' When it starts below the band bottom, the same two
                                                            ' cases are used as for "防护栏杆(中间门窗洞口)", with the
                                                            ' terms written into qjOtherWind.
                                                            If qjHeight > mcdSubUp Then
                                                                qjOtherWind = qjOtherWind & FORMULA_PLUS & CTDbl(crossMcdLine.CalcLen() / 1000) & FORMULA_STAR & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                                mcdSideArea = mcdSideArea + ((crossMcdLine.CalcLen() + repairH * 2) * mcdEdgeLen / 1000 / 1000)
                                                            Else
                                                                qjOtherWind = qjOtherWind & "+" & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                                mcdSideArea = mcdSideArea + repairH * 2 * mcdEdgeLen / 1000 / 1000
                                                            End If

                                                        End If
                                                    ElseIf typeMaterail = "幕墙" Then
                                                        ' "幕墙" follows exactly the same four cases as
                                                        ' "窗下钢防护栏杆", with its terms collected in Cell.
                                                        If mcdSubLow >= qjLowH Then
                                                            If qjHeight > mcdSubUp Then
                                                                Cell = Cell & FORMULA_PLUS & CTDbl(crossMcdLine.CalcLen() / 1000) & FORMULA_PLUS & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                                mcdSideArea = mcdSideArea + ((crossMcdLine.CalcLen() + repairH) * 2 * mcdEdgeLen / 1000 / 1000)
                                                            Else
                                                                Cell = Cell & FORMULA_PLUS & CTDbl(crossMcdLine.CalcLen() / 1000) & FORMULA_STAR & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                                mcdSideArea = mcdSideArea + ((crossMcdLine.CalcLen() + repairH * 2) * mcdEdgeLen / 1000 / 1000)
                                                            End If
                                                        Else
                                                            If qjHeight > mcdSubUp Then
                                                                Cell = Cell & FORMULA_PLUS & CTDbl(crossMcdLine.CalcLen() / 1000) & FORMULA_STAR & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                                mcdSideArea = mcdSideArea + ((crossMcdLine.CalcLen() + repairH * 2) * mcdEdgeLen / 1000 / 1000)
                                                            Else
                                                                Cell = Cell & "+" & CTDbl((repairH) / 1000) & FORMULA_MULITI & CTDbl(mcdEdgeLen / 1000) & FORMULA_PLUS
                                                                mcdSideArea = mcdSideArea + repairH * 2 * mcdEdgeLen / 1000 / 1000
                                                            End If
                                                        End If
                                                    End If

                                                    ' The same three-way split as in the ConstMcdQh
                                                    ' branch decides between rail length and deducted
                                                    ' area. Here, though, the midpoint is that of the
                                                    ' band itself: 4200 and 3000 give 3600. width3 plays
                                                    ' the role of the sub-line height.
                                                    If width2 > (qjtopHeight + qjLowH) / 2 AndAlso width1 < qjHeight + (qjtopHeight + qjLowH) / 2 Then
                                                        If mcdSubLow = qjLowH Then
                                                            If mcdSubLow + width3 > qjHeight Then  '高于地板高度,可计算为防护栏杆  
                                                                mcdLen = mcdLen + crossMcdLine.CalcLen()
                                                                If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                                End If
                                                            Else
                                                                windownArea = windownArea + crossMcdLine.CalcLen * (width1 + width3)
                                                                formula = formula & CTDbl(crossMcdLine.CalcLen / 1000) & FORMULA_MULITI & CTDbl((width1 + width3) / 1000) & FORMULA_PLUS
                                                                If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                                End If
                                                            End If
                                                        ElseIf mcdSubLow > qjLowH Then
                                                            If mcdSubLow + width3 > qjHeight Then  '高于地板高度,可计算为防护栏杆  
                                                                windownArea = windownArea + crossMcdLine.CalcLen * (roomLowH + FSZCHeight - mcdSubLow)
                                                                formula = formula & CTDbl(crossMcdLine.CalcLen / 1000) & FORMULA_MULITI & CTDbl((roomLowH + FSZCHeight - mcdSubLow) / 1000) & FORMULA_PLUS
                                                                If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                                End If
                                                            Else
                                                                windownArea = windownArea + crossMcdLine.CalcLen * width3
                                                                formula = formula & CTDbl(crossMcdLine.CalcLen / 1000) & FORMULA_MULITI & CTDbl(width3 / 1000) & FORMULA_PLUS
                                                                If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                                End If
                                                            End If
                                                        Else
                                                            If mcdSubUp > qjHeight Then '高于地板高度,可计算为防护栏杆  
                                                                mcdLen = mcdLen + crossMcdLine.CalcLen()
                                                                If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                                End If
                                                            Else
                                                                windownArea = windownArea + crossMcdLine.CalcLen * mcdSubUp
                                                                formula = formula & CTDbl(crossMcdLine.CalcLen / 1000) & FORMULA_MULITI & CTDbl(mcdSubUp / 1000) & FORMULA_PLUS
                                                                If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Next
                    ' Drops the final character of formula and wraps the rest in parentheses. The
                    ' terms added here each end with FORMULA_PLUS.
                    If formula IsNot Nothing AndAlso formula.Length > 0 Then
                        formula = "(" & formula.Substring(0, formula.Length - 1) & ")"
                    End If
                    ' Each non-empty reveal buffer is appended to mcdSideFormula under its label,
                    ' with no separator, in the fixed order 窗下防护钢栏杆, 防护栏杆, 幕墙(成品窗塑钢窗), 带形窗. Those
                    ' buffers begin with an operator, so each group's text inside the parentheses
                    ' does too.
                    If qjOtherWind.Length > 0 Then
                        mcdSideFormula = mcdSideFormula & "窗下防护钢栏杆" & "(" & qjOtherWind.Substring(0, qjOtherWind.Length - 1) & ")"
                    End If
                    If qjSelfWind.Length > 0 Then
                        mcdSideFormula = mcdSideFormula & "防护栏杆" & "(" & qjSelfWind.Substring(0, qjSelfWind.Length - 1) & ")"
                    End If
                    If Cell.Length > 0 Then
                        mcdSideFormula = mcdSideFormula & "幕墙(成品窗塑钢窗)" & "(" & Cell.Substring(0, Cell.Length - 1) & ")"
                    End If
                    If qjSelfQh.Length > 0 Then
                        mcdSideFormula = mcdSideFormula & "带形窗" & "(" & qjSelfQh.Substring(0, qjSelfQh.Length - 1) & ")"
                    End If
                End If
            End If
        End Sub

#End Region
    End Class
