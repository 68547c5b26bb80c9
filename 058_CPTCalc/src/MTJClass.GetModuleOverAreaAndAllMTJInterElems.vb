' Works out, for one formwork joint face, which faces and how much area must be deducted, and
' sorts the elements around a joint into the class's collection fields. GetModuleFace and both
' GetModuleOverArea overloads follow one path: GetNeedDedctionFace gathers faces of face mf
' against a union solid and against each intersecting solid, and AddTwoCollection merges the two
' sets. The overloads then turn those faces into 2D GraphicsBlock outlines, intersect them with
' the current side outline and sum the area. GetAllMTJInterElems only appends to the shared
' collection fields and never clears them, so repeated calls keep adding, and it reads the curEle
' field.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports ComponentLib.Calc
Imports ComponentLib.Calc.FaceGroup
Imports ComponentLib.MemoryCalc
Imports ComponentLib.TypeEnum
Imports GraphicsMathLib
Imports CadLib
Imports CadLib.CadCommand
Imports CadLib.ControlCommand
Imports CadLib.CadCore
Imports GraphicsMathLib.GraphyMath
Imports NPOI.HSSF.Record
Imports ElevationLib
Imports CptLib
Imports RevitLib
Imports CPTCalc.BasicClass

Partial Public Class MTJClass
    Inherits BasicClass

#Region "计算模板接缝需要扣除的面面积"
    ''' <summary>
    ''' Gathers the faces to deduct from mf, first against unionSolid, then against every solid in
    ''' colInterSolid. Either input may be Nothing or empty, and that source is then skipped.
    ''' </summary>
    Public Function GetModuleFace(ByVal unionSolid As Solid, ByVal colInterSolid As Collection, ByVal mf As Face) As Collection
        Dim colDeductFace As New Collection
        Dim colNeedDd1 As Collection = Nothing
        Dim colNeedDd As New Collection
        '利用并集去扣除一部分面积
        If unionSolid IsNot Nothing Then
            colNeedDd1 = GetNeedDedctionFace(mf, unionSolid)
        End If
        Dim colNeddDd2 As Collection = Nothing
        If colInterSolid IsNot Nothing Then
            If colInterSolid.Count > 0 Then
                For Each interSolid As Solid In colInterSolid
                    ' Each intersecting solid is checked on its own, and its faces are pooled into
                    ' colNeedDd, so one face can appear more than once if several solids return
                    ' it.
                    colNeddDd2 = GetNeedDedctionFace(mf, interSolid)
                    If colNeddDd2 IsNot Nothing Then
                        If colNeddDd2.Count <> 0 Then
                            For Each fc As Face In colNeddDd2
                                colNeedDd.Add(fc)
                            Next
                        End If
                    End If
                Next
            End If
        End If
        ' colNeedDd1 stays Nothing when unionSolid is Nothing and is passed on as is; the merged
        ' result lands in colDeductFace, which is created here.
        AddTwoCollection(colNeedDd1, colNeedDd, colDeductFace)
        Return colDeductFace
    End Function
#End Region

