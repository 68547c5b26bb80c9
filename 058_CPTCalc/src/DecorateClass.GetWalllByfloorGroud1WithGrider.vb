' Measures, for one floor slab, the lengths of walls and girders that rise above the slab and
' overlap its enlarged outline. Each matched piece is also fed to a deduction routine that adds
' further length, window area and formula text. Walls and girders are first filtered by height
' against the slab top and by plan overlap with CurGraphy. Then, for each line of the outline,
' their widened centerlines and any supplied columns are intersected with that line into flat
' groups of four values. A shared ordering routine turns those groups into pieces, which are
' summed by component class into the caller's ByRef totals, with m_doc, m_app, CurGraphy and
' DedMcmPRECISION supplying the document, outline and precision.
#Region "Imports"

Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports CPTCalc.BasalPropertyClass
Imports CPTCalc.BaseGraphy
Imports CPTCalc.CommClass
Imports CPTCalc.CurGraphyProParams
Imports CPTCalc.DecorateMoudle
Imports CPTCalc.NYProLib
Imports CPTCalc.StandardDeduction
Imports CptLib
Imports ElevationLib
Imports Func
Imports Func.CommClass
Imports GraphicsMathLib
Imports StringProtection
Imports System.Data.SqlClient
Imports System.Windows.Forms
#End Region
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' The ByRef totals mcdLen, fszcWallLen, fszcGriderLen and windowArea are only ever added to,
    ''' never reset, so the caller must zero them and pass formula empty or Nothing to get figures
    ''' for this slab alone.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub GetWalllByfloorGroud1(colCrossWall As Collection, colCrossGrider As Collection, ldmElem As Element,
                                       doc As Document, app As Autodesk.Revit.ApplicationServices.Application, qjHeight As Integer,
                                       poleObjs() As CadLib.GraphicsBlock, colPoleParam As Collection,
                                       ByRef mcdLen As Double, ByRef fszcWallLen As Double,
                                       ByRef fszcGriderLen As Double, ByRef windowArea As Double, ByRef formula As String,
                                       ByRef col3DCheckId As Collection)

        ' With neither crossing walls nor crossing girders there is nothing to measure, and the
        ' method returns before touching any output, even when columns were passed in
        ' colPoleParam.
        If (IsNothing(colCrossWall) OrElse colCrossWall.Count = 0) AndAlso
           (IsNothing(colCrossGrider) OrElse colCrossGrider.Count = 0) Then
            Exit Sub
        End If
        ' Filled by the call below with the slab's absolute top and bottom; every later height
        ' test compares component heights against these two values.
        Dim ldmAbsoluteBottomHeight As Integer = 0
        Dim ldmAbsoluteUpHeight As Integer = 0
        '计算楼层板的底页面图元绝对高度
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ldmElem, ldmAbsoluteUpHeight, ldmAbsoluteBottomHeight)
        '取加大范围的楼板描边线,接下来的所有图元计算都使用描边线，而不使用顶部Obj
        Dim colAreaObj = BaseGraphy.TransAreaobjToLineObj(CurGraphy)

        ' Each collection uses the same string as key and value, so it acts as a lookup set;
        ' QunLiangParams and GriderParams hold the class names that the branches near the end
        ' compare against, and all three are passed to the ordering routine.
        Dim wallParams As New Collection
        '设置参数顺序，'0:图元 1:顶部距离 2:底部距离 3:id
        wallParams.Add(ProtectedStrings.GetString(6850), ProtectedStrings.GetString(6850))
        wallParams.Add(ProtectedStrings.GetString(6860), ProtectedStrings.GetString(6860))
        wallParams.Add(ProtectedStrings.GetString(3334), ProtectedStrings.GetString(3334))
        Dim QunLiangParams As New Collection
        QunLiangParams.Add(ProtectedStrings.GetString(4468), ProtectedStrings.GetString(4468))
        QunLiangParams.Add(ProtectedStrings.GetString(4478), ProtectedStrings.GetString(4478))
        QunLiangParams.Add(ProtectedStrings.GetString(4488), ProtectedStrings.GetString(4488))
        QunLiangParams.Add(ProtectedStrings.GetString(4500), ProtectedStrings.GetString(4500))
        Dim GriderParams As New Collection
        GriderParams.Add(ProtectedStrings.GetString(3206), ProtectedStrings.GetString(3206))
        GriderParams.Add(ProtectedStrings.GetString(6780), ProtectedStrings.GetString(6780))
        GriderParams.Add(ProtectedStrings.GetString(6788), ProtectedStrings.GetString(6788))
        GriderParams.Add(ProtectedStrings.GetString(6798), ProtectedStrings.GetString(6798))

        '修正内墙面：根据高度，提取高于楼板上部的墙
        Dim colWall As New Collection

        ' A wall is kept only if its top is above the slab top, it either starts within 10 units
        ' of the slab top or passes BaseGraphy.IsCross, and its footprint overlaps CurGraphy; e.g.
        ' slab top 3000 and wall bottom 3005 give 5 < 10, so IsCross is bypassed.
        If Not IsNothing(colCrossWall) Then
            For Each crotElem As Element In colCrossWall
                If TypeOf (crotElem) Is Wall Then
                    Dim crotBottomHeight As Integer = 0
                    Dim crotUpHeight As Integer = 0
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, crotElem, crotUpHeight, crotBottomHeight)

                    If crotUpHeight > ldmAbsoluteUpHeight Then
                        ' The empty branch keeps a wall that sits on the slab top; any other wall
                        ' must pass the IsCross test or is skipped.
                        If Math.Abs(crotBottomHeight - ldmAbsoluteUpHeight) < 10 Then
                        ElseIf Not BaseGraphy.IsCross(ldmAbsoluteUpHeight, ldmAbsoluteBottomHeight, crotUpHeight, crotBottomHeight, 0) Then
                            Continue For '溜过，避免下一步计算
                        End If
                        '过滤掉不在范围内的墙
                        Dim WallObj = BaseGraphy.ConstructWallAreaObj(crotElem)

                        If OverlayClass.IsOverGraphy(CurGraphy, WallObj) Then
                            colWall.Add(crotElem)
                        End If
                    End If
                End If
            Next
        End If
        Dim colGriders As New Collection
        If Not IsNothing(colCrossGrider) Then
            For Each crotElem As Element In colCrossGrider
                Dim crotBottomHeight As Integer = 0
                Dim crotUpHeight As Integer = 0
                ' Unlike the wall height call, this one takes the bottom before the top, so the
                ' argument order must be kept when editing.
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crotElem, crotBottomHeight, crotUpHeight)

                If crotUpHeight > ldmAbsoluteUpHeight Then
                    If Math.Abs(crotBottomHeight - ldmAbsoluteUpHeight) < 10 Then
                        '不避免重复计量.
                    ElseIf Not BaseGraphy.IsCross(ldmAbsoluteUpHeight, ldmAbsoluteBottomHeight, crotUpHeight, crotBottomHeight, 0) Then
                        Continue For '溜过，避免下一步计算
                    End If
                    '过滤掉不在范围内的构件

                    Dim ComponentAreaObj As CadLib.GraphicsBlock = Nothing
                    ' The girder footprint comes from the component geometry rather than from
                    ' ConstructWallAreaObj, but the same overlap test with CurGraphy decides
                    ' whether it is kept.
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crotElem, ComponentAreaObj)
                    If OverlayClass.IsOverGraphy(CurGraphy, ComponentAreaObj) Then
                        colGriders.Add(crotElem)
                    End If
                End If
            Next
        End If

        ' Each outline line is handled on its own: pieces are gathered, ordered and measured per
        ' line, so a component overlapping several outline lines can contribute once for each of
        ' them.
        For Each AreaObjline As CadLib.GraphicsBlock In colAreaObj

            ' Flat list in groups of four: overlap piece, component top, component bottom, element
            ' or column id; the ordering routine and the Step 4 loop below rely on this layout.
            Dim colPublicParams As New Collection
            '获取相交墙，格式：相交墙边界CadObj，相交墙顶部高度,相交墙底部高度,相交墙id,...
            If Not IsNothing(colWall) Then
                For Each croretElem As Element In colWall
                    If TypeOf croretElem Is Wall Then
                        Dim crotBottomHeight As Integer = 0
                        Dim crotUpHeight As Integer = 0
                        ' The height filter from the first pass is repeated here, so both copies
                        ' must be changed together to keep the same walls.
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, croretElem, crotUpHeight, crotBottomHeight)

                        If crotUpHeight > ldmAbsoluteUpHeight Then
                            If Math.Abs(crotBottomHeight - ldmAbsoluteUpHeight) < 10 Then
                                '不避免重复计量.
                            ElseIf Not BaseGraphy.IsCross(ldmAbsoluteUpHeight, ldmAbsoluteBottomHeight, crotUpHeight, crotBottomHeight, 0) Then
                                Continue For '溜过，避免下一步计算
                            End If
                            Dim WallObj = BaseGraphy.ConstructWallAreaObj(croretElem)
                            Dim Wall1Obj = BaseGraphy.GetWallMidlineObj(croretElem)
                            ' The midline is extended against the full colCrossWall list, not only
                            ' the filtered walls, so neighbours that failed the filter still shape
                            ' the extension; a Nothing result drops the wall for this line.
                            Wall1Obj = GetExtendWallLocation(Wall1Obj, croretElem, colCrossWall)
                            If Not IsNothing(Wall1Obj) Then
                                Dim wallWall = MemoryProperDataClass.GetWallPlyByType(m_doc, croretElem)
                                ' The footprint is rebuilt around the extended midline with half
                                ' the wall thickness on each side, replacing the one built just
                                ' above.
                                WallObj = BaseGraphy.GetAreaObj(Wall1Obj, wallWall / 2)
                                '相交墙面积
                                Dim overObj1 As CadLib.GraphicsBlock() = Nothing

                                ' Intersects this outline line with the footprint; every returned
                                ' piece is stored with the wall's heights and id.
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, AreaObjline, WallObj, overObj1)

                                If Not IsNothing(overObj1) Then
                                    For Each obj In overObj1
                                        colPublicParams.Add(obj)
                                        colPublicParams.Add(crotUpHeight)
                                        colPublicParams.Add(crotBottomHeight)
                                        colPublicParams.Add(croretElem.Id.IntegerValue)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            If Not IsNothing(colGriders) Then
                Dim otl As New GriderClass

                For Each croretElem As Element In colGriders
                    Dim crotBottomHeight As Integer = 0
                    Dim crotUpHeight As Integer = 0
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, croretElem, crotBottomHeight, crotUpHeight)

                    If crotUpHeight > ldmAbsoluteUpHeight Then
                        If Math.Abs(crotBottomHeight - ldmAbsoluteUpHeight) < 10 Then
                            '不避免重复计量.
                        ElseIf Not BaseGraphy.IsCross(ldmAbsoluteUpHeight, ldmAbsoluteBottomHeight, crotUpHeight, crotBottomHeight, 0) Then
                            Continue For '溜过，避免下一步计算
                        End If
                        '生成中心线obj
                        Dim Wall1Obj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, croretElem)
                        ' GriderClass extends the centerline against all crossing girders,
                        ' mirroring the wall case.
                        Wall1Obj = otl.GetExtendGirderLocation(Wall1Obj, croretElem, colCrossGrider)

                        If Not IsNothing(Wall1Obj) Then
                            Dim GriderHeight As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, croretElem, 0, GriderHeight, m_app)
                            ' Half the girder height is the offset width; CInt rounds half to
                            ' even, so a height of 301 gives 150.5 and then 150.
                            Dim WallObj = BaseGraphy.GetAreaObj(Wall1Obj, CInt(GriderHeight / 2))
                            If Not IsNothing(WallObj) Then
                                '相交墙面积
                                Dim overObj1 As CadLib.GraphicsBlock() = Nothing

                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, AreaObjline, WallObj, overObj1)

                                If Not IsNothing(overObj1) Then
                                    For Each obj In overObj1

                                        colPublicParams.Add(obj)
                                        colPublicParams.Add(crotUpHeight)
                                        colPublicParams.Add(crotBottomHeight)
                                        colPublicParams.Add(croretElem.Id.IntegerValue)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            '柱子：格式：相交柱子边界CadObj，相交柱子顶部高度,相交柱子底部高度,相交柱子id,...
            If Not IsNothing(colPoleParam) Then
                ' Column entries come prepared by the caller with outline, heights and id, and get
                ' no height filtering here.
                For Each obj As CptLib.OverObjClass In colPoleParam

                    Dim overObj1 As CadLib.GraphicsBlock() = Nothing

                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, AreaObjline, obj.obj, overObj1)

                    If Not IsNothing(overObj1) Then
                        For Each crobj In overObj1
                            colPublicParams.Add(crobj)
                            colPublicParams.Add(obj.upHeight)
                            colPublicParams.Add(obj.downHeight)
                            colPublicParams.Add(obj.id)
                        Next
                    End If
                Next
            End If
            Dim curColValues As Collection = Nothing

            ' Produces curColValues in the same four-slot layout, read below with item i as the
            ' piece and item i+3 as the id.
            GetOrderObjParamWithoutRepeat(AreaObjline, wallParams, QunLiangParams, GriderParams, colPublicParams, curColValues)

            '计算每个算量区中，编号对应的构件的实际长度，并累加，比如总的墙长，异形结构墙长等。
            If Not IsNothing(curColValues) AndAlso curColValues.Count <> 0 Then
                If Not IsNothing(curColValues) AndAlso curColValues.Count > 0 Then
                    ' Collection indexes start at 1 and step by four: with 8 items, i is 1 then 5,
                    ' reading pieces at 1 and 5 and ids at 4 and 8.
                    For i As Integer = 1 To curColValues.Count Step 4
                        ' Groups whose id slot is DBNull or zero have no element to look up and
                        ' are skipped.
                        If Not IsDBNull(curColValues(i + 3)) AndAlso curColValues(i + 3) <> 0 Then

                            Dim elem = m_doc.GetElement(New ElementId(CInt(curColValues(i + 3))))
                            Dim AreaObj As CadLib.GraphicsBlock = curColValues(i)
                            ' The class name picks the branch; a piece whose class is in neither
                            ' set adds nothing to any total.
                            Dim strSF As String = MemoryProperDataClass.GetComponentClassName(elem, m_doc, ProtectedStrings.GetString(4326))
                            If strSF = ProtectedStrings.GetString(4468) OrElse strSF = ProtectedStrings.GetString(4478) OrElse
                               strSF = ProtectedStrings.GetString(4500) OrElse strSF = ProtectedStrings.GetString(4488) Then
                                ' The full piece length counts as wall length before any
                                ' deduction.
                                fszcWallLen += AreaObj.CalcLen

                                '获取图元中心线
                                Dim elemLintObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)

                                '求其与面域的中心线的位移
                                Dim BeginPt As New CadLib.PointDouble
                                Dim EndPt As New CadLib.PointDouble
                                Dim BeginPt2 As New CadLib.PointDouble
                                Dim EndPt2 As New CadLib.PointDouble
                                elemLintObj.GetBegEndPoint(BeginPt, EndPt)

                                '获取面域边界
                                AreaObj.GetBegEndPoint(BeginPt2, EndPt2)

                                ' Perpendicular distance from the element centerline's start point
                                ' to the piece's line, stored as Integer so any fraction is
                                ' rounded away.
                                Dim disTanceToCenter As Integer = ComponentMath.GetPtToLine(BeginPt2, EndPt2, BeginPt) '但这个偏离可能产生误差
                                ' The piece is moved by that distance with the centerline start as
                                ' reference, so the deduction is measured along the element
                                ' itself.
                                Dim AreaDisObj As CadLib.GraphicsBlock = LayerObjectClass.GetMoveObj(AreaObj, disTanceToCenter, BeginPt)
                                '扣减
                                Dim windowArea1 As Double = 0
                                ' CalcMCDLen measures on the moved piece at height qjHeight with
                                ' DedMcmPRECISION; its return adds to mcdLen, its window area to
                                ' windowArea, and formula and col3DCheckId are handed on to it.
                                mcdLen += CalcMCDLen(elem, AreaDisObj, qjHeight, DedMcmPRECISION, windowArea1, formula, col3DCheckId, Nothing)
                                windowArea += windowArea1

                            ElseIf strSF = ProtectedStrings.GetString(3206) OrElse strSF = ProtectedStrings.GetString(6780) OrElse
                               strSF = ProtectedStrings.GetString(6788) OrElse strSF = ProtectedStrings.GetString(6798) Then
                                ' Girder pieces go into the girder total, then take the same
                                ' deduction path as walls, adding into the same mcdLen and
                                ' windowArea.
                                fszcGriderLen += AreaObj.CalcLen
                                '扣减，有可能存在扣减
                                '获取图元中心线
                                Dim elemLintObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)

                                '求其与面域的中心线的位移
                                Dim BeginPt As New CadLib.PointDouble
                                Dim EndPt As New CadLib.PointDouble
                                Dim BeginPt2 As New CadLib.PointDouble
                                Dim EndPt2 As New CadLib.PointDouble
                                elemLintObj.GetBegEndPoint(BeginPt, EndPt)

                                '获取面域边界
                                AreaObj.GetBegEndPoint(BeginPt2, EndPt2)

                                Dim disTanceToCenter As Integer = ComponentMath.GetPtToLine(BeginPt2, EndPt2, BeginPt) '但这个偏离可能产生误差
                                Dim AreaDisObj As CadLib.GraphicsBlock = LayerObjectClass.GetMoveObj(AreaObj, disTanceToCenter, BeginPt)
                                '扣减
                                Dim windowArea1 As Double = 0
                                mcdLen += CalcMCDLen(elem, AreaDisObj, qjHeight, DedMcmPRECISION, windowArea1, formula, col3DCheckId, Nothing)
                                windowArea += windowArea1
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' Runs once after all outline lines; drops the last character of the collected formula and
        ' wraps the rest in two fixed strings, leaving an empty or Nothing formula unchanged.
        If formula IsNot Nothing AndAlso formula.Length > 0 Then '去掉最后一个减号
            formula = ProtectedStrings.GetString(17042) & formula.Substring(0, formula.Length - 1) & ProtectedStrings.GetString(5344)
        End If

    End Sub
End Class
