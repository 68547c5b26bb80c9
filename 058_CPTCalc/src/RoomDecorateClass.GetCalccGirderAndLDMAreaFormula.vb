' Measures and prepares area-calculation inputs for a room or custom floor from 2D geometry and
' Revit elements. GetCalccGirder takes the edge segments that cross two area objects and passes
' them to FilterLineGraphy, which splits them against the second object's boundary. It then keeps
' the pieces that lie over the first area and appends them to a caller-owned array.
' GetDoorShadowArea and GetSBJCArea compute deductions from nearby elements and record each
' contributing element id in the shared col3DCheckId collection. GetLDMAreaFormula appends a
' metre-based area expression to caller text using the class field roomAreaObj.
Imports System.Data.SqlClient
Imports BaseControlLib
Imports AdWindows
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib.BoardBase
Imports Dbbase
Imports DevExpress.Spreadsheet.Formulas.Runtime
Imports DevExpress.Utils.VisualEffects
Imports DevExpress.XtraRichEdit.Model
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports FDLXLIB
Imports Func
Imports Graphics2DLib
Imports GraphicsMathLib
Imports NPOI.HSSF.Record
Imports revitCurveToEdTools.view
Imports RevitLib
Imports RevitLib.RevitDBOClass
Imports RevitLib.TTMEPCurveDataClass
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Xml.Serialization


Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

