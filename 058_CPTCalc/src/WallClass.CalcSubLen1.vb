' Measures how much of the current wall's cut outline CurGraphy is overlapped by neighbouring
' walls and decorations, and returns that total as an Integer. CalcSubLen1 filters the candidates
' in colCrossWall by wall kind and top elevation, builds a footprint for each one, and intersects
' that footprint with CurGraphy. A tie-break tree then decides whether each overlap piece counts
' toward curEle. Counted pieces are added after subtracting edges shared with columns and earlier
' footprints, and are recorded in colWallAreaObj and col3DCheckId. Fitment-type footprints are
' appended to the ByRef wallObjs array, so the order of colCrossWall and any wallObjs carried
' between calls change later results.
Imports System.Runtime.InteropServices.ComTypes
Imports Autodesk.Revit.UI
Imports CadLib.CadCore
Imports CadLib.GraphicsBlock
Imports CPTCalc.ComponentConditionClass
Imports CPTCalc.ComponentsAreaClass
Imports CPTCalc.ConditionOperate
Imports CPTCalc.ConstructBaseClass
Imports CPTCalc.DecorateInfo
Imports CPTCalc.OpeningObjectClass
Imports ElevationLib.ComponentCore
Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib.SetRule
Imports ElevationLib.TransForm
Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.PubModule
Imports ProjectXmlAndImge
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CadLib.AxEWDRAWLib.AxEWDraw
Imports CadLib.MathClass
Imports CPTCalc.Judgement
Imports CPTCalc.WallSearchBaseClass
Imports CPTCalc.WindowPolygonClass
Imports CPTCalc.WinExclude
Imports CptLib.ComponentsAreaClass
Imports CptLib.JudgeRationalityClass
Imports CPTCalc.RunTimeClass
Imports CptLib.WindowInfoClass
Imports CptLib.TwoPointSearchComponents
Imports CPTCalc.DesignParameter
Imports CptLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase


