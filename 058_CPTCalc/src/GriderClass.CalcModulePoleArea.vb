' Measures the contact between one beam element and the elements listed in colCrossKQZ and
' colCrossWall, and splits the result into pole totals and wall totals. CalcModulePoleArea first
' fixes the element's elevation band, clipping it when isUltra is set. It then cuts each crossing
' element's outline against the two lines parallel to the beam midline and keeps the pieces for
' each side together with that element's elevations. Each side's pieces are grouped by elevation
' and ordered along the side line. Each kept piece adds its length times the vertical overlap, and
' a final overlay of the beam area adds plan-overlap areas. The ByRef totals and id collections
' are only ever added to, so the caller sets their starting values and must pass non-null id
' collections.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports CptLib
Imports ElevationLib
Imports CADLib
Imports CommonLib
Imports GraphicsMathLib
Imports StringProtection

Partial Public Class GriderClass
    Inherits BaseGraphy
#Region "字段"

    '以下变量赋值通过集体模板中获得


#End Region

#Region "方法"
    ''' <summary>
    ''' 计算模数量板面积
    ''' </summary>
    ''' <param name="elem">当前物体</param>
    ''' <param name="colCrossKQZ">横垮的框架柱列表</param>
    ''' <param name="colCrossWall">横垮的墙体(需要转换为墙体类型)列表</param>
    ''' <param name="isUltra">是否为大样图</param>
    ''' <param name="CGCondition">窗高的起算条件;0-窗台;正数-洞上皮标高处;负数-楼板下皮往下减一个CG数值处</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcModulePoleArea(ByVal elem As Element, ByVal colCrossKQZ As Collection, ByVal colCrossWall As Collection, _
                                        ByVal isUltra As Boolean, ByVal CGCondition As Double, _
                                        ByVal girderZCDHeight As Double, _
                                        ByRef poleArea3 As Double, ByRef poleArea4 As Double, _
                                        ByRef wallArea As Double, ByRef wallArea3 As Double, ByRef wallArea4 As Double, _
                                        ByRef col3DPoleCheckId As Collection, ByRef col3DWallCheckId As Collection) As Double
        ' Only the pole-class side areas go into this value, and it is the function's return
        ' value. Wall-class areas, and the '3'/'4' variants, reach the caller only through the
        ' ByRef parameters.
        Dim allModulePoleArea As Double = 0.0
        ' The function exits early only when both lists are empty or Nothing. If just one of them
        ' holds elements, the work still runs.
        If colCrossKQZ Is Nothing OrElse colCrossKQZ.Count = 0 Then
            If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0.0
        End If
        ' Replacing Nothing with an empty Collection lets the two For Each loops below run zero
        ' times instead of throwing.
        If colCrossKQZ Is Nothing Then colCrossKQZ = New Collection
        If colCrossWall Is Nothing Then colCrossWall = New Collection
        '计算梁体上与当前图元交差的框架梁列表
        Dim curUpHeight As Integer = 0  '当前编号的上方标高值
        Dim curDownHeight As Integer = 0    '当前编号的下方标高值
        ' curDownHeight and curUpHeight are integers. Every IsCross call below tests against this
        ' band, so it decides which crossing elements count and how tall their overlap is.
        GetQFAbsoluteUDHeight(m_doc, m_app, elem, curDownHeight, curUpHeight)
        If isUltra Then
            '大样图的起点切割值
            If curUpHeight <= girderZCDHeight + CGCondition Then Return 0.0
            ' This raises the bottom of the band to the cut height. Example: girderZCDHeight 3000
            ' and CGCondition -100 give a cut at 2900, so a band from 2800 to 3200 becomes 2900 to
            ' 3200. Because curDownHeight is an Integer, a fractional sum is rounded when it is
            ' assigned.
            If curDownHeight < girderZCDHeight + CGCondition Then curDownHeight = girderZCDHeight + CGCondition
        End If
        '获得梁的上下标高
        Dim upheight As Double = 0
        Dim downheight As Double = 0
        ' upheight is not used to build the band. It is only used as a threshold: it caps the
        ' overlap for elements in colCrossKQZ and decides the doubling test in the last pass.
        GetGriderHeight(m_doc, elem, upheight, downheight, m_app)
        '创建大样梁段的区域，用于计算
        Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(elem)
        '创建梁的两条中线的平行线
        Dim girderParallelLines() As GraphicsBlock = GetGirderSideParallelMidLine(elem)
        ' Both side lines are required, because every piece is measured on side 1 or side 2. With
        ' fewer than two lines, nothing can be measured and the function returns 0.
        If girderParallelLines Is Nothing OrElse girderParallelLines.Length < 2 Then Return 0.0
        '大梁的一侧的平行中心线
        Dim objSideLine1 As GraphicsBlock = girderParallelLines(0)
        '大梁的一侧的平行中心线
        Dim objSideLine2 As GraphicsBlock = girderParallelLines(1)