#Region "计算模板接缝需要扣除的面积"
    ''' <summary>
    ''' Returns the deduction area in output units (drawing area divided by 1000 twice) and appends
    ''' every counted piece to overAreaGraphys. The array is not reset, so pieces from earlier calls
    ''' stay in front. A 0 result means no faces, no outlines or no overlap.
    ''' </summary>
    Public Function GetModuleOverArea(ByVal curSideGraphy As GraphicsBlock, ByVal gbOthers() As GraphicsBlock, ByVal mf As Face, ByVal unionSolid As Solid, ByVal interSolid As Solid, ByVal axisInfo As AxisInformation, ByRef overAreaGraphys() As GraphicsBlock) As Double
        Dim overArea As Double = 0
        '应该是判断是否与标高面重叠，如果标高面重叠用curXGraphy（突出面），如果没有重叠用curPlaneGraphy（墙面）
        Dim curXGraphy() As GraphicsBlock = Nothing
        '和当前平面整体内所有其他填充图元相交的部分会生成一个 UnionBlock
        Call GraphyMath.GetOverGraphy(PubModule.CadObj, curSideGraphy, gbOthers, curXGraphy)
        Dim colNeedDd1 As Collection = Nothing
        Dim colNeedDd2 As Collection = Nothing
        Dim colNeedDd As New Collection
        If unionSolid IsNot Nothing Then
            colNeedDd1 = GetNeedDedctionFace(mf, unionSolid)
        End If
        If interSolid IsNot Nothing Then
            colNeedDd2 = GetNeedDedctionFace(mf, interSolid)
        End If
        AddTwoCollection(colNeedDd1, colNeedDd2, colNeedDd)
        ' With no faces to deduct there is nothing to project, so the area is 0 and
        ' overAreaGraphys is left untouched.
        If colNeedDd Is Nothing OrElse colNeedDd.Count = 0 Then
            Return overArea
        End If
        '如果平面与xoy平面平行，需要用边界线生成轮廓曲线数据
        Dim isPlane As Boolean = False
        ' The normal is sampled at the middle of the face's UV range. A Z of +1 or -1 within
        ' PRECISION means the face is parallel to the XY plane; for example a normal of (0, 0, -1)
        ' gives |Z + 1| = 0 and sets isPlane.
        If Math.Abs(mf.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION OrElse Math.Abs(mf.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
            isPlane = True
        End If
        Dim flGb As List(Of GraphicsBlock) = Nothing
        '左侧面需要和需要扣除的面进行投影转化成graphic2d,如果是平面的，只需要取出边界
        If isPlane Then
            flGb = New List(Of GraphicsBlock)
            For Each fc As Face In colNeedDd
                ' A horizontal face needs no projection: each face's edge loops become area
                ' outlines directly, and faces yielding nothing are skipped.
                Dim outGraphy As List(Of GraphicsBlock) = TransformFaceToAreaGraphy(fc.EdgeLoops)
                If outGraphy IsNot Nothing Then flGb.AddRange(outGraphy)
            Next
        Else
            ' Sloped or vertical faces are projected into the 2D frame given by axisInfo's X and Y
            ' axes and reference values, so that they line up with curSideGraphy.
            flGb = Transform3DTo2DGraphy(colNeedDd, axisInfo.axisX, axisInfo.axisY, axisInfo.xyzRef, axisInfo.xRef, axisInfo.yRef)
        End If
        If flGb Is Nothing OrElse flGb.Count = 0 Then
            Return overArea
        End If
        If curXGraphy IsNot Nothing Then
            '首先计算需要取交的部分,flOverGraphy是有突出面的
            Dim flOverGraphy() As GraphicsBlock = Nothing
            ' The list is copied into an array grown by one slot per item, because GetOverGraphy
            ' takes an array of blocks.
            For Each gb As GraphicsBlock In flGb
                If flOverGraphy Is Nothing Then
                    ReDim flOverGraphy(0)
                Else
                    ReDim Preserve flOverGraphy(flOverGraphy.Length)
                End If
                flOverGraphy(flOverGraphy.Length - 1) = gb
            Next
            If flOverGraphy Is Nothing Then
                Return 0
            End If
            '计算是否有超出部分
            Dim notOverGraphy() As GraphicsBlock = Nothing
            Dim tmpAreaGraphy() As GraphicsBlock = Nothing
            ' tmpAreaGraphy serves only as a gate. If the deduct outlines do not overlap the side
            ' outline at all, the result is 0.
            Call GraphyMath.GetOverGraphy(PubModule.CadObj, curSideGraphy, flOverGraphy, tmpAreaGraphy)
            If tmpAreaGraphy Is Nothing Then
                Return overArea
            End If
            '取交后减去面积，如果没有取交就是不给生成坡模
            Call GetNotOverGraphy(PubModule.CadObj, curSideGraphy, curXGraphy, notOverGraphy)
            If notOverGraphy IsNot Nothing Then
                For Each gb As GraphicsBlock In notOverGraphy
                    Dim d As GraphicsBlock() = Nothing
                    Call GetOverGraphy(PubModule.CadObj, gb, flOverGraphy, d)
                    If d IsNot Nothing Then
                        For Each g As GraphicsBlock In d
                            ' Area is divided by 1000 twice; for example, a piece of 2,500,000
                            ' gives 2.5.
                            overArea += g.CalcArea / 1000 / 1000
                            If overAreaGraphys Is Nothing Then
                                ReDim overAreaGraphys(0)
                            Else
                                ReDim Preserve overAreaGraphys(overAreaGraphys.Length)
                            End If
                            overAreaGraphys(overAreaGraphys.Length - 1) = g
                        Next
                    End If
                Next
            End If
        Else
            ' Without overlapping neighbours, GetOverArea works on the whole side outline against
            ' the deduct outlines, fills overAreaGraphys itself, and its area is scaled by the
            ' same factor.
            overArea += GetOverArea(curSideGraphy, flGb, overAreaGraphys) / 1000 / 1000
        End If
        Return overArea
    End Function
    ''' <summary>
    ''' Same steps as the overload above, but it takes a collection of intersecting solids whose
    ''' faces are pooled, and it projects non-horizontal faces with Transform3DTo2DGraphy1.
    ''' </summary>
    Public Function GetModuleOverArea(ByVal curSideGraphy As GraphicsBlock, ByVal gbOthers() As GraphicsBlock,
      ByVal mf As Face, ByVal unionSolid As Solid, ByVal colInterSolid As Collection, ByVal axisInfo As AxisInformation, ByRef overAreaGraphys() As GraphicsBlock) As Double
        Dim overArea As Double = 0
        '应该是判断是否与标高面重叠，如果标高面重叠用curXGraphy（突出面），如果没有重叠用curPlaneGraphy（墙面）
        Dim curXGraphy() As GraphicsBlock = Nothing
        '和当前平面整体内所有其他填充图元相交的部分会生成一个 UnionBlock
        Call GraphyMath.GetOverGraphy(PubModule.CadObj, curSideGraphy, gbOthers, curXGraphy)
        Dim colNeedDd1 As Collection = Nothing
        Dim colNeedDd2 As New Collection
        Dim colNeedDd As New Collection

        If unionSolid IsNot Nothing Then
            colNeedDd1 = GetNeedDedctionFace(mf, unionSolid)
        End If

        If colInterSolid IsNot Nothing Then
            If colInterSolid.Count > 0 Then
                Dim colNeedDed2InFace As Collection = Nothing
                For Each interSolid As Solid In colInterSolid
                    ' Each solid's faces are copied into colNeedDd2, so the merged set holds the
                    ' union-solid faces plus the faces of every intersecting solid.
                    colNeedDed2InFace = GetNeedDedctionFace(mf, interSolid)

                    If colNeedDed2InFace IsNot Nothing Then
                        If colNeedDed2InFace.Count <> 0 Then
                            For Each f As Face In colNeedDed2InFace
                                colNeedDd2.Add(f)
                            Next
                        End If
                    End If
                Next

            End If
        End If
        AddTwoCollection(colNeedDd1, colNeedDd2, colNeedDd)
        If colNeedDd Is Nothing OrElse colNeedDd.Count = 0 Then
            Return overArea
        End If
        '如果平面与xoy平面平行，需要用边界线生成轮廓曲线数据
        Dim isPlane As Boolean = False
        If Math.Abs(mf.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION OrElse Math.Abs(mf.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
            isPlane = True
        End If
        Dim flGb As List(Of GraphicsBlock) = Nothing
        '左侧面需要和需要扣除的面进行投影转化成graphic2d,如果是平面的，只需要取出边界
        If isPlane Then
            flGb = New List(Of GraphicsBlock)
            For Each fc As Face In colNeedDd
                Dim outGraphy As List(Of GraphicsBlock) = TransformFaceToAreaGraphy(fc.EdgeLoops)
                If outGraphy IsNot Nothing Then flGb.AddRange(outGraphy)
            Next
        Else
            ' This overload projects with Transform3DTo2DGraphy1 instead of Transform3DTo2DGraphy,
            ' using the same axisInfo values.
            flGb = Transform3DTo2DGraphy1(colNeedDd, axisInfo.axisX, axisInfo.axisY, axisInfo.xyzRef, axisInfo.xRef, axisInfo.yRef)
        End If

        If flGb Is Nothing OrElse flGb.Count = 0 Then
            Return overArea
        End If
        If curXGraphy IsNot Nothing Then
            '首先计算需要取交的部分,flOverGraphy是有突出面的
            Dim flOverGraphy() As GraphicsBlock = Nothing
            For Each gb As GraphicsBlock In flGb
                If flOverGraphy Is Nothing Then
                    ReDim flOverGraphy(0)
                Else
                    ReDim Preserve flOverGraphy(flOverGraphy.Length)
                End If
                flOverGraphy(flOverGraphy.Length - 1) = gb
            Next
            If flOverGraphy Is Nothing Then
                Return 0
            End If
            '计算是否有超出部分
            Dim notOverGraphy() As GraphicsBlock = Nothing
            Dim tmpAreaGraphy() As GraphicsBlock = Nothing
            Call GraphyMath.GetOverGraphy(PubModule.CadObj, curSideGraphy, flOverGraphy, tmpAreaGraphy)
            If tmpAreaGraphy Is Nothing Then
                Return overArea
            End If
            '取交后减去面积，如果没有取交就是不给生成坡模
            Call GetNotOverGraphy(PubModule.CadObj, curSideGraphy, curXGraphy, notOverGraphy)
            If notOverGraphy IsNot Nothing Then
                For Each gb As GraphicsBlock In notOverGraphy
                    Dim d As GraphicsBlock() = Nothing
                    Call GetOverGraphy(PubModule.CadObj, gb, flOverGraphy, d)
                    If d IsNot Nothing Then
                        For Each g As GraphicsBlock In d
                            overArea += g.CalcArea / 1000 / 1000
                            If overAreaGraphys Is Nothing Then
                                ReDim overAreaGraphys(0)
                            Else
                                ReDim Preserve overAreaGraphys(overAreaGraphys.Length)
                            End If
                            overAreaGraphys(overAreaGraphys.Length - 1) = g
                        Next
                    End If
                Next
            End If
        Else
            overArea += GetOverArea(curSideGraphy, flGb, overAreaGraphys) / 1000 / 1000
        End If
        Return overArea
    End Function
#End Region

#Region "获取所有模板接缝相交的图元"
    ''' <summary>
    ''' Sorts every element found in the bounding box of joint mtj into the class's collection
    ''' fields by family or component class. Elements that match no case are dropped, and curEle
    ''' must be set because its Id is read.
    ''' </summary>
    Private Sub GetAllMTJInterElems(ByVal doc As Document, ByVal mtj As Element)
        Dim curGlobalBoundBox As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, mtj, False, False, False)
        If curGlobalBoundBox Is Nothing Then Exit Sub
        ' The joint's board thickness is read once and used below to compare against the host
        ' thickness of infill walls.
        Dim curThickness As Double = MemoryProperDataClass.GetBoardPlyByType(doc, mtj)
        For Each elem As Element In curGlobalBoundBox
            ' The joint itself is in the box results and is skipped by id.
            If elem.Id.IntegerValue = mtj.Id.IntegerValue Then Continue For
            ' A slab edge goes on only if its family name is one of two values and it has a
            ' non-empty mark; otherwise it is skipped before classification.
            If TypeOf elem Is SlabEdge Then
                Dim str As String = RevitDBOClass.GetProperValue(elem, doc, "族名称")
                If str IsNot Nothing Then
                    If str = "梯形板" OrElse str = "倒角板" Then
                        ' Every slab edge that passes the family-name check is recorded in
                        ' colSlabEdge, even when it is later skipped for its mark.
                        colSlabEdge.Add(elem)
                        Dim elemId As String = RevitDBOClass.GetProperValue(elem, doc, "标记")
                        If elemId IsNot Nothing Then
                            If Not elemId.Length = 0 Then
                                ' A mark that is not numeric counts as another element's id. An edge marked
                                ' with another element's id goes to colSlabEdge1 and is not
                                ' classified further; one marked with this joint's id goes to
                                ' colSlabEdge2 and falls through to the class switch.
                                If Not IsNumeric(elemId) OrElse CInt(elemId) <> mtj.Id.IntegerValue Then
                                    colSlabEdge1.Add(elem)
                                    Continue For
                                Else
                                    colSlabEdge2.Add(elem)
                                End If
                            Else
                                Continue For
                            End If
                        Else
                            Continue For
                        End If
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
            End If


            '按内容进行分类
            Dim className As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, "族名称")
            ' Elements whose class name matches no case are ignored, and several cases add the
            ' same element to two collections.
            Select Case className
                Case "模板接缝"
                    colMtj.Add(elem)
                    '获得分块体积所需要的图元
                    If elem.Id.IntegerValue < curEle.Id.IntegerValue Then
                        colSubVolMtj.Add(elem)
                        colMtj1.Add(elem)
                    Else
                        colMtj2.Add(elem)
                    End If
                Case "镂空区域"
                    colDLJC.Add(elem)
                Case "多边形挖减"
                    ' A FilledRegion with this class name is left out.
                    If TypeOf elem Is FilledRegion = False Then
                        colDBHJD.Add(elem)
                    End If
                Case "组件模型"
                    '过滤构件操作
                    Dim host As Element = GetComponentHost(elem)
                    colZM1.Add(elem)
                    ' Every component model goes into colZM1, but only those with a host other
                    ' than this joint also go into colZM2.
                    If host IsNot Nothing AndAlso host.Id <> mtj.Id Then
                        colZM2.Add(elem)
                    End If
                Case "基础梁"
                    colJCL.Add(elem)
                Case "框架梁", "未识别类型6780", "未识别类型6788"
                    colGirder.Add(elem)
                Case "结构梁"
                    colLL.Add(elem)
                    '柱
                Case "结构柱"
                    ' Structural columns are recorded in both colJKKW and colTf.
                    colJKKW.Add(elem)
                    colTf.Add(elem)
                Case "填充墙"
                    colDc1.Add(elem)
                    Dim curHost As Element = GetComponentHost(elem)
                    '宿主为其他模板接缝且厚度相同时才加入
                    If Not curHost Is Nothing AndAlso curHost.Id <> mtj.Id Then
                        If RevitDBOClass.GetProperValue(curHost, doc, "族名称") = "模板接缝" Then
                            Dim hostThickness As Double = MemoryProperDataClass.GetBoardPlyByType(doc, curHost)

                            ' The thickness difference must be strictly under 1. For example, 18
                            ' against 18.5 is kept, while 18 against 19 is not.
                            If Math.Abs(curThickness - hostThickness) < 1 Then
                                colDc2.Add(elem)
                            End If

                        End If
                    End If
                Case "未识别类型2164"
                    colJSJ.Add(elem)
                Case "轮廓组件"
                    Dim curHost As Element = GetComponentHost(elem)
                    ' A profile component counts only when it is hosted by an element other than
                    ' this joint; unhosted ones are dropped.
                    If Not curHost Is Nothing AndAlso curHost.Id <> mtj.Id Then
                        colTf.Add(elem)
                    End If
                Case "未识别类型2286"
                    colDG.Add(elem)
                Case "未识别类型7440"
                    colTXJC.Add(elem)
                Case "未识别类型7462"
                    colZD.Add(elem)
                Case "未识别类型3796"
                    colXJB.Add(elem)
                Case "风管附件"
                    colPole.Add(elem)
                Case "未识别类型6850"
                    colKJZ.Add(elem)
                    ' These elements are kept in their own collection and also in colPole,
                    ' alongside the cases that fill colPole alone.
                    colPole.Add(elem)
                Case "未识别类型6860"
                    colQZ.Add(elem)
                    colPole.Add(elem)
                Case "未识别类型4478", "未识别类型4468"
                    colTQ.Add(elem)
                Case "未识别类型2380", "未识别类型2360", "未识别类型2394", "未识别类型2350"
                    colZJ.Add(elem)
            End Select
        Next
    End Sub
#End Region

End Class