#Region "根据墙的轮廓进行构件面积的计算(可指定是计算立面还是粉刷)"
    ''' <summary>
    ''' 根据墙的轮廓进行构件面积的计算(可指定是计算立面还是粉刷)
    ''' </summary>
    ''' <param name="colCrossWall">用于判断的元素集合</param>
    ''' <param name="cutObj">切割墙面的图元</param>
    ''' <param name="isUltra">是否是超高墙面</param>
    ''' <param name="Poleobjs">柱子图元</param>
    ''' <param name="colWallAreaObj">构件面积计算结果集合</param>
    Private Function CalcSubLen1(ByVal colCrossWall As Collection, ByVal cutObj As GraphicsBlock, ByVal isUltra As Boolean, _
                                 ByVal Poleobjs() As GraphicsBlock, ByRef colWallAreaObj As Collection, ByRef wallObjs() As GraphicsBlock, ByRef col3DCheckId As Collection) As Integer
        ' An empty or missing candidate collection yields 0 without touching colWallAreaObj or
        ' wallObjs.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0
        Dim totalAreas As Double = 0
        ' Created here so callers may pass Nothing; because it is ByRef, the caller receives the
        ' new collection.
        If colWallAreaObj Is Nothing Then colWallAreaObj = New Collection
        Dim totalArea As Double = 0
        Dim wallUpHeight As Integer = Me.upheight
        Dim downHeight As Integer = Me.downHeight
        ' An ultra-high face raises the lower bound by CGCondition. When the wall top does not
        ' exceed that raised bound, for example upheight 3000 with downHeight plus CGCondition
        ' equal to 3000, 0 is returned.
        If isUltra Then
            If wallUpHeight <= downHeight + CGCondition Then Return 0
            downHeight += CGCondition
        End If
        Dim PBgn As PointDouble = Nothing, PEnd As PointDouble = Nothing
        ' PBgn and PEnd are the cutting line's endpoints, later compared with each neighbour's
        ' centre line and footprint to classify how the two walls meet.
        cutObj.GetBegEndPoint(PBgn, PEnd)
        ' Thickness of the current wall, used only in the tie-breaks where both walls share type
        ' and top.
        Dim Eleply As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, curEle)

        '获取元素对象中的exceptObj
        Dim exceptObj As GraphicsBlock = Nothing
        ' exceptObj is the current wall's own footprint. Decorate walls get a constructed area
        ' outline and others their wall graphic, mirroring how each neighbour's areaObj is built
        ' below.
        Dim thisclassType = ElevationLib.MemoryProperDataClass.GetComponentClassName(curEle, PubModule.m_doc, Cpt_wallName)
        '内外墙装修墙，物业管理+高级装修
        If thisclassType = WallDecorateName Then
            exceptObj = BaseGraphy.ConstructWallAreaObj(curEle)
        Else
            exceptObj = BaseGraphy.GetWallGraphy(curEle)
        End If

        ' curHeight is compared with each neighbour's height ht in the tie-breaks.
        Dim curHeight As Integer = CInt(GetWallHeight(PubModule.m_doc, curEle))
        Dim judge As New Judgement

        '-----------开始计算面积-------------------
        For Each cpt As Element In colCrossWall
            ' Only Wall elements are considered; other element types in colCrossWall are passed
            ' over.
            If TypeOf cpt Is Wall Then          '墙
                Dim classType = ElevationLib.MemoryProperDataClass.GetComponentClassName(cpt, PubModule.m_doc, Cpt_wallName)
                ' A candidate must be a T wall, a Q wall, a wall decoration or a floor decoration.
                ' A T-wall current element pairs only with other T walls, and a door-set or
                ' sand-door element ignores wall decorations.
                If IsTWall(cpt) OrElse IsQWall(cpt) OrElse classType = WallDecorateName OrElse classType = FloorDecorateName Then
                    If IsTWall(curEle) Then
                        If Not IsTWall(cpt) Then
                            Continue For
                        End If
                    Else
                        If (thisclassType = DoorSetName OrElse thisclassType = SandDoorName) AndAlso classType = WallDecorateName Then
                            Continue For
                        End If
                    End If
                    Dim cptUpHt As Integer = 0
                    Dim cptDownHt As Integer = 0
                    ' cptUpHt and cptDownHt receive the neighbour's absolute top and bottom, which
                    ' are stored on each result record.
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, cpt, cptUpHt, cptDownHt) '计算另一道面相对当前面立面长度的高度
                    Dim ply As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, cpt)
                    Dim tmpLen As Integer = 0
                    ' A neighbour counts only when the current wall's top lies within its vertical
                    ' span, bounds included. A top of 3000 qualifies against a span of 0 to 3300
                    ' but not against one of 3200 to 6000.
                    If wallUpHeight <= cptUpHt AndAlso wallUpHeight >= cptDownHt Then
                        Dim ht As Integer = CInt(GetWallHeight(PubModule.m_doc, cpt)) '另一道墙的高度
                        Dim isSame As Boolean = False
                        ' isSame marks equal tops; only then do the thickness, height and id
                        ' tie-breaks below apply.
                        If wallUpHeight = cptUpHt Then
                            isSame = True
                        End If
                        ' A neighbour without a line graphic is skipped entirely, so it neither
                        ' adds to the total nor joins wallObjs.
                        Dim tCptObj As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, cpt)
                        Dim tBgn As PointDouble, tEnd As PointDouble
                        If tCptObj IsNot Nothing Then
                            tCptObj.GetBegEndPoint(tBgn, tEnd)
                            Dim areaObj As GraphicsBlock = Nothing
                            ' When a Q wall meets a T wall, the T wall's footprint is rebuilt from
                            ' its midline extended toward curEle and widened using half its
                            ' thickness, so it reaches the current wall. If the extension fails,
                            ' the neighbour is skipped.
                            If IsQWall(curEle) AndAlso IsTWall(cpt) Then
                                Dim findObjContain As New Collection
                                findObjContain.Add(curEle)
                                areaObj = BaseGraphy.GetWallMidlineObj(cpt)
                                areaObj = GetExtendWallLocation(areaObj, cpt, curEle)
                                If areaObj Is Nothing Then
                                    Continue For
                                End If
                                Dim tply = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, cpt)
                                areaObj = BaseGraphy.GetAreaObj(areaObj, CInt(tply / 2))
                            Else
                                If classType = WallDecorateName Then
                                    areaObj = BaseGraphy.ConstructWallAreaObj(cpt)
                                Else
                                    areaObj = BaseGraphy.GetWallGraphy(cpt)
                                End If
                            End If
                            Dim colOver() As GraphicsBlock = Nothing
                            If areaObj IsNot Nothing Then
                                ' colOver receives the pieces where CurGraphy overlaps the
                                ' neighbour's footprint. No overlap leaves it Nothing, and the
                                ' neighbour is skipped.
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, areaObj, colOver)
                            End If
                            If colOver Is Nothing Then
                                Continue For
                            End If
                            Dim objSame As Boolean = False
                            ' objSame is set when the two centre lines share an endpoint; this
                            ' end-to-end case is checked first in the decision tree.
                            If GraphicsMathLib.ComponentMath.IsSamePoint(PBgn, tBgn) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(PBgn, tEnd) OrElse
                                GraphicsMathLib.ComponentMath.IsSamePoint(PEnd, tBgn) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(PEnd, tEnd) Then
                                objSame = True
                            End If

                            '对比两个构件的高度-----------
                            Dim isB As Boolean = False
                            ' isBig is the last tie-break when both walls match in type, top,
                            ' thickness and height.
                            Dim isBig As Boolean = IsBigger(curEle, cpt, isB)
                            '-----------------------------
                            Dim isOnCpt As Boolean = False
                            Dim isSameBottom As Boolean = False
                            ' A neighbour endpoint on the boundary of the current footprint sets
                            ' both isSameBottom and isOnCpt; an endpoint merely inside it sets
                            ' only isOnCpt.
                            If GraphicsMathLib.OverlayClass.IsOnObjPath(exceptObj, tBgn) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(exceptObj, tEnd) Then
                                isSameBottom = True
                                isOnCpt = True
                            ElseIf GraphicsMathLib.LayerObjectClass.IsVisible(exceptObj, tBgn) OrElse GraphicsMathLib.LayerObjectClass.IsVisible(exceptObj, tEnd) Then
                                isOnCpt = True
                            End If
                            Dim iscptOn As Boolean = False
                            Dim ispointObjOn As Boolean = False
                            ' The same test in the other direction: a current endpoint on the
                            ' neighbour footprint's boundary sets ispointObjOn and iscptOn, and
                            ' one inside it sets only iscptOn.
                            If GraphicsMathLib.OverlayClass.IsOnObjPath(areaObj, PBgn) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(areaObj, PEnd) Then
                                ispointObjOn = True
                                iscptOn = True
                            ElseIf GraphicsMathLib.LayerObjectClass.IsVisible(areaObj, PBgn) OrElse GraphicsMathLib.LayerObjectClass.IsVisible(areaObj, PEnd) Then
                                iscptOn = True
                            End If
                            Dim isSameType As Boolean = judge.IsSameTypeWall(PubModule.m_doc, cpt, curEle)
                            ' IsCptLineoverCpt stays True only if every side line parallel to the
                            ' current wall's midline lies over the neighbour's footprint.
                            Dim cptLines() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
                            Dim IsCptLineoverCpt As Boolean = True
                            For Each obj As GraphicsBlock In cptLines
                                If Not OverlayClass.IsLineOverAreaGraphy(obj, areaObj) Then
                                    IsCptLineoverCpt = False
                                    Exit For
                                End If
                            Next
                            Dim calAreas As Double = 0.0
                            If tmpLen < curHeight OrElse Not isSameBottom AndAlso isOnCpt Then
                                Dim FuzhuObj() As GraphicsBlock = Nothing
                                Dim overObjs As UnionBlock() = Nothing
                                OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, exceptObj, areaObj, overObjs)
                                FuzhuObj = overObjs
                                If FuzhuObj IsNot Nothing Then
                                    For Each obj As GraphicsBlock In FuzhuObj
                                        calAreas += obj.CalcArea
                                    Next
                                End If
                            End If
                            '-------------------计算所有柱子的面积和---------------------------
                            For Each Fobj As GraphicsBlock In colOver
                                Dim i As Integer = 0
                                Dim sunLength As Double = 0
                                If Poleobjs IsNot Nothing Then
                                    ' When a column fully contains the piece, the loop exits early
                                    ' and leaves i below Poleobjs.Length; a completed loop leaves
                                    ' i equal to Length. With three columns where the second
                                    ' contains the piece, the loop stops at i = 1 and the piece is
                                    ' skipped.
                                    For i = 0 To Poleobjs.Length - 1
                                        If LayerObjectClass.IsFullContain(Poleobjs(i), Fobj) Then
                                            Exit For
                                        End If
                                        Dim subCol As New Collection
                                        ' LineArea returns 0 when the piece and the column share
                                        ' no edge. Otherwise subCol holds the four coordinates
                                        ' passed to CalcDistance.
                                        Dim idx As Integer = ComponentMath.LineArea(Fobj, Poleobjs(i), subCol)
                                        If idx = 0 Then Continue For
                                        sunLength += CalcDistance(CDbl(subCol.Item(1)), CDbl(subCol.Item(2)), CDbl(subCol.Item(3)), CDbl(subCol.Item(4)))
                                    Next
                                    If i < Poleobjs.Length Then Continue For
                                End If
                                '----------累加所有墙面的面积，用共边的累加--------------
                                If wallObjs IsNot Nothing Then
                                    For i = 0 To wallObjs.Length - 1
                                        If LayerObjectClass.IsFullContain(wallObjs(i), Fobj) Then
                                            Exit For
                                        End If
                                        Dim subCol As New Collection
                                        Dim idx As Integer = ComponentMath.LineArea(Fobj, wallObjs(i), subCol)
                                        If idx = 0 Then Continue For
                                        sunLength += CalcDistance(CDbl(subCol.Item(1)), CDbl(subCol.Item(2)), CDbl(subCol.Item(3)), CDbl(subCol.Item(4)))
                                    Next
                                    If i < wallObjs.Length Then Continue For
                                End If
                                '----------------------------------------------------------
                                totalArea = Fobj.CalcLen()
                                If totalArea - sunLength <= 0 Then Continue For
                                totalArea = CInt(totalArea - sunLength)
                                ' The record stores the neighbour's whole footprint, id and
                                ' vertical span, not the individual piece.
                                Dim overObj As New OverObjClass
                                overObj.obj = areaObj
                                overObj.id = cpt.Id.IntegerValue
                                overObj.upHeight = cptUpHt
                                overObj.downHeight = cptDownHt
                                Dim isok As Boolean = False
                                ' In the first six branches, differing types, or the same type
                                ' with differing tops, accept the piece outright. The last branch
                                ' accepts only with isSameBottom, so when iscptOn and isOnCpt are
                                ' both set without isSameBottom, the piece is rejected.
                                If objSame Then
                                    If isSameType Then
                                        If isSame Then
                                            ' For an end-to-end join of same-type walls with equal
                                            ' tops, the piece counts only when the neighbour is
                                            ' taller, for example ht 3300 against curHeight 3000.
                                            If ht > curHeight Then
                                                isok = True
                                            End If
                                        Else
                                            isok = True
                                        End If
                                    Else
                                        isok = True
                                    End If
                                ElseIf LayerObjectClass.IsParallelObj(cutObj, tCptObj) Then
                                    If isSameType Then
                                        If isSame Then
                                            If Eleply < ply Then
                                                isok = True
                                            ElseIf Math.Abs(Eleply - ply) < 0.00001 Then
                                                If curHeight < ht Then
                                                    isok = True
                                                ElseIf Math.Abs(curHeight - ht) < 0.00001 Then
                                                    ' With two otherwise identical parallel walls whose
                                                    ' ids are 101 and 205, the overlap counts only when
                                                    ' 101 is the current wall, so the pair is measured
                                                    ' once.
                                                    If curEle.Id.IntegerValue < cpt.Id.IntegerValue Then
                                                        isok = True
                                                    End If
                                                End If
                                            End If
                                        Else
                                            isok = True
                                        End If
                                    Else
                                        isok = True
                                    End If
                                ElseIf Not iscptOn AndAlso Not isOnCpt Then
                                    If isSameType Then
                                        If isSame Then
                                            If Eleply < ply Then
                                                isok = True
                                            ElseIf Math.Abs(Eleply - ply) < 0.00001 Then
                                                If curHeight < ht Then
                                                    isok = True
                                                ElseIf Math.Abs(curHeight - ht) < 0.00001 Then
                                                    If isBig Then
                                                        isok = True
                                                    End If
                                                End If
                                            End If
                                        Else
                                            isok = True
                                        End If
                                    Else
                                        isok = True
                                    End If
                                ElseIf iscptOn AndAlso Not isOnCpt Then
                                    If isSameType Then
                                        If isSame Then
                                            If curHeight <= ht Then
                                                isok = True
                                            End If
                                        Else
                                            isok = True
                                        End If
                                    Else
                                        isok = True
                                    End If
                                ElseIf isOnCpt AndAlso Not iscptOn Then
                                    If isSameType Then
                                        If isSame Then
                                            If curHeight < ht Then
                                                isok = True
                                            End If
                                        Else
                                            isok = True
                                        End If
                                    Else
                                        isok = True
                                    End If
                                ElseIf Not ispointObjOn AndAlso isSameBottom Then
                                    If isSameType Then
                                        If isSame Then
                                            If curHeight <= ht Then
                                                isok = True
                                            End If
                                        Else
                                            isok = True
                                        End If
                                    Else
                                        isok = True
                                    End If
                                ElseIf ispointObjOn Then
                                    If isSameBottom Then
                                        If isSameType Then
                                            If isSame Then
                                                If Eleply < ply Then
                                                    isok = True
                                                ElseIf Math.Abs(Eleply - ply) < 0.00001 Then
                                                    If curHeight < ht Then
                                                        isok = True
                                                    ElseIf Math.Abs(curHeight - ht) < 0.00001 Then
                                                        If isBig Then
                                                            isok = True
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                isok = True
                                            End If
                                        Else
                                            isok = True
                                        End If
                                    End If
                                End If
                                ' Each inner branch adds the same totalArea, so isok alone decides
                                ' the contribution.
                                If isok Then
                                    If tmpLen < curHeight Then
                                        totalAreas += totalArea
                                    Else
                                        If IsCptLineoverCpt Then
                                            totalAreas += totalArea
                                        Else
                                            If Not isSameBottom AndAlso isOnCpt Then
                                                totalAreas += totalArea
                                            Else
                                                totalAreas += totalArea
                                            End If
                                        End If
                                    End If
                                    ' col3DCheckId is keyed by the id string, so a neighbour is
                                    ' recorded once however many of its pieces count;
                                    ' colWallAreaObj gets one record per accepted piece.
                                    If Not col3DCheckId.Contains(cpt.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(cpt.Id.IntegerValue, cpt.Id.IntegerValue.ToString)
                                    End If
                                    colWallAreaObj.Add(overObj)
                                End If
                            Next

                            '----------------------------------
                            If classType = WallFitmentName OrElse classType = WallName1 Then '要把墙面装修计算的墙面去掉
                                If wallObjs Is Nothing Then
                                    ReDim wallObjs(0)
                                Else
                                    ' ReDim Preserve with an upper bound equal to the old Length
                                    ' grows the array by one slot, for example from 2 elements to
                                    ' 3, and the new last slot takes areaObj.
                                    ReDim Preserve wallObjs(wallObjs.Length)
                                End If
                                wallObjs(wallObjs.Length - 1) = areaObj
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' totalAreas is a Double sum of whole numbers, so CInt passes it to the caller as an
        ' Integer without rounding.
        Return CInt(totalAreas)
    End Function
#End Region

End Class
