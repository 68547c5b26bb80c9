' Gathers quantity parameters for a wall element and for a girder element: lengths, heights, board
' thickness and the areas of door and window openings that cut them, each packed in a fixed order
' into a Collection. GetWallParam and GetGirderParam are the entry points; they combine the
' geometry helpers here (opening areas, pole widths, side lines, lengths of even-pen segments)
' with further calculations they call. Both opening-area functions read openings from
' GetDoorWindowInWall as alternating graphic/element pairs. They record each counted opening's id
' in the shared col3DCheckId collection, keyed by its id string. GetLBQHJDInterElems fills
' class-level collections such as colWall, colPole and colGirder from the elements that intersect
' an element's box.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CommonLib
Imports ComponentProperty
Imports ElevationLib
Imports Func
Imports GraphicsMathLib


Partial Public Class LBQHJDClass
    Inherits BaseGraphy


    ''' <summary>
    ''' Builds ParamCol with sixteen entries in the order given by the numbered notes below, so the
    ''' position of each Add is what identifies the value. The optional segments Wallobj1 and
    ''' WallObj2 feed the zero-wall figures, and those with an even PenCode also feed the jb area.
    ''' </summary>
    Private Sub GetWallParam(ByVal colCrossKQPole As Collection, ByVal colCrossGirder As Collection,
      ByVal colCrossFloor As Collection, ByVal colCrossWall As Collection, ByVal WallObj As GraphicsBlock,
                           ByVal Wallobj1 As GraphicsBlock, ByVal WallObj2 As GraphicsBlock, ByVal wall As Autodesk.Revit.DB.Element,
                           ByRef ParamCol As Collection, ByRef col3DCheckId As Collection)
        ParamCol = New Collection
        Dim WallMidLen As Double = WallObj.CalcLen
        Dim WallObjRoomObj As New GraphyRec
        Dim colWallPoleObj As New Collection
        Dim colLinkObj As GraphicsBlock() = Nothing
        '计算墙上所有短墙柱的长度
        Dim WallPoleLen As Double = CalcPoleLen(colCrossKQPole, wall, WallObj, colLinkObj, colWallPoleObj, col3DCheckId)
        Dim wallbasearea As Double = CalcWallLen(colCrossWall, wall, WallObj, colLinkObj, col3DCheckId)


        Dim upheight As Integer = 0
        Dim downHeight As Integer = 0
        ' The absolute top and bottom heights give the wall height, and both are also passed to
        ' the two opening-area functions, which compare them with each opening's own top and
        ' bottom.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, upheight, downHeight)
        Dim WallHeight As Integer = upheight - downHeight
        Dim WallPly As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        Dim averBoardply As Double = GetWallAverBoardPly(wall, colCrossKQPole, colCrossGirder, colCrossFloor, colCrossWall, col3DCheckId, False)
        ' Nothing is passed for doorAreas, so the per-opening array built inside is discarded and
        ' only the summed area is kept at index 4.
        Dim WallDWArea As Double = CalcDoorWindowArea1(wall, WallObj, upheight, downHeight, Nothing, col3DCheckId)
        Dim jbDoorWindowArea As Integer
        Dim jbWallPlyArea As Integer

        '零墙的长度
        Dim lQLen As Integer = 0
        '零墙的短墙柱长度
        Dim lQPoleLen As Double = 0
        '零墙的基础垫层展开面积
        Dim lQbasePadArea As Double = 0
        '零墙的单板展开面积
        Dim lQPoleBoardArea As Double = 0
        '一道为零墙
        If Wallobj1 IsNot Nothing Then
            lQLen = Wallobj1.CalcLen
            lQPoleLen = CalcPoleLen(colKQPole, wall, Wallobj1, Nothing, colWallPoleObj, col3DCheckId)
            GetTempleteCrossArea(wall, colLinkObj, colCrossWall, Wallobj1, lQbasePadArea, lQPoleBoardArea, col3DCheckId)
        End If

        '两道为零墙
        If WallObj2 IsNot Nothing Then
            ' CInt rounds this segment length to a whole number before it is added to the Integer
            ' lQLen.
            lQLen += CInt(WallObj2.CalcLen)
            lQPoleLen += CalcPoleLen(colKQPole, wall, WallObj2, Nothing, colWallPoleObj, col3DCheckId)
            GetTempleteCrossArea(wall, colLinkObj, colCrossWall, WallObj2, lQbasePadArea, lQPoleBoardArea, col3DCheckId)
        End If

        ' Fills jbDoorWindowArea and jbWallPlyArea by reference, counting only openings above
        ' 1,000,000, unlike WallDWArea above.
        CalcDoorWindowArea(wall, WallObj, upheight, downHeight, WallPly, jbDoorWindowArea, jbWallPlyArea, col3DCheckId)
        Dim jbCount As Integer = 0
        Dim jbLen As Double = GetJBLen(Wallobj1, WallObj2, jbCount)
        Dim jbArea As Double = 0
        ' Example: jbLen 3000, WallPoleLen 400, WallHeight 2800, averBoardply 100 and
        ' jbDoorWindowArea 2,000,000 give (2600 × 2700 − 2,000,000) / 1,000,000 = 5.02. With
        ' jbCount 2, the opening area is subtracted twice.
        If jbCount = 1 Then
            jbArea = ((jbLen - WallPoleLen) * (WallHeight - averBoardply) - jbDoorWindowArea) / 1000 / 1000
        ElseIf jbCount = 2 Then
            jbArea = ((jbLen - WallPoleLen) * (WallHeight - averBoardply) - jbDoorWindowArea * 2) / 1000 / 1000
        End If
        ' A negative result, when openings exceed the remaining face, is clamped to zero. With
        ' jbCount 0, neither branch runs and the area stays zero.
        If jbArea <= 0 Then
            jbArea = 0
        End If

        ' jbArea is added twice, at index 8 and again at index 11.
        Dim WallName As String = wall.Name
        '0-墙长度
        ParamCol.Add(WallMidLen)
        '1-墙上所有短墙柱的长度
        ParamCol.Add(WallPoleLen)
        '2-墙高
        ParamCol.Add(WallHeight)
        '3-单板平均厚度
        ParamCol.Add(averBoardply)
        '4-门面积
        ParamCol.Add(WallDWArea)
        '5-基层板平均厚度
        ParamCol.Add(WallPly)
        '6-零墙长度
        ParamCol.Add(lQLen)
        '7-零墙所有短墙柱的总长度
        ParamCol.Add(lQPoleLen)
        '8-经别面积
        ParamCol.Add(jbArea)
        '9-经别门洞面积
        ParamCol.Add(jbDoorWindowArea)
        '10-经别基层板面积
        ParamCol.Add(jbWallPlyArea)
        '11-经别面积
        ParamCol.Add(jbArea)
        '12-墙的名称
        ParamCol.Add(WallName)
        '13-基础垫层长度
        ParamCol.Add(wallbasearea)
        '14-零墙垫层面积
        ParamCol.Add(lQbasePadArea)
        '15-零墙单板展开面积
        ParamCol.Add(lQPoleBoardArea)
    End Sub

    '获取实体短墙柱的宽度
    Private Function GetPoleLen(ByVal poleElem As Autodesk.Revit.DB.Element, ByVal lineObj As GraphicsBlock, ByRef poleObj As GraphicsBlock) As Integer
        ' The pole outline is fetched into poleObj, which the caller also gets back. LineArea
        ' intersects lineObj with it and writes coordinates into array. A lineType of 0 means no
        ' overlap and gives 0; otherwise the distance from (array(1), array(2)) to (array(3),
        ' array(4)) is rounded to an Integer.
        Dim res As Integer
        Dim array As Collection
        poleObj = Nothing
        '获取短墙柱工程图形
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, poleObj)
        array = New Collection
        Dim lineType As Integer = GraphicsMathLib.ComponentMath.LineArea(lineObj, poleObj, array)
        If lineType = 0 Then
            res = 0
        Else
            res = CInt(GraphicsMathLib.ComponentMath.CalcDistance(CDbl(array(1)), CDbl(array(2)), CDbl(array(3)), CDbl(array(4))))
        End If
        Return res
    End Function

    '计算门洞面积
    Private Function CalcDoorWindowArea1(ByVal wall As Autodesk.Revit.DB.Element, ByVal cutObj As GraphicsBlock, ByVal upheight As Integer, ByVal downHeight As Integer, ByRef doorAreas() As Double, ByRef col3DCheckId As Collection) As Double
        ' Sums the area for every opening that cuts cutObj and passes IsCross. It also appends
        ' each such area to doorAreas, growing the array by one slot per counted opening.
        Dim res As Double
        Dim DoorArea As Double = 0
        Dim area As GraphicsBlock
        Dim elem As Autodesk.Revit.DB.Element

        Dim colMCD As Collection = GetDoorWindowInWall(m_doc, wall)
        If colMCD Is Nothing OrElse colMCD.Count = 0 Then
            res = DoorArea
        Else
            Dim crossObj As GraphicsBlock
            Dim crossLen As Double
            Dim MCDLen As Double
            ' colMCD holds pairs: the odd position is the opening's plan graphic and the next is
            ' its element, hence Step 2 and i + 1. The count must be even for the last i + 1 to
            ' exist.
            For i As Integer = 1 To colMCD.Count Step 2
                area = colMCD(i)
                elem = colMCD(i + 1)
                crossObj = Nothing
                ' GetCrossPartObj gives the part of the opening graphic within cutObj. Nothing
                ' means the opening is not on this wall segment, and it is skipped.
                crossObj = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(area, cutObj)
                If crossObj IsNot Nothing Then
                    Dim mcdUpHeight As Integer = 0
                    Dim mcdDownHeight As Integer = 0
                    MemoryProperDataClass.GetMCDUDHeight(m_doc, elem, mcdUpHeight, mcdDownHeight)

                    Dim dbCross As Integer = 0
                    ' IsCross compares the wall's and the opening's top and bottom and writes
                    ' dbCross, which serves as the height factor of the area.
                    If IsCross(upheight, downHeight, mcdUpHeight, mcdDownHeight, dbCross) Then '需根据工程量校审调整,主要是考虑门洞贴砖的情况

                        If doorAreas Is Nothing Then
                            ReDim doorAreas(0 To 0)
                        Else
                            ReDim Preserve doorAreas(0 To doorAreas.Length)
                        End If
                        Dim MCDWidth As Integer = 0
                        MemoryProperDataClass.GetMCDWH(m_doc, elem, MCDWidth, 0)
                        crossLen = crossObj.CalcLen()
                        MCDLen = area.CalcLen()
                        '计算门洞框与墙的交集对应的面积
                        Dim intersecArea As Double = MCDWidth * crossLen / MCDLen * dbCross
                        doorAreas(doorAreas.Length - 1) = intersecArea
                        DoorArea += intersecArea
                        ' Collection.Add throws on a duplicate key, so this check stops an opening
                        ' met by several walls or calls from being added twice.
                        If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                        End If
                    End If
                End If
            Next
            res = DoorArea
        End If

        Return res
    End Function

    '计算门洞面积，墙面面积
    Private Function CalcDoorWindowArea(ByVal wall As Autodesk.Revit.DB.Element, ByVal cutObj As GraphicsBlock, ByVal upheight As Integer, ByVal downHeight As Integer, ByVal ply As Integer, ByRef DoorArea As Integer, ByRef WallPlyArea As Integer, ByRef col3DCheckId As Collection) As Integer
        ' Walks the openings the same way as CalcDoorWindowArea1, but the totals go out through
        ' DoorArea and WallPlyArea, and the return value stays 0.
        Dim res As Integer
        DoorArea = 0
        WallPlyArea = 0
        Dim area As GraphicsBlock
        Dim elem As Autodesk.Revit.DB.Element

        Dim colMCD As Collection = GetDoorWindowInWall(m_doc, wall)
        If colMCD Is Nothing OrElse colMCD.Count = 0 Then
            res = 0
        Else
            Dim crossObj As GraphicsBlock
            Dim crossLen As Double
            Dim MCDLen As Double
            For i As Integer = 1 To colMCD.Count Step 2
                area = colMCD(i)
                elem = colMCD(i + 1)
                crossObj = Nothing
                crossObj = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(area, cutObj)
                If crossObj IsNot Nothing Then
                    '需要考虑(吊脚墙角可能会进入到空间)，考虑到只要开始大于2.8的就全部是开洞，无需考虑破碎面积（破碎面积完全隐藏） 
                    Dim mcdUpHeight As Integer = 0
                    Dim mcdDownHeight As Integer = 0
                    MemoryProperDataClass.GetMCDUDHeight(m_doc, elem, mcdUpHeight, mcdDownHeight)

                    Dim dbCross As Integer = 0
                    If IsCross(upheight, downHeight, mcdUpHeight, mcdDownHeight, dbCross) Then '需根据工程量校审调整,主要是考虑门洞贴砖的情况
                        Dim MCDWidth As Integer = 0
                        MemoryProperDataClass.GetMCDWH(m_doc, elem, MCDWidth, 0)
                        crossLen = crossObj.CalcLen()
                        MCDLen = area.CalcLen()
                        '计算门洞框与墙的交集对应的面积
                        Dim intersecDoorArea As Double = MCDWidth * crossLen / MCDLen * dbCross
                        ' Assigning the Double to an Integer rounds it to a whole number. A value
                        ' beyond the Integer range would raise an OverflowException.
                        Dim intersecArea As Integer = 0
                        intersecArea += intersecDoorArea
                        ' Only openings above 1,000,000 count towards DoorArea and the reveal
                        ' board area. Smaller cut pieces are ignored here but are still recorded
                        ' in col3DCheckId.
                        If intersecArea > 1000000 Then
                            DoorArea += intersecArea
                            WallPlyArea += GetWallPLyArea(elem, ply)
                        End If
                        If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                        End If
                    End If
                End If
            Next
        End If

        Return res
    End Function
    '获取门洞面积
    Private Function GetWallPLyArea(ByVal mcdElem As Autodesk.Revit.DB.Element, ByVal ply As Integer) As Integer
        ' Gives the reveal board area of one opening. A "门洞" lines its top and two sides, (width +
        ' 2 × height) × ply; a "门" or "窗" lines all four, (2 × width + 2 × height) × ply. Width
        ' 900, height 2100 and ply 20 give 102,000 or 120,000. Any other type returns 0.
        Dim res As Integer
        Dim MCDType As String = MemoryProperDataClass.GetComponentClassName(mcdElem, m_doc, "Type")
        Dim MCDWidth As Integer = 0
        Dim MCDheight As Integer = 0
        MemoryProperDataClass.GetMCDWH(m_doc, mcdElem, MCDWidth, MCDheight)
        If MCDType = "门洞" Then
            res = (MCDWidth + MCDheight * 2) * ply
        ElseIf MCDType = "门" Or MCDType = "窗" Then
            res = (MCDWidth * 2 + MCDheight * 2) * ply
        End If
        Return res
    End Function

    '获取JB墙的长度
    Private Function GetJBLen(ByVal wallobj1 As GraphicsBlock, ByVal wallObj2 As GraphicsBlock, ByRef count As Integer) As Double
        ' Only segments with an even PenCode count, and a Nothing segment is skipped. Example:
        ' PenCode 2 and 3 with lengths 1200 and 800 give 1200 and a count of 1.
        Dim res As Double
        Dim Len As Double = 0
        count = 0
        If wallobj1 IsNot Nothing AndAlso wallobj1.PenCode Mod 2 = 0 Then
            Len += wallobj1.CalcLen
            count += 1
        End If
        If wallObj2 IsNot Nothing AndAlso wallObj2.PenCode Mod 2 = 0 Then
            Len += wallObj2.CalcLen
            count += 1
        End If
        res = Len
        Return res
    End Function

    '获取立板厚度
    Private Function GetLBQHJDWidth(ByVal arrBoardHJD As Collection) As Integer
        ' Returns the rounded distance between the two longest members of CurGraphy, which is cast
        ' to UnionBlock; arrBoardHJD is not read. For a rectangle outline, this is the gap between
        ' its long sides.
        Dim res As Integer
        '获取公式中长宽值
        Dim temObj1 As GraphicsBlock = Nothing
        Dim temObj2 As GraphicsBlock = Nothing
        ' temObj1 keeps the longest member and temObj2 the runner-up. Member lengths 5000, 3000,
        ' 4000 and 200 end with 5000 and 4000.
        For Each ob As GraphicsBlock In CType(CurGraphy, UnionBlock).data
            If temObj1 Is Nothing Then
                temObj1 = ob
            Else
                If temObj1.CalcLen < ob.CalcLen Then
                    temObj2 = temObj1
                    temObj1 = ob
                ElseIf temObj2 Is Nothing OrElse temObj2.CalcLen < ob.CalcLen Then
                    temObj2 = ob
                End If
            End If
        Next

        Dim dist As Double = GraphicsMathLib.ComponentMath.GetTwoObjDist(temObj1, temObj2)
        res = CInt(dist)
        Return res
    End Function

    ''' <summary>
    ''' Files each element whose box meets hjd, other than hjd itself, by its Type name into
    ''' class-level collections, and types not listed are ignored. One element can land in several
    ''' collections; for example, a 立板方柱 goes into colKPole, colKQPole and colPole.
    ''' </summary>
    Private Sub GetLBQHJDInterElems(ByVal doc As Autodesk.Revit.DB.Document, ByVal hjd As Autodesk.Revit.DB.Element)
        '针对立板墙加垫，不计算砖墙提取与Girder相交的部分构件（这部分构件在提砖墙时已经给扣掉了）
        '将与墙相交的砖墙提取出来，和零墙以及普通墙一样计算
        Dim elems As List(Of Autodesk.Revit.DB.Element) = Intersect.GetAllIntersectElemInBox(doc, hjd, False, False, False)
        If elems IsNot Nothing Then
            For Each elem As Autodesk.Revit.DB.Element In elems
                If elem.Id.IntegerValue <> hjd.Id.IntegerValue Then
                    Dim ty As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, "Type")
                    Select Case ty
                        Case "砖墙立板", "立板砖墙"
                            colTwall.Add(elem)
                            colWall.Add(elem)
                        Case "立板墙", "WallType2"
                            colWall.Add(elem)
                        Case "立板方柱"
                            colKPole.Add(elem)
                            colKQPole.Add(elem)
                            colPole.Add(elem)
                        Case "立板异形柱"
                            colGPole.Add(elem)
                            colPole.Add(elem)
                        Case "立板圆柱"
                            colQPole.Add(elem)
                            colKQPole.Add(elem)
                            colPole.Add(elem)
                        Case "大板", "大板边缘", "立板大板", "GirderType4", "GirderType5"
                            ' Girder-type elements in either of these two category ids are left
                            ' out of colGirder, and all others of these types are added.
                            If elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000151 Then
                                '暂不考虑该类别构件与立板墙的相交

                            ElseIf elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000123 Then
                                '暂不考虑该类别构件与立板墙的相交

                            Else
                                colGirder.Add(elem)
                            End If

                        Case "地板"
                            colFloor.Add(elem)
                    End Select
                End If
            Next
        End If
    End Sub
    '获取Girder的构件中心线
    '大板上墙生成的girder的参数化名称中均含有H-
    Private Sub GetGirderParam(ByVal colCrossKQPole As Collection, ByVal colCrossTwall As Collection, ByVal colCrossGirder As Collection,
  ByVal colCrossFloor As Collection, ByVal colCrossStairs As Collection, ByVal GriderMidLine As GraphicsBlock,
  ByVal girderElem As Autodesk.Revit.DB.Element, ByRef ParamCol As Collection, ByVal isAddBottom As Boolean, ByRef col3DCheckId As Collection)
        ' The length is the midline's length, and height and r come from GetGriderHeight. The area
        ' outline is built from the midline and half the height.
        ParamCol = New Collection
        Dim girderLength As Double = GriderMidLine.CalcLen
        Dim height As Integer = 0
        Dim r As Integer = 0
        MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, r, height, m_app)
        Dim girderAreaObj As GraphicsBlock = GetAreaObj(GriderMidLine, height / 2)
        ' At least two lines parallel to the midline are needed, since indices 0 and 1 are read
        ' below. With fewer lines, or Nothing, those reads throw.
        Dim girderSideLine() As GraphicsBlock = GetGirderSideLine(girderAreaObj, GriderMidLine)
        Dim colWallPole As New Collection
        Dim createWallFace() As GraphicsBlock = Nothing
        Dim allPoleBoardArea As Double = 0
        Dim areaSubBoard_isHalfInWallPoleArea As Double = 0
        Dim areaSubBoard_NoHalfInWallPoleArea As Double = 0
        ' CalcModulePoleArea runs first; createWallFace and colWallPole, handed to it empty, are
        ' then passed on to SubstractTWallLen, CalcSubLen and the board-area calls.
        allPoleBoardArea = CalcModulePoleArea(girderElem, girderAreaObj, girderSideLine, colCrossKQPole, areaSubBoard_isHalfInWallPoleArea, areaSubBoard_NoHalfInWallPoleArea, createWallFace, colWallPole)
        Dim ATWallLen As Integer = 0
        SubstractTWallLen(GriderMidLine, height, colCrossTwall, ATWallLen, createWallFace, colWallPole)
        Dim jbLen As Integer
        Dim jbArea As Integer
        CalcSubLen(colCrossGirder, GriderMidLine, girderElem, jbLen, jbArea, createWallFace, col3DCheckId, colWallPole)
        Dim girderboardArea As Double = 0
        Dim sbArea As Double = 0
        Dim sbArea1 As Double = 0
        Dim sbArea2 As Double = 0
        '暂默认为不对梯段做虚拟层，即计算梯段对大板的相交
        girderboardArea += GetGirderModuleBoardAreaByEntity(girderElem, girderSideLine(0), girderAreaObj, 1, colCrossFloor, colCrossStairs, colWallPole, Nothing, Nothing, False, sbArea, sbArea1, sbArea2)
        girderboardArea += GetGirderModuleBoardAreaByEntity(girderElem, girderSideLine(1), girderAreaObj, 1, colCrossFloor, colCrossStairs, colWallPole, Nothing, Nothing, False, sbArea, sbArea1, sbArea2)
        Dim girderName As String = girderElem.Name
        ' ParamCol gets twelve entries in this order: length, height, r, pole board area,
        ' ATWallLen, jbLen, jbArea, girderboardArea, sbArea, sbArea1, sbArea2 and name.
        ParamCol.Add(girderLength)
        ParamCol.Add(height)
        ParamCol.Add(r)
        ' isAddBottom selects the half-in-wall-pole area instead of the full pole board area for
        ' the fourth entry.
        If isAddBottom Then '是否添加垫层面积
            ParamCol.Add(areaSubBoard_isHalfInWallPoleArea)
        Else
            ParamCol.Add(allPoleBoardArea)
        End If

        ParamCol.Add(ATWallLen)
        ParamCol.Add(jbLen)
        ParamCol.Add(jbArea)
        ParamCol.Add(girderboardArea)
        '临时加入大板基层板的面积
        ParamCol.Add(sbArea)
        ParamCol.Add(sbArea1)
        ParamCol.Add(sbArea2)
        ParamCol.Add(girderName) '参数化名称
    End Sub

    Private Function GetGirderSideLine(ByVal girderAreaGraphy As GraphicsBlock, ByVal wallLocation As GraphicsBlock) As GraphicsBlock()
        ' Returns the outline edges parallel to wallLocation, in outline order. It returns Nothing
        ' when none is parallel or when the outline is neither a PolyLineBlock nor a UnionBlock.
        Dim res As GraphicsBlock()
        Dim girderSideLines() As GraphicsBlock = Nothing
        '筛选出与 墙面平行的边线
        If TypeOf girderAreaGraphy Is PolyLineBlock Then
            Dim girderPolyLineGraphy As PolyLineBlock = CType(girderAreaGraphy, PolyLineBlock)
            Dim sideline As GraphicsBlock
            For i As Integer = 0 To girderPolyLineGraphy.ps.Length - 2
                ' Each i joins point i to i + 1, except the last i, which joins the second-to-last
                ' point back to point 0, so the final point is never read. A rectangle stored as
                ' five points whose last repeats the first yields its four edges.
                If i < girderPolyLineGraphy.ps.Length - 2 Then
                    sideline = GraphicsMathLib.LayerObjectClass.ConstructGraphy(girderPolyLineGraphy.ps(i), girderPolyLineGraphy.ps(i + 1))
                Else
                    sideline = GraphicsMathLib.LayerObjectClass.ConstructGraphy(girderPolyLineGraphy.ps(i), girderPolyLineGraphy.ps(0))
                End If
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(sideline, wallLocation) Then
                    If girderSideLines Is Nothing Then
                        ReDim girderSideLines(0 To 0)
                    Else
                        ReDim Preserve girderSideLines(0 To girderSideLines.Length)
                    End If
                    girderSideLines(girderSideLines.Length - 1) = sideline
                End If
            Next
            res = girderSideLines
        ElseIf TypeOf girderAreaGraphy Is UnionBlock Then
            Dim girderUnionBlock As UnionBlock = CType(girderAreaGraphy, UnionBlock)
            Dim pickCollection As New Collection
            ' For a UnionBlock, each member is already an edge and is tested directly.
            For Each onemember As GraphicsBlock In girderUnionBlock.data
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(onemember, wallLocation) Then
                    If girderSideLines Is Nothing Then
                        ReDim girderSideLines(0 To 0)
                    Else
                        ReDim Preserve girderSideLines(0 To girderSideLines.Length)
                    End If
                    girderSideLines(girderSideLines.Length - 1) = onemember
                End If
            Next
            res = girderSideLines
        Else
            res = Nothing
        End If
        Return res
    End Function

End Class
