' Measures how much of a face of the current element is covered by piles, walls, other girders and
' boards that cross it, adding each category's covered area into by-reference totals. Candidates
' from the four input collections are filtered by elevation, turned into plan area graphics and
' wrapped as OverObjClass records carrying their height span and element id. These records go,
' with per-category material-class lists, to GetOverObjWithoutRepeat, and each overlap it returns
' is classified by material class name and its area added to the matching total. The source
' elevation and id come from the shared curEle field, while girderElem only excludes itself from
' the girder candidates. Two nested classes hold per-category crossing-element collections and
' per-category area results.
#Region "Imports"

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports CPTCalc.ConstElevationClass

Imports CadLib.CADCommon
Imports ElevationLib.MemoryProperDataClass
Imports CptLib.FamilyResave
Imports ComponentProper.PropertyClass
Imports CadLib
Imports CptLib
Imports ComponentLib

#End Region


Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

#Region "构件面积计算"

    ''' <summary>
    ''' 桩、剪力墙、大梁处理
    ''' </summary>
    ''' <param name="girderElem"></param>
    ''' <param name="girderAreaGraphy"></param>
    ''' <param name="colCrossPole"></param>
    ''' <param name="colCrossWall"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="colCrossBoard"></param>
    ''' <param name="poleArea"></param>
    ''' <param name="wallArea"></param>
    ''' <param name="girderArea"></param>
    ''' <param name="boardArea"></param>
    Private Sub CalcPoleWallGirderArea(ByVal girderElem As Element, ByVal girderAreaGraphy As GraphicsBlock, ByVal isTop As Boolean, ByVal colCrossPole As Collection, ByVal colCrossWall As Collection, ByVal colCrossGirder As Collection, ByVal colCrossBoard As Collection, ByRef poleArea As Double, ByRef wallArea As Double, ByRef girderArea As Double, ByRef boardArea As Double, ByRef col3DCheckId As Collection)
        ' Returns at once when all four crossing collections are Nothing or empty, so the ByRef
        ' totals and col3DCheckId are left untouched.
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossBoard Is Nothing OrElse colCrossBoard.Count = 0) Then Exit Sub

        Dim dUp As Double = 0
        Dim dDown As Double = 0
        ' dUp and dDown are the top and bottom elevations of curEle, not of girderElem; every
        ' height filter below compares against one of them.
        GetComponentElevation(m_doc, curEle, dUp, dDown)

        Dim colCrossObjs As New Collection
        If (Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0) Then
            For Each ele As Element In colCrossPole
                Dim dUpHeight As Integer = 0
                Dim dDownHeight As Integer = 0
                GetPoleAbsoluteUDHeight(m_doc, ele, dUpHeight, dDownHeight)

                ' A pole is kept only if the chosen face elevation lies in its span, ends
                ' included; e.g. with isTop, dUp = 3000 and a pole spanning 0 to 2800, 3000 > 2800
                ' so the pole is skipped.
                If isTop Then
                    If dUp > dUpHeight Then Continue For
                    If dUp < dDownHeight Then Continue For
                Else
                    If dDown > dUpHeight Then Continue For
                    If dDown < dDownHeight Then Continue For
                End If

                Dim eleGraphy As GraphicsBlock = Nothing
                GetComponentAreaGraphy(m_doc, m_app, ele, eleGraphy)
                If Not eleGraphy Is Nothing Then
                    Dim obj As New OverObjClass
                    obj.obj = eleGraphy
                    obj.upHeight = dUpHeight
                    obj.downHeight = dDownHeight
                    obj.id = ele.Id.IntegerValue
                    colCrossObjs.Add(obj)
                End If
            Next
        End If

        ' One Judgement instance is reused for every IsTWall test in the wall loop.
        Dim interjudge As New Judgement
        If (Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0) Then
            For Each ele As Element In colCrossWall
                ' Elements in the wall collection that are not Wall instances are skipped, since
                ' the midline and thickness helpers below are wall-specific.
                If TypeOf (ele) Is Wall Then
                Else : Continue For : End If

                Dim dUpHeight As Integer = 0
                Dim dDownHeight As Integer = 0
                GetWallAbsoluteUDHeight(ele.Document, ele, dUpHeight, dDownHeight)

                If isTop Then
                    If dUp > dUpHeight Then Continue For
                    If dUp < dDownHeight Then Continue For
                Else
                    If dDown > dUpHeight Then Continue For
                    If dDown < dDownHeight Then Continue For
                End If

                Dim wallLocation As GraphicsBlock = BaseGraphy.GetWallMidlineObj(ele)

                Dim colWallConnWall As New Collection
                Dim colIntersectObjs As List(Of Element) = Nothing
                ' In single or some-component mode only intersecting elements of the wall category
                ' are fetched; otherwise every element intersecting the wall's box is fetched, and
                ' in both cases only those passing IsTWall are kept as connected walls.
                If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
                    colIntersectObjs = Intersect.GetIntersectElementWithoutExpend(m_doc, ele, GetType(Wall), BuiltInCategory.OST_Walls)
                Else
                    colIntersectObjs = Intersect.GetAllIntersectElemInBox(ele.Document, ele, False, False, False)
                End If
                If Not colIntersectObjs Is Nothing Then
                    For Each ele1 As Element In colIntersectObjs
                        If interjudge.IsTWall(m_doc, ele1) Then
                            colWallConnWall.Add(ele1)
                        End If
                    Next
                End If
                ' The midline is extended using the connected walls before it is widened, so the
                ' wall's area reaches into the junctions.
                wallLocation = GetExtendWallLocation(wallLocation, ele, colWallConnWall)

                If Not wallLocation Is Nothing Then
                    Dim dPly As Double
                    dPly = GetWallPlyByType(m_doc, ele)
                    ' The area graphic offsets the midline by half the wall thickness; CInt rounds
                    ' half to even, so a 205 thickness gives an offset of 102, not 103.
                    Dim areaGraphy As GraphicsBlock = BaseGraphy.GetAreaObj(wallLocation, CInt(dPly / 2))
                    If Not areaGraphy Is Nothing Then
                        Dim obj As New OverObjClass
                        obj.obj = areaGraphy
                        obj.upHeight = dUpHeight
                        obj.downHeight = dDownHeight
                        obj.id = ele.Id.IntegerValue
                        colCrossObjs.Add(obj)
                    End If
                End If
            Next
        End If
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            If Not girderElem Is Nothing Then
                For Each ele As Element In colCrossGirder
                    ' Girders are compared by integer id so the girder being measured never counts
                    ' as covering itself.
                    If ele.Id.IntegerValue = girderElem.Id.IntegerValue Then Continue For
                    Dim dUpHeight As Integer = 0
                    Dim dDownHeight As Integer = 0
                    ' Here the down variable is passed before the up variable, unlike the pole and
                    ' wall height calls.
                    GetQFAbsoluteUDHeight(m_doc, m_app, ele, dDownHeight, dUpHeight)

                    If isTop Then
                        If dUp > dUpHeight Then Continue For
                        If dUp < dDownHeight Then Continue For
                    Else
                        If dDown > dUpHeight Then Continue For
                        If dDown < dDownHeight Then Continue For
                    End If

                    Dim areaGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(ele)
                    If Not areaGraphy Is Nothing Then
                        Dim obj As New OverObjClass
                        obj.obj = areaGraphy
                        obj.upHeight = dUpHeight
                        obj.downHeight = dDownHeight
                        obj.id = ele.Id.IntegerValue
                        colCrossObjs.Add(obj)
                    End If
                Next
            End If
        End If

        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each ele As Element In colCrossBoard
                Dim elemUpHeight As Integer = 0
                Dim elemDownHeight As Integer = 0
                GetBoardAbsoluteUDHeight(m_doc, ele, elemUpHeight, elemDownHeight)

                Dim iHeight As Integer = 0
                ' Boards use an overlap test between the source span and the board span rather
                ' than the single-face test, so isTop has no effect on which boards are kept.
                If BaseGraphy.IsCross(CInt(dUp), CInt(dDown), elemUpHeight, elemDownHeight, iHeight) Then
                    Dim eleGraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(ele)
                    If Not eleGraphy Is Nothing Then
                        Dim obj As New OverObjClass
                        obj.obj = eleGraphy
                        obj.upHeight = elemUpHeight
                        obj.downHeight = elemDownHeight
                        obj.id = ele.Id.IntegerValue
                        colCrossObjs.Add(obj)
                    End If
                End If
            Next
        End If

        ' Each material list is keyed by its own class name, so Collection.Add throws if two of
        ' the constants in one list share a value.
        Dim colPole As New Collection
        colPole.Add(MaterialPole_JCZ1, MaterialPole_JCZ1)
        colPole.Add(MaterialPole_JCZ2, MaterialPole_JCZ2)
        colPole.Add(MaterialPole_JCZS1, MaterialPole_JCZS1)

        Dim colJLQ As New Collection
        colJLQ.Add(MaterialQiang_JLQ1, MaterialQiang_JLQ1)
        colJLQ.Add(MaterialQiang_JLQ2, MaterialQiang_JLQ2)

        Dim colGirder As New Collection
        colGirder.Add(MaterialGirder_CXL1, MaterialGirder_CXL1)
        colGirder.Add(MaterialGirder_CXL2, MaterialGirder_CXL2)
        colGirder.Add(MaterialGirder_JCLZ1, MaterialGirder_JCLZ1)
        colGirder.Add(MaterialGirder_JCLZ2, MaterialGirder_JCLZ2)

        Dim colYTB As New Collection
        colYTB.Add(MaterialBoard_LJB1, MaterialBoard_LJB1)
        colYTB.Add(MaterialQiang_JLQ3, MaterialQiang_JLQ3)
        colYTB.Add(MaterialQiang_JLQ4, MaterialQiang_JLQ4)

        ' The source record carries the face graphic and the span of curEle so that
        ' GetOverObjWithoutRepeat can compare it with every candidate record.
        If Not colCrossObjs Is Nothing AndAlso colCrossObjs.Count > 0 Then
            Dim sourceObj As New OverObjClass
            sourceObj.obj = girderAreaGraphy
            sourceObj.id = curEle.Id.IntegerValue
            sourceObj.upHeight = CInt(dUp)
            sourceObj.downHeight = CInt(dDown)

            Dim obstacleList As Collection = Nothing
            ' obstacleList starts as Nothing and is only read when the call assigns it a non-empty
            ' collection.
            GetOverObjWithoutRepeat(sourceObj, colPole, colJLQ, colGirder, colYTB, Nothing, colCrossObjs, obstacleList)
            If Not obstacleList Is Nothing AndAlso obstacleList.Count > 0 Then
                Dim iCount As Integer = obstacleList.Count
                Dim iIndex As Integer
                ' Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
                For iIndex = 1 To iCount
                    Dim obj As OverObjClass
                    Dim sComClass As String
                    obj = CType(obstacleList(iIndex), OverObjClass)
                    sComClass = GetComponentClassName(m_doc.GetElement(New ElementId(obj.id)), m_doc, MaterialClassType_ID)

                    ' The pile branch also accepts JCZS2, FKZ1 and FKZ2, which are not in colPole,
                    ' and JLQ3 and JLQ4 count as wall area although they sit in colYTB; any other
                    ' class name adds no area but the id is still recorded below.
                    If sComClass = MaterialPole_JCZ1 OrElse sComClass = MaterialPole_JCZS1 _
                        OrElse sComClass = MaterialPole_JCZ2 OrElse sComClass = MaterialPole_JCZS2 _
                        OrElse sComClass = MaterialPole_FKZ1 OrElse sComClass = MaterialPole_FKZ2 Then

                        ' Totals are accumulated with +=, so callers must start them at zero or
                        ' expect sums across several calls.
                        poleArea += obj.obj.CalcArea
                    ElseIf sComClass = MaterialQiang_JLQ2 OrElse sComClass = MaterialQiang_JLQ1 OrElse sComClass = MaterialQiang_JLQ4 OrElse sComClass = MaterialQiang_JLQ3 Then
                        wallArea += obj.obj.CalcArea
                    ElseIf sComClass = MaterialGirder_CXL1 OrElse sComClass = MaterialGirder_CXL2 OrElse sComClass = MaterialGirder_JCLZ1 OrElse sComClass = MaterialGirder_JCLZ2 Then
                        girderArea += obj.obj.CalcArea
                    ElseIf sComClass = MaterialBoard_LJB1 Then
                        boardArea += obj.obj.CalcArea
                    End If
                    ' col3DCheckId must not be Nothing; keying by the id string means each element
                    ' id is stored once even across repeated calls.
                    If Not col3DCheckId.Contains(obj.id.ToString) Then
                        col3DCheckId.Add(obj.id, obj.id.ToString)
                    End If
                Next
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Groups crossing elements per component category for the area calculation, one Collection per
    ''' category.
    ''' </summary>
    Private Class decInterElem
        ''进入构件面计算的穿过构件对象-桩
        Public ColInterPole As Collection
        ''进入构件面计算的穿过构件对象-墙
        Public ColInterTWall As Collection
        ''进入构件面计算的穿过构件对象-板
        Public ColInterBoard As Collection
        ''进入构件面计算的穿过构件对象-吊柱
        Public ColInterMcd As Collection
        ''进入构件面计算的穿过构件对象-梁
        Public ColInterGirder As Collection
        ''' <summary>
        ''' The remaining collections follow the same pattern, each having a same-named area field
        ''' in decSubAreaInfo.
        ''' </summary>
        Public ColInterQWall As Collection
        Public ColInterQQ As Collection
        Public ColInterTJX As Collection
        Public ColInterStair As Collection
        Public ColInterStep As Collection
        Public ColInterRampway As Collection
        Public ColInterTYTG As Collection
        Public ColInterYX As Collection
        Public ColInterYP As Collection
        Public ColInterCT As Collection
        Public ColInterGL As Collection

        Public ColInterKTB As Collection

    End Class
    ''' <summary>
    ''' 算法结果类
    ''' </summary>
    Private Class decSubAreaInfo
        ''进入构件面计算的穿过构件对象-桩面积
        Public InterPoleArea As Double
        ''进入构件面计算的穿过构件对象-墙面积
        Public InterTWallArea As Double
        ''进入构件面计算的穿过构件对象-板面积
        Public InterBoardArea As Double
        ''进入构件面计算的穿过构件对象-吊柱面积
        Public InterMcdArea As Double
        ''进入构件面计算的穿过构件对象-梁面积
        Public InterGirderArea As Double
        ''进入构件面计算的穿过构件对象-墙面积
        Public InterQWallArea As Double
        ''进入构件面计算的穿过构件对象-墙面积
        Public InterQQArea As Double
        ''进入构件面计算的穿过构件对象-楼梯井面积
        Public InterTJXArea As Double
        ''连贯穿构件面计算的穿过构件对象-楼梯内侧面积
        Public InterStairArea As Double
        ''连贯穿构件面计算的穿过构件对象-楼梯侧踏步面积
        Public InterStepArea As Double
        ''' <summary>
        ''' The remaining area fields mirror the same-named collections in decInterElem, one total
        ''' per category.
        ''' </summary>
        Public InterRampwayArea As Double
        Public InterTYTGArea As Double
        Public InterYXArea As Double
        Public InterYPArea As Double
        Public InterCTArea As Double
        Public InterGLArea As Double

        Public InterKTBArea As Double
    End Class
End Class