#Region "GetSBArea"


    ''' <summary>
    ''' 获取标高之下的体积用于计算房间防水面积
    ''' </summary>
    ''' <param name="SrcObj"></param>
    ''' <param name="destObj"></param>
    ''' <param name="CalcGriders"></param>
    ''' <remarks></remarks>
    Private Sub GetCalccGirder(ByVal SrcObj As GraphicsBlock, ByVal destObj As GraphicsBlock, ByVal destLineObj As CadLib.GraphicsBlock, ByRef CalcGriders() As GraphicsBlock)
        ' With either area object missing, the method returns and leaves CalcGriders exactly as
        ' the caller passed it.
        If SrcObj Is Nothing Or destObj Is Nothing Then
            Return
        End If
        Dim pathA As System.Drawing.Drawing2D.GraphicsPath = Nothing
        ' The overlap search below needs SrcObj as a GraphicsPath; if the conversion gives
        ' nothing, no candidates can be found.
        GraphicsMathLib.LayerObjectClass.GraphyTransPath(SrcObj, pathA)
        If pathA Is Nothing Then
            Return
        End If

        '求与自定议标高相交或相切的构件的交集
        Dim lineObjs() As PolyLineBlock = Nothing
        Dim arcObjs() As ArcBlock = Nothing
        Dim CadObjs() As GraphicsBlock = Nothing
        Dim col11 As Collection = Nothing
        ' GetMbrByAreaObj returns each object's bounding rectangle and fills a per-object
        ' collection; both are passed as pairs into GetOverLineArc.
        Dim MBR As MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(SrcObj, col11)
        Dim col12 As Collection = Nothing
        Dim destmbr As MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(destObj, col12)
        '由于地面标高，暂时不考虑圆弧，主要是安防
        GraphicsMathLib.OverlayClass.GetOverLineArc(destObj, destmbr, col12, SrcObj, MBR, col11, pathA, lineObjs, arcObjs, True)
        ' Stops only when both arrays are empty; a result with only lines or only arcs still
        ' continues.
        If lineObjs Is Nothing And arcObjs Is Nothing Then
            Return
        End If

        '再次过滤掉被遮挡的线条构件
        Dim resultLineObjs() As PolyLineBlock = Nothing
        Dim resultArcObjs() As ArcBlock = Nothing
        ' destObj is passed as the boundary, so each candidate that lies along one of destObj's
        ' edges is split into its overlapping and non-overlapping pieces before the tests below.
        FilterLineGraphy(lineObjs, arcObjs, destObj, resultLineObjs, resultArcObjs)
        If resultLineObjs Is Nothing And resultArcObjs Is Nothing Then
            Return
        End If

        '过滤掉不在线段上或者不平行的构件
        Dim destBeg As PointDouble = New PointDouble()
        Dim destend As PointDouble = New PointDouble()
        ' The endpoints of destLineObj are read once and used as the reference direction for the
        ' parallel test in the polyline branch.
        destLineObj.GetBegEndPoint(destBeg, destend)
        ' The branch depends on the type of destLineObj. An arc reference uses only the arc
        ' results, and a polyline reference uses only the line results.
        If TypeOf destLineObj Is ArcBlock Then
            If resultArcObjs IsNot Nothing Then
                Dim arcBeg As PointDouble = New PointDouble()
                Dim arcend As PointDouble = New PointDouble()
                destLineObj.GetBegEndPoint(arcBeg, arcend)
                Dim topprs() As Double = Nothing
                Dim tempobj As CadLib.GraphicsBlock = Nothing
                ' Arc candidates are kept only when destObj is a UnionBlock. The radius of each
                ' ArcBlock member is read from its bounding rectangle into topprs, and the array
                ' grows by one per arc.
                If TypeOf destObj Is CadLib.UnionBlock Then
                    For Each tempobj In CType(destObj, CadLib.UnionBlock).data
                        If TypeOf tempobj Is ArcBlock Then
                            If topprs Is Nothing Then
                                ReDim topprs(0)
                            Else
                                ReDim Preserve topprs(topprs.Length)
                            End If
                            topprs(topprs.Length - 1) = ComponentMath.GetRadiusByMbr(tempobj.DblMbr)
                        End If
                    Next
                    ' Candidates are added only when the union holds exactly two arcs. Any other
                    ' count falls through without adding arcs.
                    If topprs.Length = 2 Then
                        Dim mainr As Double = Math.Abs(topprs(0) - topprs(1)) / 2
                        ' Keeps each arc that overlaps the SrcObj area. An arc is skipped when
                        ' SrcObj also overlaps destObj and the arc lies on SrcObj's own outline,
                        ' so the area's boundary is not counted as a crossing piece.
                        For drrInx As Integer = 0 To resultArcObjs.Length - 1
                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(resultArcObjs(drrInx), SrcObj) Then
                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(SrcObj, destObj) AndAlso GraphicsMathLib.OverlayClass.IsOnObjPath(SrcObj, resultArcObjs(drrInx)) Then
                                    Continue For
                                End If
                                If CalcGriders Is Nothing Then
                                    ReDim CalcGriders(0)
                                Else
                                    ReDim Preserve CalcGriders(CalcGriders.Length)
                                End If
                                CalcGriders(CalcGriders.Length - 1) = resultArcObjs(drrInx)
                            End If
                        Next
                        ' Returns right after the arc pass, so nothing else is added for this
                        ' call.
                        Return
                    End If
                End If
            End If
        ElseIf TypeOf destLineObj Is PolyLineBlock Then
            If resultLineObjs IsNot Nothing Then
                Dim Templinebeg As PointDouble = New PointDouble()
                Dim Templineend As PointDouble = New PointDouble()
                For lineInx As Integer = 0 To resultLineObjs.Length - 1
                    resultLineObjs(lineInx).GetBegEndPoint(Templinebeg, Templineend)
                    ' Unlike the arc branch, a line must also be parallel to destLineObj. The test
                    ' is made here on each split piece rather than on the earlier crossing
                    ' results.
                    If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(resultLineObjs(lineInx), SrcObj) AndAlso
                        GraphicsMathLib.ComponentMath.IsParallel(destBeg, destend, Templinebeg, Templineend) Then    '条件加在这里而不是和相交或者相切的图属比较是因为局部场景中心线可能不包括这个构件
                        ' Uses the same exclusion as the arc branch: a piece on SrcObj's outline
                        ' is dropped when SrcObj and destObj overlap.
                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(SrcObj, destObj) AndAlso GraphicsMathLib.OverlayClass.IsOnObjPath(SrcObj, resultLineObjs(lineInx)) Then
                            Continue For
                        End If
                        If CadObjs Is Nothing Then
                            ReDim CadObjs(0)
                        Else
                            ReDim Preserve CadObjs(CadObjs.Length)
                        End If
                        CadObjs(CadObjs.Length - 1) = resultLineObjs(lineInx)
                    End If
                Next
                ' Appends the kept lines after any entries CalcGriders already holds, so repeated
                ' calls add up in one array.
                If CadObjs IsNot Nothing Then
                    For grderInx As Integer = 0 To CadObjs.Length - 1
                        Dim tempBeg As PointDouble = New PointDouble()
                        Dim tempend As PointDouble = New PointDouble()
                        CadObjs(grderInx).GetBegEndPoint(tempBeg, tempend)
                        Dim testdist As Double = ComponentMath.GetPtToLine(destBeg, destend, tempBeg)
                        If CalcGriders Is Nothing Then
                            ReDim CalcGriders(0)
                        Else
                            ReDim Preserve CalcGriders(CalcGriders.Length)
                        End If
                        CalcGriders(CalcGriders.Length - 1) = CadObjs(grderInx)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 过滤房间或者自定义地面上被挡住的面积，由于房间算不到梁下面，所以滤掉的只有小于区域的面积
    ''' 地面上不考虑标高，滤掉之后计算房间面积时将不应计算被障碍物遮挡部分
    ''' </summary>
    ''' <param name="lineObjs"></param>
    ''' <param name="arcObjs"></param>
    ''' <param name="filteredLineObjs"></param>
    ''' <param name="filteredArcObjs"></param>
    ''' <remarks></remarks>
    Private Sub FilterLineGraphy(ByVal lineObjs() As PolyLineBlock, ByVal arcObjs() As ArcBlock, ByVal SrcObj As GraphicsBlock, ByRef filteredLineObjs() As CadLib.PolyLineBlock, ByRef filteredArcObjs() As CadLib.ArcBlock)
        ' With no boundary object, both inputs pass through unchanged as the outputs.
        If SrcObj Is Nothing Then
            filteredLineObjs = lineObjs
            filteredArcObjs = arcObjs
            Return
        End If
        ' The boundary is broken into its edge segments. If none come back, the inputs are
        ' returned as they are, just as when the boundary is missing.
        Dim TotalLineObjs As Collection = BaseGraphy.TransAreaobjToLineObj(SrcObj)
        If TotalLineObjs Is Nothing OrElse TotalLineObjs.Count = 0 Then
            filteredLineObjs = lineObjs
            filteredArcObjs = arcObjs
            Return
        End If

        ' Every boundary polyline is tested against the line for containment; a line can match
        ' several edges, and all of them are gathered in crossobjs.
        If lineObjs IsNot Nothing AndAlso lineObjs.Length > 0 Then
            For Each lineInx As PolyLineBlock In lineObjs
                Dim lineBeg As PointDouble = New PointDouble()
                Dim lineend As PointDouble = New PointDouble()
                lineInx.GetBegEndPoint(lineBeg, lineend)
                Dim isover As Boolean = False
                Dim crossobjs() As GraphicsBlock = Nothing
                For Each dobj As GraphicsBlock In TotalLineObjs
                    If TypeOf dobj Is PolyLineBlock Then
                        Dim ebeg As PointDouble = New PointDouble()
                        Dim eend As PointDouble = New PointDouble()
                        dobj.GetBegEndPoint(ebeg, eend)
                        If ComponentMath.IsLineCantionLine(lineBeg, lineend, ebeg, eend, False) Then
                            If crossobjs Is Nothing Then
                                ReDim crossobjs(0)
                            Else
                                ReDim Preserve crossobjs(crossobjs.Length)
                            End If
                            crossobjs(crossobjs.Length - 1) = dobj
                            isover = True
                        End If
                    End If
                Next

                ' A line that matches no boundary edge is kept whole. The outputs are appended to,
                ' so any entries the caller passed in stay at the front.
                If isover = False Then
                    If filteredLineObjs Is Nothing Then
                        ReDim filteredLineObjs(0)
                    Else
                        ReDim Preserve filteredLineObjs(filteredLineObjs.Length)
                    End If
                    filteredLineObjs(filteredLineObjs.Length - 1) = lineInx
                Else
                    Dim tempCadObj As CadLib.GraphicsBlock = Nothing
                    For Each tobj As CadLib.GraphicsBlock In crossobjs
                        ' For a matched line, one overlap piece is added per matching edge, then
                        ' the remainder outside all matched edges. One input can therefore give
                        ' several outputs.
                        tempCadObj = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(lineInx, tobj)
                        If tempCadObj IsNot Nothing Then
                            If filteredLineObjs Is Nothing Then
                                ReDim filteredLineObjs(0)
                            Else
                                ReDim Preserve filteredLineObjs(filteredLineObjs.Length)
                            End If
                            filteredLineObjs(filteredLineObjs.Length - 1) = tempCadObj
                        End If
                    Next
                    Dim tempCadObj2() As GraphicsBlock = Nothing
                    ' GetNotOverPart fills tempCadObj2 with the parts of the line outside every
                    ' matched edge; Nothing means no remainder is added.
                    BaseGraphy.GetNotOverPart(lineInx, crossobjs, tempCadObj2)
                    If tempCadObj2 IsNot Nothing Then
                        For Each tobj As CadLib.GraphicsBlock In tempCadObj2
                            If filteredLineObjs Is Nothing Then
                                ReDim filteredLineObjs(0)
                            Else
                                ReDim Preserve filteredLineObjs(filteredLineObjs.Length)
                            End If
                            filteredLineObjs(filteredLineObjs.Length - 1) = tobj
                        Next
                    End If
                End If
            Next
        End If

        If arcObjs IsNot Nothing AndAlso arcObjs.Length > 0 Then
            For Each arcObjInx As ArcBlock In arcObjs
                ' Both angles are taken as 360 minus the stored value. StartAng 30 and EndAng 120
                ' give arcStartAng 330 and arcTopAng 240. The boundary arcs get the same change,
                ' so the comparison stays consistent.
                Dim arcTopAng As Double = 360 - arcObjInx.EndAng
                Dim arcStartAng As Double = 360 - arcObjInx.StartAng
                ' Radius and centre come from the arc's bounding rectangle, not from stored
                ' fields. The same derivation is used for each boundary arc below.
                Dim arcr As Double = ComponentMath.GetRadiusByMbr(arcObjInx.DblMbr)
                Dim arcOriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(arcObjInx.DblMbr)
                Dim isover As Boolean = False
                Dim crossobjs() As GraphicsBlock = Nothing
                For Each dobj As GraphicsBlock In TotalLineObjs
                    If TypeOf dobj Is ArcBlock Then
                        Dim tempTopAng As Double = 360 - CType(dobj, ArcBlock).EndAng
                        Dim tempStartAng As Double = 360 - CType(dobj, ArcBlock).StartAng
                        Dim tempr As Double = ComponentMath.GetRadiusByMbr(CType(dobj, ArcBlock).DblMbr)
                        Dim tempOriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(CType(dobj, ArcBlock).DblMbr)
                        ' Only boundary ArcBlocks are compared, so a line edge never splits an
                        ' arc. An arc matching no boundary arc passes through whole.
                        If ComponentMath.IsArcContainArc(arcOriginPt, arcr, arcTopAng, arcStartAng, tempOriginPt, tempr, tempTopAng, tempStartAng) Then
                            If crossobjs Is Nothing Then
                                ReDim crossobjs(0)
                            Else
                                ReDim Preserve crossobjs(crossobjs.Length)
                            End If
                            crossobjs(crossobjs.Length - 1) = dobj
                            isover = True
                        End If
                    End If
                Next

                ' Uses the same rules as the line pass: a whole arc when nothing matches,
                ' otherwise the overlap pieces followed by the non-overlapping remainder.
                If isover = False Then
                    If filteredArcObjs Is Nothing Then
                        ReDim filteredArcObjs(0)
                    Else
                        ReDim Preserve filteredArcObjs(filteredArcObjs.Length)
                    End If
                    filteredArcObjs(filteredArcObjs.Length - 1) = arcObjInx
                Else
                    Dim tempCadObj As CadLib.GraphicsBlock = Nothing
                    For Each tobj As CadLib.GraphicsBlock In crossobjs
                        tempCadObj = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(arcObjInx, tobj)
                        If tempCadObj IsNot Nothing Then
                            If filteredArcObjs Is Nothing Then
                                ReDim filteredArcObjs(0)
                            Else
                                ReDim Preserve filteredArcObjs(filteredArcObjs.Length)
                            End If
                            filteredArcObjs(filteredArcObjs.Length - 1) = tempCadObj
                        End If
                    Next
                    Dim tempCadObj2() As GraphicsBlock = Nothing
                    BaseGraphy.GetNotOverPart(arcObjInx, crossobjs, tempCadObj2)
                    If tempCadObj2 IsNot Nothing Then
                        For Each tobj As CadLib.GraphicsBlock In tempCadObj2
                            If filteredArcObjs Is Nothing Then
                                ReDim filteredArcObjs(0)
                            Else
                                ReDim Preserve filteredArcObjs(filteredArcObjs.Length)
                            End If
                            filteredArcObjs(filteredArcObjs.Length - 1) = tobj
                        Next
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 房间或者自定义地面上安装的门窗洞
    ''' 计算遮挡的体积
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetDoorShadowArea(ByVal colCrossMCD As Collection, listLDMBoard As List(Of Element), ByRef col3DCheckId As Collection) As Double
        ' The result stays 0 when no elements are passed in.
        GetDoorShadowArea = 0.0#
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return GetDoorShadowArea
        End If

        '归属于当前房间或者本自定义地面上的模型构件将会被进行受影响的处理
        Dim curRoomLowestHeight As Double = 0.0#
        Dim curRoomTopestHeight As Double = 0.0#
        Dim curMCDLowestHeight As Double = 0.0#
        Dim curMCDTopestHeight As Double = 0.0#
        Dim areaThres As Double = 0.0#
        Dim ProjVolume As Double = 0.0#
        For Each curMcd As Element In colCrossMCD
            If areaThres > 0.0# Then
                areaThres = 0.0#
            End If
            '数据传过来的时候已经被限制在一个楼板之下
            Call GetBoardAbsoluteUDHeight(m_doc, RoomCurEle, curRoomLowestHeight, curRoomTopestHeight)
            '房间的潮湿径迹之上，其他不处理
            If TypeOf curMcd Is FamilyInstance Then
                Call GetMCDRealUDHeight(m_doc, curMcd, curMCDLowestHeight, curMCDTopestHeight)
                Dim crossType As Integer = 0
                ' The band runs from the room top to the room top plus tjxHeight, with heights cut
                ' to integers by CInt. An element is skipped only when IsCross reports no crossing
                ' and it also does not lie inside the band.
                If Not BaseGraphy.IsCross(
                                     CInt(curRoomTopestHeight + tjxHeight), CInt(curRoomTopestHeight),
                                     CInt(curMCDLowestHeight), CInt(curMCDTopestHeight), crossType
                                    ) AndAlso
                                    Not (
                                         curMCDTopestHeight <= curRoomTopestHeight + tjxHeight AndAlso
                                         curMCDLowestHeight >= curRoomTopestHeight) Then
                    Continue For
                End If
                ' Uses the edges of the room board's bottom outline. If that yields nothing, the
                ' function returns 0 at once and drops any volume already summed for earlier
                ' elements.
                Dim SrcCollection As Collection = BaseGraphy.TransAreaobjToLineObj(BaseGraphy.GetBoardBottomAreaObj(RoomCurEle))
                If SrcCollection Is Nothing OrElse SrcCollection.Count = 0 Then
                    Return 0.0#
                End If

                Dim faceType As String = RevitLib.RevitDBOClass.GetProperValue(curMcd, m_doc, OBJ_FACETYPE)
                Dim ThicknessOfIn As Double = 0.0#
                ' The deducted thickness comes from the element type's parameter. Non-numeric or
                ' missing text leaves it at 0, so the full wall thickness is used.
                Dim valueThicknessType As String = RevitLib.RevitDBOClass.GetProperValue(m_doc.GetElement(curMcd.GetTypeId), m_doc, SP_厚度值)
                If valueThicknessType IsNot Nothing AndAlso IsNumeric(valueThicknessType) Then
                    ThicknessOfIn = CDbl(valueThicknessType)
                End If
                ' Elements whose face type equals VALUE_FACEOPEN are tested per location piece;
                ' all others are tested with one location graphic.
                If faceType = VALUE_FACEOPEN Then
                    '如果门窗过“防水区域板底标高-120mm”，则开口上反100mm进行减扣；（若门侧面与区域相交或者门窗高度低于防水高度,则不进行减扣）
                    For Each curLdmPosiObj As LevelLineGraphy In BaseGraphy.ConstructMLCLocation(m_doc, curMcd)
                        curMCDTopestHeight = curLdmPosiObj.upheight
                        curMCDLowestHeight = curLdmPosiObj.downheight
                        crossType = 0
                        ' The band test here passes the piece's heights top-first and keeps any
                        ' overlap. With roomTop 3000 and tjxHeight 100, a piece spanning 2900 to
                        ' 3050 is kept, since 2900 <= 3100 and 3050 >= 3000.
                        If Not BaseGraphy.IsCross(
                                                 CInt(curRoomTopestHeight + tjxHeight), CInt(curRoomTopestHeight),
                                                 CInt(curMCDTopestHeight), CInt(curMCDLowestHeight), crossType
                                                ) AndAlso
                                                Not (
                                                     curMCDLowestHeight <= curRoomTopestHeight + tjxHeight AndAlso
                                                     curMCDTopestHeight >= curRoomTopestHeight) Then
                            Continue For
                        End If
                        Dim curMcdGraphy As CadLib.GraphicsBlock = curLdmPosiObj.lineGraphy
                        ' Wall thickness is read from the host element. A piece with no host or no
                        ' graphic is skipped.
                        Dim hostWallEle As Element = CType(curMcd, FamilyInstance).Host
                        If hostWallEle Is Nothing OrElse curMcdGraphy Is Nothing Then
                            Continue For
                        End If
                        Dim hostWallPLY As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, hostWallEle)
                        For Each tempobjInx As CadLib.GraphicsBlock In SrcCollection
                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(tempobjInx, curMcdGraphy) Then
                                ' Only board edges parallel to the piece count. An edge is near
                                ' enough when its distance is at most half the wall thickness plus
                                ' 10; a 200 thickness accepts up to 110.
                                Dim movedist As Double = BaseGraphy.GetTowObjDist(tempobjInx, curMcdGraphy)
                                If movedist - hostWallPLY / 2 - 10.0# <= 0.0# Then
                                    Dim tempbeg As New PointDouble()
                                    Dim tempend As New PointDouble()
                                    tempobjInx.GetBegEndPoint(tempbeg, tempend)
                                    ' The piece is moved by that distance relative to the edge's
                                    ' start point. projLen is the length it shares with the edge.
                                    Dim projLen As Double = GraphicsMathLib.LayerObjectClass.GetCrossPartLen(GraphicsMathLib.LayerObjectClass.GetMoveObj(curMcdGraphy, movedist, tempbeg), tempobjInx)
                                    ' Pairs with projLen times wall thickness under 1000 are
                                    ' ignored. Otherwise projLen times (thickness minus
                                    ' ThicknessOfIn) is added; 900, 200 and 50 give 135000.
                                    If projLen * hostWallPLY >= 1000.0# Then
                                        ProjVolume += projLen * (hostWallPLY - ThicknessOfIn)
                                        ' col3DCheckId must not be Nothing. The key check keeps
                                        ' Collection.Add from failing on a duplicate key, and each
                                        ' element is recorded once even if it adds volume several
                                        ' times.
                                        If Not col3DCheckId.Contains(curMcd.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(curMcd.Id.IntegerValue, curMcd.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                Else
                    '如果门窗过“防水区域板底标高-120mm与100mm之和”，则计入吊顶体积。
                    Dim curMcdGraphy As CadLib.GraphicsBlock = BaseGraphy.ConstructDoorWindowLocation(m_doc, curMcd)
                    Dim hostWallEle As Element = CType(curMcd, FamilyInstance).Host
                    If hostWallEle Is Nothing OrElse curMcdGraphy Is Nothing Then
                        Continue For
                    End If
                    Dim hostWallPLY As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, hostWallEle)
                    For Each tempobjInx As CadLib.GraphicsBlock In SrcCollection
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(tempobjInx, curMcdGraphy) Then
                            Dim movedist As Double = BaseGraphy.GetTowObjDist(tempobjInx, curMcdGraphy)
                            If movedist - hostWallPLY / 2 - 10.0# <= 0.0# Then
                                Dim tempbeg As New PointDouble()
                                Dim tempend As New PointDouble()
                                tempobjInx.GetBegEndPoint(tempbeg, tempend)
                                Dim projLen As Double = GraphicsMathLib.LayerObjectClass.GetCrossPartLen(GraphicsMathLib.LayerObjectClass.GetMoveObj(curMcdGraphy, movedist, tempbeg), tempobjInx)
                                If projLen * hostWallPLY >= 1000.0# Then
                                    If Not col3DCheckId.Contains(curMcd.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(curMcd.Id.IntegerValue, curMcd.Id.IntegerValue.ToString)
                                    End If
                                    ProjVolume += projLen * (hostWallPLY - ThicknessOfIn)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' The summed volume is halved, so 135000 gives 67500.
        GetDoorShadowArea = ProjVolume / 2

    End Function

    ''' <summary>
    ''' 沙井、地漏、存水弯如果在房间或者自定义地面上
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetSBJCArea(ByVal colCrossSBJC As Collection, ByVal condition As Double, ByRef col3DCheckId As Collection) As Double
        ' The result stays 0 when no elements are passed in.
        GetSBJCArea = 0.0#
        If colCrossSBJC Is Nothing OrElse colCrossSBJC.Count = 0 Then
            Return GetSBJCArea
        End If

        '归属于当前房间或者本自定义地面上的模型构件将会被进行受影响的处理
        Dim ProjVolume As Double = 0.0#
        Dim curRoomLowestHeight As Double = 0.0#
        Dim curRoomTopestHeight As Double = 0.0#
        Dim curMCDLowestHeight As Double = 0.0#
        Dim curMCDTopestHeight As Double = 0.0#
        ' Heights here come from curEle, not from RoomCurEle used by GetDoorShadowArea.
        Call GetBoardAbsoluteUDHeight(m_doc, curEle, curRoomLowestHeight, curRoomTopestHeight)
        ' Overlap needs CurGraphy. Without it the result is 0 even when elements are given.
        If CurGraphy Is Nothing Then
            Return 0.0#
        End If
        For Each curMcd As Element In colCrossSBJC
            '沙井、存水弯、地漏的高度要么在基础层上，要么低于基础板
            Call GetDLCTUpDownHeight(m_doc, m_app, curMcd, curMCDLowestHeight, curMCDTopestHeight)
            Dim crossType As Integer = 0
            ' An element is kept when its height range crosses the room board's range, or when its
            ' top lies within 20 of the board bottom. With the bottom at 0, a top of 15 is kept
            ' and a top of 25 is skipped if no crossing is found.
            If Not BaseGraphy.IsCross(
                                     CInt(curRoomLowestHeight), CInt(curRoomTopestHeight),
                                     CInt(curMCDLowestHeight), CInt(curMCDTopestHeight), crossType
                                    ) AndAlso
                    Math.Abs(curMCDTopestHeight - curRoomLowestHeight) >= 20.0# Then
                Continue For
            End If

            '获取最低排水图属
            Dim lowestTubeGraph As CadLib.GraphicsBlock = CalcGeometry2D.GetLowestTopestAreaGraphy(m_doc, m_app, curMcd).lowestGraphy
            If lowestTubeGraph Is Nothing Then
                Continue For
            End If
            Dim BlocksArr() As CadLib.GraphicsBlock = Nothing
            ' BlocksArr receives the overlap pieces of CurGraphy and the element graphic. Their
            ' areas are summed per element.
            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, lowestTubeGraph, BlocksArr)
            If BlocksArr IsNot Nothing Then
                Dim ProJvolume1 As Double = 0.0#
                Dim blockInx As CadLib.GraphicsBlock
                For Each blockInx In BlocksArr
                    ProJvolume1 += blockInx.CalcArea()
                Next

                ' The comparison is strict, so an overlap equal to condition is ignored. With the
                ' default 0, any positive overlap counts.
                If ProJvolume1 > condition Then
                    ProjVolume += ProJvolume1
                    If Not col3DCheckId.Contains(curMcd.Id.IntegerValue.ToString) Then
                        col3DCheckId.Add(curMcd.Id.IntegerValue, curMcd.Id.IntegerValue.ToString)
                    End If
                End If
            End If
        Next
        ' Unlike the door deduction, the summed overlap area is returned without halving.
        GetSBJCArea = ProjVolume
    End Function

    Private Sub GetLDMAreaFormula(ldmHole As Collection, ByRef length As Double, ByRef width As Double, ByRef area As Double, ByRef formula As String, Optional condition As Double = 0)
        ' The length-by-width form is tried only when roomAreaObj has no holes. Any hole forces
        ' the plain area value.
        If (roomAreaObj.holeObjs Is Nothing OrElse roomAreaObj.holeObjs.Length = 0) Then
            ' When the outline yields a length and width, the text becomes their product in
            ' metres; 3600 and 2400 are divided to 3.6 and 2.4 before CTDbl formats them.
            If BaseGraphy.CalcArea(roomAreaObj.areaObj, length, width, area) Then
                formula += "(" + CTDbl(length / 1000) + "m*" + CTDbl(width / 1000) + "m)"
            Else
                area = roomAreaObj.CalcArea()
                formula += CTDbl(area / 1000 / 1000)
            End If
        Else
            ' Otherwise area is the full area, and the formula gets it divided by 1000 twice, so
            ' 8640000 becomes 8.64. Text is always appended to the caller's formula, never
            ' replacing it.
            area = roomAreaObj.CalcArea()
            formula += CTDbl(area / 1000 / 1000)
        End If
    End Sub

#End Region

End Class