#Region "计算墙体"

        ' colGriders collects an OverObjClass for each crossing element (outline, id and
        ' elevations). It is consumed only by the plan-overlap pass at the end.
        Dim colGriders As New Collection
        Dim overGriders() As GraphicsBlock = Nothing
        ' colPoleLines holds the LevelLineGraphy pieces cut by objSideLine1, and colPoleLines2
        ' holds those cut by objSideLine2. Keeping them apart lets each side be grouped and
        ' ordered against its own line.
        Dim colPoleLines As New Collection
        Dim colPoleLines2 As New Collection
        '获得所有截面上的框架梁中有交叉的框架梁
        For Each objKQZ As Element In colCrossKQZ
            Dim upheight1 As Integer = 0   '该编号的上标高（绝对）
            Dim downheight1 As Integer = 0  '该编号的下标高（绝对）
            GetPoleAbsoluteUDHeight(m_doc, objKQZ, upheight1, downheight1)
            Dim overHeight As Double = 0.0  '相交的高度
            ' Here the crossing element's elevations are passed first and the current band second.
            ' The wall loop below passes them in the opposite order.
            If IsCross(upheight1, downheight1, curUpHeight, curDownHeight, overHeight) = True Then
                If overHeight > upheight Then
                    overHeight = upheight
                End If
                Dim obj1 As GraphicsBlock = Nothing
                '计算柱体被剪切后的区域
                GetComponentAreaGraphy(m_doc, m_app, objKQZ, obj1)
                If obj1 Is Nothing Then Continue For
                ' overGriders is reused for each call and is tested for Nothing after it. Each
                ' piece it returns is stored with the element's own elevations, not the clipped
                ' band; the band is applied later, when areas are computed.
                GetOverObj1Graphy(CadObj, objSideLine1, obj1, overGriders)
                If overGriders IsNot Nothing Then
                    For Each objGriderLine As GraphicsBlock In overGriders
                        Dim levelLine As New LevelLineGraphy
                        levelLine.lineGraphy = objGriderLine
                        levelLine.upheight = upheight1
                        levelLine.downheight = downheight1
                        levelLine.elem = objKQZ
                        colPoleLines.Add(levelLine)
                    Next
                End If
                ' The same outline is cut again against the opposite side line, and the pieces go
                ' into colPoleLines2.
                GetOverObj1Graphy(CadObj, objSideLine2, obj1, overGriders)
                If overGriders IsNot Nothing Then
                    For Each objGriderLine As GraphicsBlock In overGriders
                        Dim levelLine As New LevelLineGraphy
                        levelLine.lineGraphy = objGriderLine
                        levelLine.upheight = upheight1
                        levelLine.downheight = downheight1
                        levelLine.elem = objKQZ
                        colPoleLines2.Add(levelLine)
                    Next
                End If
                ' This element is recorded for the plan-overlap pass whether or not either side
                ' line produced pieces.
                Dim objOver As New OverObjClass
                objOver.obj = obj1
                objOver.id = objKQZ.Id.IntegerValue
                objOver.upHeight = upheight1
                objOver.downHeight = downheight1
                colGriders.Add(objOver)
            End If
        Next
        '计算墙体
        For Each elemWall As Element In colCrossWall
            ' Elements in colCrossWall that are not Wall instances are skipped without any effect.
            If TypeOf elemWall Is Wall Then
                Dim upheight1 As Integer = 0   '该编号的上标高（绝对）
                Dim downheight1 As Integer = 0  '该编号的下标高（绝对）
                GetWallAbsoluteUDHeight(elemWall.Document, elemWall, upheight1, downheight1)
                Dim overHeight As Integer = 0  '相交的高度
                ' overHeight here is an Integer. Only the True or False result is used in this
                ' loop.
                If IsCross(curUpHeight, curDownHeight, upheight1, downheight1, overHeight) = True Then
                    '获得墙体
                    Dim wall1 As GraphicsBlock = GetWallGraphy(elemWall)
                    If wall1 Is Nothing Then Continue For
                    Dim isOverGriderMidline As Boolean = False
                    '获得墙体的中心线
                    Dim obj1 As GraphicsBlock = GetWallMidlineObj(elemWall)
                    If obj1 Is Nothing Then Continue For
                    '判断大梁的中线跟墙体中心线是否平行
                    If IsParallelObj(GriderMidLine, obj1) = True Then
                        Dim wallPly As Integer = GetWallPlyByType(m_doc, elemWall)
                        ' The width field is truncated with CInt before it is passed to
                        ' IsAnGirder, and wallPly comes from the wall's type.
                        If IsAnGirder(obj1, wallPly, GriderMidLine, CInt(width)) = False Then
                            isOverGriderMidline = True
                        End If
                        ' A parallel wall whose bottom sits above the current band's bottom also
                        ' takes the filtered path, even when IsAnGirder returns True.
                        If downheight1 > curDownHeight Then
                            isOverGriderMidline = True
                        End If
                    End If
                    GetOverObj1Graphy(CadObj, objSideLine1, wall1, overGriders)
                    If overGriders IsNot Nothing Then
                        ' The filtered path applies only when the wall outline also overlaps the
                        ' beam area. In that case, pieces that IsOnObjPath reports on the wall's
                        ' own outline are dropped. Otherwise, every piece is kept.
                        If isOverGriderMidline = True AndAlso IsOverGraphy1(wall1, girderAreaObj) = True Then
                            '在梁的遮罩内部生成
                            For Each ObjOver1 As GraphicsBlock In overGriders
                                If IsOnObjPath(wall1, ObjOver1) = True Then Continue For
                                Dim levelLine As New LevelLineGraphy
                                levelLine.lineGraphy = ObjOver1
                                levelLine.upheight = upheight1
                                levelLine.downheight = downheight1
                                levelLine.elem = elemWall
                                colPoleLines.Add(levelLine)
                            Next
                        Else
                            For Each objGriderLine As GraphicsBlock In overGriders
                                Dim levelLine As New LevelLineGraphy
                                levelLine.lineGraphy = objGriderLine
                                levelLine.upheight = upheight1
                                levelLine.downheight = downheight1
                                levelLine.elem = elemWall
                                colPoleLines.Add(levelLine)
                            Next
                        End If
                    End If
                    GetOverObj1Graphy(CadObj, objSideLine2, wall1, overGriders)
                    If overGriders IsNot Nothing Then
                        If isOverGriderMidline = True AndAlso IsOverGraphy1(wall1, girderAreaObj) = True Then
                            '在梁的遮罩内部生成
                            For Each ObjOver1 As GraphicsBlock In overGriders
                                If IsOnObjPath(wall1, ObjOver1) = True Then Continue For
                                Dim levelLine As New LevelLineGraphy
                                levelLine.lineGraphy = ObjOver1
                                levelLine.upheight = upheight1
                                levelLine.downheight = downheight1
                                levelLine.elem = elemWall
                                colPoleLines2.Add(levelLine)
                            Next
                        Else
                            For Each objGriderLine As GraphicsBlock In overGriders
                                Dim levelLine As New LevelLineGraphy
                                levelLine.lineGraphy = objGriderLine
                                levelLine.upheight = upheight1
                                levelLine.downheight = downheight1
                                levelLine.elem = elemWall
                                colPoleLines2.Add(levelLine)
                            Next
                        End If
                    End If
                    ' Walls are added to colGriders in the same OverObjClass form as the elements
                    ' from colCrossKQZ, so the last pass handles both kinds alike.
                    Dim poleObj As New OverObjClass
                    poleObj.obj = wall1
                    poleObj.id = elemWall.Id.IntegerValue
                    poleObj.upHeight = upheight1
                    poleObj.downHeight = downheight1
                    colGriders.Add(poleObj)
                End If
            End If
        Next
        '拆分到指定实体内的线
        Dim colOverPoleLines2 As Collection = OrderLineGraphysByElevation(colPoleLines)
        If colOverPoleLines2 IsNot Nothing Then
            For Each ObjLevelLines As Collection In colOverPoleLines2
                If ObjLevelLines.Count = 0 Then Continue For
                ' poleLines is flattened into records of four entries: piece, top elevation,
                ' bottom elevation and element id. The loops below read overPoleLines with the
                ' same stride of 4.
                Dim poleLines As New Collection
                For Each objGraphy As Object In ObjLevelLines
                    Dim objLine As LevelLineGraphy = objGraphy
                    poleLines.Add(objLine.lineGraphy)
                    poleLines.Add(objLine.upheight)
                    poleLines.Add(objLine.downheight)
                    poleLines.Add(objLine.elem.Id.IntegerValue)
                Next

                Dim overPoleLines As Collection = Nothing
                ' GetOrderObjParamByPole orders the group along objSideLine1 and returns it
                ' through overPoleLines. The reads below take its entries as piece, top, bottom
                ' and id at i to i+3.
                GetOrderObjParamByPole(objSideLine1, poleLines, overPoleLines)
                If overPoleLines IsNot Nothing AndAlso _
                    overPoleLines.Count > 0 Then
                    ' Collection indexes start at 1, so the records begin at 1, 5, 9 and so on. A
                    ' count that is not a multiple of 4 would make i+3 run past the end.
                    For i As Integer = 1 To overPoleLines.Count Step 4
                        ' Records with a DBNull or zero id are skipped, because no element can be
                        ' looked up for them.
                        If IsDBNull(overPoleLines(i + 3)) = False AndAlso overPoleLines(i + 3) <> 0 Then
                            ' The component class name decides which totals a record feeds. The
                            ' six names tested below select the pole totals, and any other name,
                            ' including a wall, selects the wall totals.
                            Dim classType As String = GetComponentClassName( _
                                               m_doc.GetElement( _
                                               New ElementId(CInt(overPoleLines(i + 3)))), m_doc, StringDecryptor.Decrypt(4326)) '构件类型ZKD，KZ，GZ或者墙体，或者圈梁或者构造柱
                            Dim overHeight As Integer = 0  '相交的高度
                            ' overHeight is the vertical overlap between the record's elevations
                            ' and the current band, possibly clipped. A record outside the band
                            ' adds nothing.
                            If IsCross(curUpHeight, curDownHeight, _
                                       CInt(overPoleLines(i + 1)), CInt(overPoleLines(i + 2)), overHeight) = True Then
                                If classType = StringDecryptor.Decrypt(6850) OrElse _
                                classType = StringDecryptor.Decrypt(3334) OrElse _
                                classType = StringDecryptor.Decrypt(6860) OrElse _
                                classType = StringDecryptor.Decrypt(6868) OrElse _
                                classType = StringDecryptor.Decrypt(2254) OrElse _
                                classType = StringDecryptor.Decrypt(2186) Then
                                    ' The area is piece length times overlap height. Example: a
                                    ' 600-long piece with a 2800 overlap adds 1,680,000 to the
                                    ' return value and to poleArea3 and poleArea4.
                                    Dim p3 As Double = CType(overPoleLines(i), GraphicsBlock).CalcLen * overHeight
                                    allModulePoleArea = allModulePoleArea + p3
                                    poleArea3 += p3
                                    poleArea4 += p3
                                    ' Collection.Add with a key that is already present throws, so
                                    ' the id is added only once. Both the key and the stored value
                                    ' are the id.
                                    If col3DPoleCheckId.Contains(overPoleLines(i + 3).ToString) = False Then
                                        col3DPoleCheckId.Add(overPoleLines(i + 3), overPoleLines(i + 3).ToString)
                                    End If
                                Else
                                    Dim p3 As Double = CType(overPoleLines(i), GraphicsBlock).CalcLen * overHeight
                                    wallArea += p3
                                    wallArea3 += p3
                                    wallArea4 += p3
                                    If col3DWallCheckId.Contains(overPoleLines(i + 3).ToString) = False Then
                                        col3DWallCheckId.Add(overPoleLines(i + 3), overPoleLines(i + 3).ToString)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
        '拆分到指定实体内的线
        colOverPoleLines2 = OrderLineGraphysByElevation(colPoleLines2)
        If colOverPoleLines2 IsNot Nothing Then
            For Each ObjLevelLines As Collection In colOverPoleLines2
                If ObjLevelLines.Count = 0 Then Continue For
                Dim poleLines As New Collection
                For Each objGraphy As Object In ObjLevelLines
                    Dim objLine As LevelLineGraphy = objGraphy
                    poleLines.Add(objLine.lineGraphy)
                    poleLines.Add(objLine.upheight)
                    poleLines.Add(objLine.downheight)
                    poleLines.Add(objLine.elem.Id.IntegerValue)
                Next

                Dim overPoleLines As Collection = Nothing
                GetOrderObjParamByPole(objSideLine2, poleLines, overPoleLines)
                If overPoleLines IsNot Nothing AndAlso _
                    overPoleLines.Count > 0 Then
                    For i As Integer = 1 To overPoleLines.Count Step 4
                        If IsDBNull(overPoleLines(i + 3)) = False AndAlso overPoleLines(i + 3) <> 0 Then
                            Dim classType As String = GetComponentClassName( _
                                                  m_doc.GetElement( _
                                                     New ElementId(CInt(overPoleLines(i + 3)))), m_doc, StringDecryptor.Decrypt(4326)) '构件类型ZKD，KZ，GZ或者墙体，或者圈梁或者构造柱
                            Dim overHeight As Integer = 0  '相交的高度
                            If IsCross(curUpHeight, curDownHeight, _
                                       CInt(overPoleLines(i + 1)), CInt(overPoleLines(i + 2)), overHeight) = True Then
                                If classType = StringDecryptor.Decrypt(6850) OrElse _
                                classType = StringDecryptor.Decrypt(3334) OrElse _
                                classType = StringDecryptor.Decrypt(6860) OrElse _
                                classType = StringDecryptor.Decrypt(6868) OrElse _
                                classType = StringDecryptor.Decrypt(2254) OrElse _
                                classType = StringDecryptor.Decrypt(2186) Then
                                    Dim p3 As Double = CType(overPoleLines(i), GraphicsBlock).CalcLen * overHeight
                                    allModulePoleArea = allModulePoleArea + p3
                                    poleArea3 += p3
                                    poleArea4 += p3
                                    If col3DPoleCheckId.Contains(overPoleLines(i + 3).ToString) = False Then
                                        col3DPoleCheckId.Add(overPoleLines(i + 3), overPoleLines(i + 3).ToString)
                                    End If
                                Else
                                    Dim p3 As Double = CType(overPoleLines(i), GraphicsBlock).CalcLen * overHeight
                                    wallArea += p3
                                    wallArea3 += p3
                                    wallArea4 += p3
                                    If col3DWallCheckId.Contains(overPoleLines(i + 3).ToString) = False Then
                                        col3DWallCheckId.Add(overPoleLines(i + 3), overPoleLines(i + 3).ToString)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
        ' This plan-overlap pass runs only if at least one crossing element was kept. It adds to
        ' the '3' and '4' totals but never to the return value or to wallArea.
        If colGriders.Count > 0 Then
            Dim objOver1 As New OverObjClass
            objOver1.obj = girderAreaObj
            ' The id is taken from the curEle field, not from elem, while the outline and
            ' elevations come from the current element's area and band.
            objOver1.id = curEle.Id.IntegerValue
            objOver1.upHeight = curUpHeight
            objOver1.downHeight = curDownHeight
            Dim overGriders1 As Collection = Nothing
            ' GetOverObjs returns, through overGriders1, the entries of colGriders that overlap
            ' objOver1. Indexing starts at 1.
            GetOverObjs(objOver1, colGriders, overGriders1)
            If overGriders1 IsNot Nothing AndAlso overGriders1.Count > 0 Then
                For j As Integer = 1 To overGriders1.Count
                    ' Each overlapping entry's plan area (CalcArea of its outline) is added once
                    ' to poleArea3 or wallArea3, chosen by the same six class names as above.
                    Dim overObj As OverObjClass = overGriders1(j)
                    '获得构件类型
                    Dim classType As String = GetComponentClassName( _
                                                              m_doc.GetElement( _
                                                                New ElementId(overObj.id)), m_doc, StringDecryptor.Decrypt(4326))
                    If classType = StringDecryptor.Decrypt(6850) OrElse _
                                classType = StringDecryptor.Decrypt(3334) OrElse _
                                classType = StringDecryptor.Decrypt(6860) OrElse _
                                classType = StringDecryptor.Decrypt(6868) OrElse _
                                classType = StringDecryptor.Decrypt(2254) OrElse _
                                classType = StringDecryptor.Decrypt(2186) Then
                        '累加其它面积
                        poleArea3 += overObj.obj.CalcArea
                        If col3DPoleCheckId.Contains(overObj.id.ToString) = False Then
                            col3DPoleCheckId.Add(overObj.id, overObj.id.ToString)
                        End If
                    Else
                        '累加其它面积
                        wallArea3 += overObj.obj.CalcArea
                        If col3DWallCheckId.Contains(overObj.id.ToString) = False Then
                            col3DWallCheckId.Add(overObj.id, overObj.id.ToString)
                        End If
                    End If
                    '计算周围的面积
                    Dim overHeight As Double = 0.0
                    ' This IsCross call is used only for overHeight, which is compared with
                    ' upheight. Its True or False result is ignored.
                    IsCross(overObj.upHeight, overObj.downHeight, _
                            curUpHeight, curDownHeight, _
                            overHeight)
                    ' When the overlap reaches upheight or comes within 1 of it, the plan area
                    ' counts twice in the '4' total; otherwise it counts once. Example: a plan
                    ' area of 40,000 with overHeight 499.5 against upheight 500 adds 80,000.
                    If overHeight >= upheight OrElse Abs(overHeight - upheight) < 1 Then
                        If classType = StringDecryptor.Decrypt(6850) OrElse _
                                classType = StringDecryptor.Decrypt(3334) OrElse _
                                classType = StringDecryptor.Decrypt(6860) OrElse _
                                classType = StringDecryptor.Decrypt(6868) OrElse _
                                classType = StringDecryptor.Decrypt(2254) OrElse _
                                classType = StringDecryptor.Decrypt(2186) Then
                            '累加其它面积
                            poleArea4 += overObj.obj.CalcArea * 2.0
                            If col3DPoleCheckId.Contains(overObj.id.ToString) = False Then
                                col3DPoleCheckId.Add(overObj.id, overObj.id.ToString)
                            End If
                        Else
                            '累加其它面积
                            wallArea4 += overObj.obj.CalcArea * 2.0
                            If col3DWallCheckId.Contains(overObj.id.ToString) = False Then
                                col3DWallCheckId.Add(overObj.id, overObj.id.ToString)
                            End If
                        End If
                    Else
                        If classType = StringDecryptor.Decrypt(6850) OrElse _
                                classType = StringDecryptor.Decrypt(3334) OrElse _
                                classType = StringDecryptor.Decrypt(6860) OrElse _
                                classType = StringDecryptor.Decrypt(6868) OrElse _
                                classType = StringDecryptor.Decrypt(2254) OrElse _
                                classType = StringDecryptor.Decrypt(2186) Then
                            '累加其它面积
                            poleArea4 += overObj.obj.CalcArea
                            If col3DPoleCheckId.Contains(overObj.id.ToString) = False Then
                                col3DPoleCheckId.Add(overObj.id, overObj.id.ToString)
                            End If
                        Else
                            '累加其它面积
                            wallArea4 += overObj.obj.CalcArea
                            If col3DWallCheckId.Contains(overObj.id.ToString) = False Then
                                col3DWallCheckId.Add(overObj.id, overObj.id.ToString)
                            End If
                        End If
                    End If
                Next
            End If
        End If
#End Region

        ' Only the pole-class side areas from both side lines are returned. Plan-overlap areas and
        ' all wall-class areas come back only through the ByRef parameters.
        Return allModulePoleArea
    End Function

#End Region


End Class
