' Computes how much of a wall face is overlapped by seven kinds of intersecting components, and
' builds replacement wall solids from the wall's two side outlines. GetWQMSubArea turns each
' planar face into 2D outlines in the face's own frame and tags each component category with an
' integer from 1 to 7. It then adds each returned overlap area to the matching TWallModuleInfo
' field and records the overlapping IDs in a collection supplied by the caller. The two solid
' builders read the same two side outlines and convert their millimetre points to Revit feet.
' Helper routines read the thickness pair stored in the wall type's corner-setting parameter, and
' gather outline curves on an element's level.
Imports CPTCalc.MTJClass
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Math
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports ElevationLib
Imports RevitLib
Imports ComponentLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Returns a fresh TWallModuleInfo whose seven inter*Module fields hold the summed overlap
    ''' areas for this one face. col3DCheckId is shared with the caller and grows with every
    ''' overlapping ID found here.
    ''' </summary>
    Private Function GetWQMSubArea(ByVal elem As Element, ByVal curSolid As Solid, ByVal curFace As Face, ByVal decInterElem As TWallInterElem, ByVal col3DCheckId As Collection, ByVal countItem As String) As TWallModuleInfo

        Dim wallModuleInfo As New TWallModuleInfo
        ' With no face, the TWallModuleInfo is returned exactly as its constructor left it.
        If curFace Is Nothing Then Return wallModuleInfo

        '对当前实体进行处理
        Dim wallSolid As Solid = curSolid
        ' The same colDiffWallSolid is passed to all seven GetInterAndDiffSolid calls, so whatever
        ' each call puts in it builds up across categories.
        Dim colDiffWallSolid As New Collection

        Dim listInterModuleZDSolid As New List(Of SolidInfo), listInterZDSolid As New List(Of SolidInfo)
        ' Each category follows one pairing rule: the list filled in the third slot here is passed
        ' as the fifth argument of GetAreaGraphyParam, and the fourth-slot list is passed as the
        ' fourth. The MTJ and SBJC calls keep this pairing even though their variable names are
        ' declared in a different order.
        GetInterAndDiffSolid(wallSolid, decInterElem.colInterZD, listInterModuleZDSolid, listInterZDSolid, colDiffWallSolid, False)

        Dim listInterModuleJSJSolid As New List(Of SolidInfo), listInterJSJSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(wallSolid, decInterElem.colInterJSJ, listInterModuleJSJSolid, listInterJSJSolid, colDiffWallSolid, False)

        Dim listInterModuleJCLSolid As New List(Of SolidInfo), listInterJCLSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(wallSolid, decInterElem.colInterJCL, listInterModuleJCLSolid, listInterJCLSolid, colDiffWallSolid, False)

        '模数墙相交三角形
        Dim listInterPanelMTJSolid As New List(Of SolidInfo), listInterMTJSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(wallSolid, decInterElem.colInterMTJ, listInterMTJSolid, listInterPanelMTJSolid, colDiffWallSolid, False)

        '墙端头柱相交部分
        Dim listInterSBJCSolid As New List(Of SolidInfo), listInterModuleSBJCSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(wallSolid, decInterElem.colInterSBJC, listInterModuleSBJCSolid, listInterSBJCSolid, colDiffWallSolid, False)

        Dim listInterModuleDLJCSolid As New List(Of SolidInfo), listInterDLJCSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(wallSolid, decInterElem.colInterDLJC, listInterModuleDLJCSolid, listInterDLJCSolid, colDiffWallSolid, False)

        '兔槽面积
        Dim listInterTXJCSolid As New List(Of SolidInfo), listInterModuleTXJCSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(wallSolid, decInterElem.colInterTXJC, listInterModuleTXJCSolid, listInterTXJCSolid, colDiffWallSolid, False)

        ' Holds the face's local coordinate frame for the 2D projection; it is filled only on the
        ' planar path.
        Dim axisY1000 As New AxisInformation

        '处理普通墙的情况
        If TypeOf curFace Is PlanarFace Then
            Dim axisX As Line = Nothing, axisY As Line = Nothing, originPt As XYZ = Nothing
            ' yRef and xRef are never passed to GetRelativeCoordinate, so they reach axisY1000
            ' still holding 0.
            Dim vectorX As XYZ = Nothing, vectorY As XYZ = Nothing, yRef As Double = Nothing
            Dim xRef As Double = Nothing, xyzRef As String = Nothing

            Dim isVerticalFar As Boolean = False
            ' Tests whether the normal at the face's UV midpoint points straight up or straight
            ' down. For example, a normal of (0,0,-1) gives Z+1 = 0, which is below PRECISION, so
            ' the face is treated as horizontal.
            If Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                isVerticalFar = True
            End If

            '获取各坐标轴
            If Not CalcGeometry3D.GetRelativeCoordinate(curFace, axisX, axisY, originPt, vectorX, vectorY, xyzRef) Then Return wallModuleInfo
            axisY1000.axisX = axisX
            axisY1000.axisY = axisY
            axisY1000.originPt = originPt
            axisY1000.vectorX = vectorX
            axisY1000.vectorY = vectorY
            axisY1000.yRef = yRef
            axisY1000.xRef = xRef
            axisY1000.xyzRef = xyzRef

            Dim graphyGroup() As GraphicsWithHole = Nothing
            ' Horizontal faces use the overload without the axis frame; all other planar faces are
            ' projected through axisY1000.
            If isVerticalFar Then
                CalcTransform.TransformFaceToAreaGraphy(curFace, graphyGroup)
            Else
                CalcTransform.TransformFaceToAreaGraphy(curFace, axisY1000, graphyGroup)
            End If
            ' If no outline is produced, the totals are returned untouched.
            If graphyGroup Is Nothing Then Return wallModuleInfo

            ' Each outline gets its own listPriorityObj, so overlaps found on one outline never
            ' carry into the next.
            For Each curGraphy As CptLib.GraphicsWithHole In graphyGroup
                Dim listPriorityObj As List(Of BasicOverObjClass1) = Nothing
                '模数墙相交三角形
                GetAreaGraphyParam(curGraphy, curFace, isVerticalFar, listInterPanelMTJSolid, listInterMTJSolid, axisY1000, 1, listPriorityObj)
                ' The integer tag passed to GetAreaGraphyParam is the only link to the Select Case
                ' below. Renumbering a category means changing the matching Case as well,
                ' otherwise its area lands in the wrong field or in none.
                GetAreaGraphyParam(curGraphy, curFace, isVerticalFar, listInterDLJCSolid, listInterModuleDLJCSolid, axisY1000, 2, listPriorityObj)
                GetAreaGraphyParam(curGraphy, curFace, isVerticalFar, listInterZDSolid, listInterModuleZDSolid, axisY1000, 3, listPriorityObj)
                GetAreaGraphyParam(curGraphy, curFace, isVerticalFar, listInterJSJSolid, listInterModuleJSJSolid, axisY1000, 4, listPriorityObj)
                GetAreaGraphyParam(curGraphy, curFace, isVerticalFar, listInterJCLSolid, listInterModuleJCLSolid, axisY1000, 5, listPriorityObj)
                '兔槽面积
                GetAreaGraphyParam(curGraphy, curFace, isVerticalFar, listInterTXJCSolid, listInterModuleTXJCSolid, axisY1000, 6, listPriorityObj)
                '墙端头柱相交部分
                GetAreaGraphyParam(curGraphy, curFace, isVerticalFar, listInterSBJCSolid, listInterModuleSBJCSolid, axisY1000, 7, listPriorityObj)

                ' An outline with no overlaps is skipped; later outlines still count.
                If listPriorityObj Is Nothing OrElse listPriorityObj.Count = 0 Then Continue For


                '此时去除被相交构件的ID 与放线外扩中ID相同的外扩构件
                Dim priorityObj As New BasicOverObjClass1
                ' The outline itself carries priority 0, which matches no Case below, so an object
                ' with that tag would add to no total.
                priorityObj.priority = 0
                priorityObj.obj = curGraphy
                Dim listModuleOverObj As List(Of BasicOverObjClass) = Nothing
                GetModuleOverObj(priorityObj, listPriorityObj, listModuleOverObj)

                If listModuleOverObj Is Nothing OrElse listModuleOverObj.Count = 0 Then Continue For
                '更新当前面相交模数墙的数据
                For Each curModuleObj As CptLib.BasicOverObjClass In listModuleOverObj

                    ' The area is divided by 1,000,000. For example, a CalcArea of 2,500,000 adds
                    ' 2.5 to the chosen field.
                    Dim curArea As Double = curModuleObj.obj.CalcArea / 1000 / 1000

                    Select Case curModuleObj.priority

                        Case 1
                            wallModuleInfo.interMTJModule += curArea
                        Case 2
                            wallModuleInfo.interDLJCModule += curArea
                        Case 3
                            wallModuleInfo.interZDModule += curArea
                        Case 4
                            wallModuleInfo.interJSJModule += curArea
                        Case 5
                            wallModuleInfo.interJCLModule += curArea
                        Case 6
                            wallModuleInfo.interTXJCModule += curArea
                        Case 7
                            wallModuleInfo.interSBJCModule += curArea
                    End Select

                    ' The Collection is keyed by the ID string, and Add raises an error on a
                    ' duplicate key. The Contains check keeps each ID to one entry, including
                    ' across repeated calls that share this collection.
                    If col3DCheckId.Contains(curModuleObj.id.ToString) = False Then
                        col3DCheckId.Add(curModuleObj.id, curModuleObj.id.ToString)
                    End If
                Next
            Next

        End If
        Return wallModuleInfo
    End Function
    '提取模数墙的实体
    Public Function GetTWallModuleSolid(ByVal elem As Element, ByVal wallSideObjs As Collection, ByVal isRectWall As Boolean) As Solid
        ' Prefers the union of all fine-detail solids, and falls back to a single medium-detail
        ' solid when the union is Nothing.
        Dim moduleSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
        If moduleSolid Is Nothing Then moduleSolid = CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium)
        ' Non-wall elements, or walls with no solid, come back exactly as found.
        If moduleSolid Is Nothing OrElse TypeOf (elem) Is Wall = False Then Return moduleSolid '找不到实体或不是墙不用处理
        If isRectWall Then
            ' The bounding box Min and Max are in the box's own frame; adding only the transform
            ' origin's Z gives model elevations, so rotation of that frame is not applied.
            Dim h As Double = moduleSolid.GetBoundingBox.Max.Z + moduleSolid.GetBoundingBox.Transform.Origin.Z
            Dim l As Double = moduleSolid.GetBoundingBox.Min.Z + moduleSolid.GetBoundingBox.Transform.Origin.Z
            Dim wallHeight As Double = h - l
            ' The cast needs elem.Location to be a LocationCurve, and it runs outside the Try.
            Dim locCurve As Curve = CType(elem.Location, LocationCurve).Curve
            Dim wallWidth As Double = CType(elem, Wall).Width
            Dim listCurveLoop As New List(Of CurveLoop)
            ' Curved walls keep the solid read from the model; only straight walls are rebuilt.
            If TypeOf locCurve Is Line Then
                Try
                    '模数墙的创建：（1）创建四个点，以墙的左右两侧的外扩面的起点开始
                    Dim wallSideL1 As GraphicsBlock = GetIntOutWallObj1(elem, wallSideObjs(1))
                    ' wallSideObjs is a one-based VB Collection, so it must hold at least two
                    ' items: the first side and the second side.
                    Dim wallSideR2 As GraphicsBlock = GetIntOutWallObj1(elem, wallSideObjs(2))
                    Dim begPoint1 As New PointDouble, endPoint1 As New PointDouble
                    wallSideL1.GetBegEndPoint(begPoint1, endPoint1)
                    Dim begPoint2 As New PointDouble, endPoint2 As New PointDouble
                    wallSideR2.GetBegEndPoint(begPoint2, endPoint2)
                    Dim newPts(3) As XYZ
                    ' The side points are in millimetres and are divided by 304.8 to get feet; for
                    ' example, 3048 becomes 10. All four corners sit at the bottom elevation l.
                    newPts(0) = New XYZ(begPoint1.X / 304.8, begPoint1.Y / 304.8, l)
                    newPts(1) = New XYZ(endPoint1.X / 304.8, endPoint1.Y / 304.8, l)
                    newPts(2) = New XYZ(begPoint2.X / 304.8, begPoint2.Y / 304.8, l)
                    newPts(3) = New XYZ(endPoint2.X / 304.8, endPoint2.Y / 304.8, l)

                    Dim newProFile As New CurveLoop
                    ' A negative dot product means the two sides run in opposite directions, so
                    ' the order 0-1-2-3 already walks the rectangle. Otherwise the second side is
                    ' visited end-first. For example, sides (0,0)->(10,0) and (0,2)->(10,2) give a
                    ' dot product of 100, so the loop runs (0,0),(10,0),(10,2),(0,2) and does not
                    ' cross itself.
                    If (newPts(1) - newPts(0)).DotProduct((newPts(3) - newPts(2))) < 0 Then
                        newProFile.Append(Line.CreateBound(newPts(0), newPts(1)))
                        newProFile.Append(Line.CreateBound(newPts(1), newPts(2)))
                        newProFile.Append(Line.CreateBound(newPts(2), newPts(3)))
                        newProFile.Append(Line.CreateBound(newPts(3), newPts(0)))
                    Else
                        newProFile.Append(Line.CreateBound(newPts(0), newPts(1)))
                        newProFile.Append(Line.CreateBound(newPts(1), newPts(3)))
                        newProFile.Append(Line.CreateBound(newPts(3), newPts(2)))
                        newProFile.Append(Line.CreateBound(newPts(2), newPts(0)))
                    End If

                    listCurveLoop.Add(newProFile)
                    ' Extruding upward by wallHeight from l makes the new solid span the same Z
                    ' range as the original wall.
                    Dim tmpSolid As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(listCurveLoop, XYZ.BasisZ, wallHeight)
                    ' If anything inside the Try throws, the empty Catch leaves moduleSolid as the
                    ' model solid.
                    If tmpSolid IsNot Nothing Then moduleSolid = tmpSolid
                    '四个角点没那么准确
                Catch ex As Exception

                End Try
            End If
        End If

        Return moduleSolid
    End Function
    ''' <summary>
    ''' Cuts two slabs off the wall solid. Each slab is a vertical rectangle standing on one side
    ''' outline, pushed along global +Y by Left for the first side and along global -Y by Right for
    ''' the second. Left and Right are ByRef but are only read.
    ''' </summary>
    Public Function GetOutLinTWallSolid(ByVal elem As Element, ByVal wallSolid As Solid, ByVal wallSideObjs As Collection, ByRef Left As Double, ByRef Right As Double) As Solid


        ' A caller may pass Nothing, and the same fine-then-medium lookup as in
        ' GetTWallModuleSolid is then used.
        If wallSolid Is Nothing Then wallSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
        If wallSolid Is Nothing Then wallSolid = CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium)
        If wallSolid Is Nothing OrElse TypeOf (elem) Is Wall = False Then Return wallSolid '不是墙不用处理

        Dim h As Double = wallSolid.GetBoundingBox.Max.Z + wallSolid.GetBoundingBox.Transform.Origin.Z
        Dim l As Double = wallSolid.GetBoundingBox.Min.Z + wallSolid.GetBoundingBox.Transform.Origin.Z
        Dim locCurve As Curve = CType(elem.Location, LocationCurve).Curve
        ' Non-straight walls return the solid without any cut.
        If TypeOf locCurve Is Line Then
            '模数墙的创建：（1）创建四个点，以墙的左右两侧的外扩面的起点开始
            Dim wallSideL1 As GraphicsBlock = GetIntOutWallObj1(elem, wallSideObjs(1))
            Dim wallSideR2 As GraphicsBlock = GetIntOutWallObj1(elem, wallSideObjs(2))
            Dim begPoint1 As New PointDouble, endPoint1 As New PointDouble
            wallSideL1.GetBegEndPoint(begPoint1, endPoint1)
            Dim begPoint2 As New PointDouble, endPoint2 As New PointDouble
            wallSideR2.GetBegEndPoint(begPoint2, endPoint2)

            '获取总实体 左侧一块
            Try
                Dim listCurveLoopL As New List(Of CurveLoop)
                Dim outLPts(3) As XYZ
                ' Points 0 and 1 form the bottom edge at l, and points 2 and 3 form the same XY
                ' edge at the top h.
                outLPts(0) = New XYZ(begPoint1.X / 304.8, begPoint1.Y / 304.8, l)
                outLPts(1) = New XYZ(endPoint1.X / 304.8, endPoint1.Y / 304.8, l)
                outLPts(2) = New XYZ(begPoint1.X / 304.8, begPoint1.Y / 304.8, h)
                outLPts(3) = New XYZ(endPoint1.X / 304.8, endPoint1.Y / 304.8, h)
                Dim newProFileL As New CurveLoop
                ' Both vectors here are the same bottom-to-end vector, so their dot product is
                ' never negative. The Else order 0-1-3-2 is therefore the one that runs, tracing
                ' bottom edge, up, top edge back, and down.
                If (outLPts(1) - outLPts(0)).DotProduct((outLPts(3) - outLPts(2))) < 0 Then
                    newProFileL.Append(Line.CreateBound(outLPts(0), outLPts(1)))
                    newProFileL.Append(Line.CreateBound(outLPts(1), outLPts(2)))
                    newProFileL.Append(Line.CreateBound(outLPts(2), outLPts(3)))
                    newProFileL.Append(Line.CreateBound(outLPts(3), outLPts(0)))
                Else
                    newProFileL.Append(Line.CreateBound(outLPts(0), outLPts(1)))
                    newProFileL.Append(Line.CreateBound(outLPts(1), outLPts(3)))
                    newProFileL.Append(Line.CreateBound(outLPts(3), outLPts(2)))
                    newProFileL.Append(Line.CreateBound(outLPts(2), outLPts(0)))
                End If
                listCurveLoopL.Add(newProFileL)
                ' The extrusion direction is global Y, whatever the wall's own direction. If the
                ' profile cannot be extruded, the exception is caught and this side is simply not
                ' cut.
                Dim lSolid As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(listCurveLoopL, XYZ.BasisY, Left)
                ' Each side sits in its own Try, so a failure on the first side still lets the
                ' second side be subtracted.
                If lSolid IsNot Nothing Then wallSolid = Intersect.GetDifferenceSolidNotTry(wallSolid, lSolid)
            Catch ex As Exception

            End Try
            '获取总实体 右侧一块
            Try
                Dim listCurveLoop As New List(Of CurveLoop)
                Dim outPts(3) As XYZ
                outPts(0) = New XYZ(begPoint2.X / 304.8, begPoint2.Y / 304.8, l)
                outPts(1) = New XYZ(endPoint2.X / 304.8, endPoint2.Y / 304.8, l)
                outPts(2) = New XYZ(begPoint2.X / 304.8, begPoint2.Y / 304.8, h)
                outPts(3) = New XYZ(endPoint2.X / 304.8, endPoint2.Y / 304.8, h)
                Dim newProFile As New CurveLoop
                If (outPts(1) - outPts(0)).DotProduct((outPts(3) - outPts(2))) < 0 Then
                    newProFile.Append(Line.CreateBound(outPts(0), outPts(1)))
                    newProFile.Append(Line.CreateBound(outPts(1), outPts(2)))
                    newProFile.Append(Line.CreateBound(outPts(2), outPts(3)))
                    newProFile.Append(Line.CreateBound(outPts(3), outPts(0)))
                Else
                    newProFile.Append(Line.CreateBound(outPts(0), outPts(1)))
                    newProFile.Append(Line.CreateBound(outPts(1), outPts(3)))
                    newProFile.Append(Line.CreateBound(outPts(3), outPts(2)))
                    newProFile.Append(Line.CreateBound(outPts(2), outPts(0)))
                End If
                listCurveLoop.Add(newProFile)
                ' The second slab is extruded along -Y by Right and subtracted the same way as the
                ' first.
                Dim rSolid As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(listCurveLoop, -XYZ.BasisY, Right)
                If rSolid IsNot Nothing Then wallSolid = Intersect.GetDifferenceSolidNotTry(wallSolid, rSolid)
            Catch ex As Exception

            End Try
        End If

        Return wallSolid

    End Function
    ''' <summary>
    ''' Returns the thickness from the type's stored value unless the corner-setting parameter holds
    ''' an "a|b" string; isQD picks a and otherwise b. For example, "120|200" gives 120 or 200,
    ''' "|200" with isQD gives the type value, and "120" without isQD has only one part, so it also
    ''' gives the type value. IsTWall elements always get the type value.
    ''' </summary>
    Private Function GetWallPly(ByVal elem As Element, ByVal isQD As Boolean) As Double
        Dim zPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, elem)
        If IsTWall(elem) Then Return zPly
        Dim tmpWall As Element = m_doc.GetElement(elem.GetTypeId)
        Dim wallPly As String = RevitDBOClass.GetProperValue(tmpWall, m_doc, PARAM_WallCornerSet) '墙角设置参数
        ' Nothing, an empty string, or "0" all mean the corners use the default, so the type value
        ' is returned.
        If wallPly Is Nothing OrElse wallPly = "" OrElse wallPly = "0" Then '墙角设置参数都是默认的  
            Return zPly
        End If
        Dim arrayStr() As String = wallPly.Split("|"c)
        If isQD Then
            Return IIf(arrayStr(0) = "", zPly, CTDbl(arrayStr(0)))
        Else
            Return If(arrayStr.Length < 2 OrElse arrayStr(1) = "", zPly, CTDbl(arrayStr(1)))
        End If
    End Function
    ''' <summary>
    ''' Fills both thicknesses at once using the same "a|b" rule: zPlyQD comes from the first part
    ''' and zPly from the second. Unlike the function form, this version has no IsTWall shortcut.
    ''' </summary>
    Private Sub GetWallPly(ByVal elem As Element, ByRef zPly As Double, ByRef zPlyQD As Double)
        Dim zPlyModule As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, elem)

        Dim tmpWall As Element = m_doc.GetElement(elem.GetTypeId)
        Dim wallPly As String = RevitDBOClass.GetProperValue(tmpWall, m_doc, PARAM_WallCornerSet) '墙角设置参数
        If wallPly Is Nothing OrElse wallPly = "" OrElse wallPly = "0" Then '墙角设置参数都是默认的  
            zPlyQD = zPlyModule
            zPly = zPlyModule
            Return
        End If

        Dim arrayStr() As String = wallPly.Split("|"c)
        zPlyQD = IIf(arrayStr(0) = "", zPlyModule, CTDbl(arrayStr(0)))

        zPly = If(arrayStr.Length < 2 OrElse arrayStr(1) = "", zPlyModule, CTDbl(arrayStr(1)))

    End Sub
    ''' <summary>
    ''' Returns True for a missing or empty collection, and False as soon as any wall's two
    ''' thickness values differ. Every item must be an Element, because the For Each casts each one.
    ''' </summary>
    Private Function IsEqualPly(ByVal colCrossQWall As Collection) As Boolean

        If colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0 Then Return True
        For Each curEle As Element In colCrossQWall
            Dim eqPly As Double = 0, eaPly As Double = 0
            ' Passing eaPly first fills it with zPly and eqPly with zPlyQD; the inequality test
            ' gives the same result either way.
            GetWallPly(curEle, eaPly, eqPly)
            If eaPly <> eqPly Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Runs only for single-component or some-component calculation; otherwise listOutWallLineData
    ''' is left as it was. When it does run, the list is always replaced with a new one first.
    ''' </summary>
    Public Sub InitOutWallLineData(ByVal doc As Document, ByVal elem As Element)

        If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
            listOutWallLineData = New List(Of CustomCurveData)
            Dim curLevel As Level = Elevation.GetElemenetElevation(elem)
            ' An element with no level leaves the list new and empty.
            If curLevel Is Nothing Then Return
            Dim listElemId As New List(Of ElementId)

            Dim eleLevelFilter As ElementLevelFilter
            Dim lineElemIds As List(Of ElementId)

            ' Each name is passed to GetLevelBoxElementIdByClassName, and the IDs found on the
            ' current level are pooled into listElemId.
            Dim strBoxClass As String() = {"建筑墙", "建筑框架外围剪力墙", "建筑柱", "主梁", "建筑楼板", "建筑预留洞口", "建筑女儿墙"}
            For Each strName As String In strBoxClass
                listElemId.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, strName, curLevel))
            Next

            eleLevelFilter = New ElementLevelFilter(curLevel.Id)
            ' Adds the IDs of curve elements in the BuiltInCategory given by this numeric value
            ' that sit on the same level.
            lineElemIds = CType(New FilteredElementCollector(doc).OfClass(GetType(CurveElement)).OfCategory(CType(-2000066, BuiltInCategory)).WherePasses(eleLevelFilter).ToElementIds, List(Of ElementId))
            listElemId.AddRange(lineElemIds)

            Try
                Dim listLine As New List(Of CustomCurveData)
                ' Curves are built at the level's elevation. If GetOutWallCurves throws, the Catch
                ' swallows it and the list stays empty, because AddRange is reached only after the
                ' call succeeds.
                GeometryClass.GetOutWallCurves(doc, listElemId, False, listLine, curLevel.Elevation)
                listOutWallLineData.AddRange(listLine)
            Catch ex As Exception
            End Try

        End If
    End Sub


End Class
