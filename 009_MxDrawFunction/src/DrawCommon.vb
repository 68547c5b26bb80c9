' Helpers for the section view of the MxDraw drawing. They read entities from the section,
' dimension, cross-section and axis layers, sort and dimension the section range lines, find the
' line nearest an alignment point, and rebuild rebar entities from edited curve lists. Entities
' are converted to CadLib blocks through TransfromCxAndMxCad, and coordinates are read from
' GetValues or from the block points. The class keeps no state of its own: every method works
' through the drawing's layers and the MxCadObject passed in. DrawLineDimession relies on
' GetPxLayerEntity, HandleResult and SortResult in that order, and JudgeLevelRebar finishes by
' calling DrawLevelRebar.
Imports System.Windows.Forms
Imports System.Drawing
Imports RebarEngine
Imports RebarEngine.CxTool
Imports CadLib
Imports CxMath
Imports CxMath.CxGeometry
Imports GraphicsMathLib
Imports RaldaZa.MxBase
Imports MxDrawFunction.MxDrawCreate
Imports MxDrawXLib
Imports RevitLib.RevitMx

Public Class DrawCommon

#Region "更新剖面视图"
    ''' <summary>
    ''' Returns the "num" of the first range line (type "2") whose start or end point matches spt or
    ''' ept after each coordinate is rounded to an integer by CInt. For example, spt (100.4, 200.6)
    ''' rounds to (100, 201) and so matches a line starting at (99.6, 201.2). Returns Nothing when
    ''' no endpoint matches.
    ''' </summary>
    Public Shared Function ExistRangeView(ByVal spt As MxDrawPoint, ByVal ept As MxDrawPoint, ByVal profileId As Integer) As String
        Dim EntityList As List(Of MxDrawEntity) = DrawCommon.GetPxLayerEntity("2")
        For Each ent As MxDrawEntity In EntityList
            Dim mxcurEntity As MxDrawCustomEntity = ent
            Dim num As String = mxcurEntity.GetString("num")
            Dim block As GraphicsBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(mxcurEntity)
            ' The values are read as start x, start y, end x, end y, so every range line must
            ' yield at least four values.
            Dim data As Double() = block.GetValues()
            If CInt(spt.x) = CInt(data(0)) And CInt(spt.y) = CInt(data(1)) Then
                Return num
            ElseIf CInt(spt.x) = CInt(data(2)) And CInt(spt.y) = CInt(data(3)) Then
                Return num
            End If
            If CInt(ept.x) = CInt(data(0)) And CInt(ept.y) = CInt(data(1)) Then
                Return num
            ElseIf CInt(ept.x) = CInt(data(2)) And CInt(ept.y) = CInt(data(3)) Then
                Return num
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region "设置按钮状态"
    ''' <summary>
    ''' 设置按钮状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub SetNoneState(ByVal spt As MxDrawPoint, ByVal ept As MxDrawPoint, ByVal CadObj As MxCadObject, ByVal ParamArray inObjs() As Object)
        ' Clears the control's Tag before any button handling, so even a call with no extra
        ' arguments resets the drawing state.
        CadObj.MxDraw.Tag = ""
        spt = Nothing
        ept = Nothing
        ' With no extra arguments, only the Tag reset happens.
        If inObjs.Length = 0 Then
            Return
        End If
        ' Only inObjs(0) is restyled, and only if it is one of these three button types, back to
        ' the neutral colour ARGB (255, 240, 240, 240).
        If TypeOf inObjs(0) Is System.Windows.Forms.ToolStripButton Then
            Dim tlbbtn As ToolStripButton = DirectCast(inObjs(0), ToolStripButton)
            If Not tlbbtn Is Nothing Then
                tlbbtn.BackColor = Color.FromArgb(255, 240, 240, 240)
            End If
        ElseIf TypeOf inObjs(0) Is System.Windows.Forms.ToolStripDropDownButton Then
            Dim tlbbtn As ToolStripDropDownButton = DirectCast(inObjs(0), ToolStripDropDownButton)
            If Not tlbbtn Is Nothing Then
                tlbbtn.BackColor = Color.FromArgb(255, 240, 240, 240)
            End If
        ElseIf TypeOf inObjs(0) Is System.Windows.Forms.Button Then
            Dim btn As Button = DirectCast(inObjs(0), Button)
            If Not btn Is Nothing Then
                btn.BackColor = Color.FromArgb(255, 240, 240, 240)
            End If
        End If
        ' Whenever inObjs is not empty, a second argument must be present and must be a Label, or
        ' DirectCast or the index throws.
        Dim lbText As Label = DirectCast(inObjs(1), Label)
        lbText.Text = lbText.Text
    End Sub
#End Region

#Region "获取剖面内的实体"
    ''' <summary>
    ''' 获取剖面内的实体
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPxLayerEntity(ByVal type As String) As List(Of MxDrawEntity)
        ' Walks every entity on 剖线图层 and reads its "num" and "pmlx" strings. The two conditions
        ' below exclude each other on num, so no entity is added twice.
        Dim entityList As New List(Of MxDrawEntity)

        Dim allSection As MxDrawEntity() = MxGraphic.GraphicFilter.GetAllEntity("剖线图层", Nothing, False)
        Dim SectionList As MxDrawEntity() = allSection
        For Each ent As MxDrawEntity In SectionList
            Dim num As String = CType(ent, MxDrawXLib.MxDrawCustomEntity).GetString("num")
            ' Type "1" also takes every entity with an empty num, whatever its pmlx value.
            If type = "1" AndAlso num = "" Then
                entityList.Add(ent)
            End If
            Dim pmlx = CType(ent, MxDrawXLib.MxDrawCustomEntity).GetString("pmlx")
            ' Otherwise an entity qualifies when its pmlx equals the requested type and it has a
            ' number.
            If pmlx = type AndAlso num <> "" Then
                entityList.Add(ent)
            End If
        Next
        Return entityList

    End Function
#End Region

#Region "获取剖面内的区域范围线"
    ''' <summary>
    ''' 获取剖面内的区域范围线
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRangeLines() As List(Of Data)
        Dim dataList As New List(Of Data)
        ' Keyed by the range line's num. Dictionary.Add throws if two type "2" entities share the
        ' same num.
        Dim lines As New Dictionary(Of String, CadLib.PolyLineBlock)
        Dim entityList As List(Of MxDrawEntity) = DrawCommon.GetPxLayerEntity("2")
        For Each ent As MxDrawEntity In entityList
            Dim mxcurEntity As MxDrawCustomEntity = ent
            Dim num As String = mxcurEntity.GetString("num")
            Dim block As GraphicsBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(mxcurEntity)
            Dim values As Double() = block.GetValues()
            Dim mxspt As New PointDouble(values(0), values(1))
            Dim mxept As New PointDouble(values(2), values(3))
            ' Each range line becomes a two-point polyline from its stored start and end
            ' coordinates.
            lines.Add(num, LayerObjectClass.ConstructGraphy(mxspt, mxept))
        Next
        For Each kvp In lines
            dataList.Add(New DrawCommon.Data(kvp.Key, kvp.Value))
        Next
        Return dataList
    End Function
#End Region

#Region "剖面内的范围线进行标注"
    ''' <summary>
    ''' 剖面内的范围线进行标注
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <remarks></remarks>
    Public Shared Sub DrawLineDimession(ByVal CadObj As MxCadObject, ByVal lineAngle As Double)
        Dim rangeViewEntitys As List(Of MxDrawEntity) = DrawCommon.GetPxLayerEntity("2")
        ' Existing dimensions are collected first so that earlier "small" or "big" range
        ' dimensions can be removed before new ones are drawn.
        Dim allDimEntitys As MxDrawEntity() = MxGraphic.GraphicFilter.GetAllEntity("标注图层", Nothing, False)
        '删除已有标注
        For Each dimEnt As MxDrawEntity In allDimEntitys
            Dim mxCurEntity As MxDrawXLib.MxDrawCustomEntity = dimEnt
            Dim type As String = mxCurEntity.GetString("num")
            If type = "small" OrElse type = "big" Then
                CadObj.DeleteEntity(dimEnt)
            End If
        Next
        Dim resBlocks As List(Of CadLib.PolyLineBlock) = HandleResult(rangeViewEntitys)
        resBlocks = SortResult(resBlocks, lineAngle)
        ' The old dimensions are already deleted at this point, so with fewer than two range lines
        ' the section ends up with no range dimensions at all.
        If resBlocks.Count < 2 Then Exit Sub
        '计算最大长度
        Dim maxLen As Double = Double.MinValue
        For j As Integer = 0 To resBlocks.Count - 1
            Dim blk As CadLib.PolyLineBlock = resBlocks(j)
            Dim tempLen As Double = blk.CalcLen()
            If tempLen > maxLen Then maxLen = tempLen
        Next

        ' 15 view units converted to drawing units, so the offset stays the same size on screen at
        ' any zoom.
        Dim viewDist As Double = CadObj.MxDraw.ViewLongToDocCoord(15)
        Dim dims As New List(Of SelectProfileViewForm.MyDim)
        Dim num As Integer = 0
        ' One dimension per pair of neighbours in the sorted order: n lines give n - 1 dimensions.
        For m As Integer = 0 To resBlocks.Count - 2
            Dim drawMapData As New DrawMapData
            Dim blkL As CadLib.PolyLineBlock = resBlocks(m)
            Dim blkR As CadLib.PolyLineBlock = resBlocks(m + 1)
            Dim refDist As Double = GraphicsMathLib.ComponentMath.GetTwoObjDist(blkL, blkR)
            '将两两矩阵投影在垂直于剖面线的方向上
            Dim ptL As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(blkL.ps(0), blkL.ps(1), viewDist)
            Dim ptR As PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(ptL, blkR.ps(0), blkR.ps(1))
            Dim dim_sptL As MxDrawXLib.MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(ptL)
            Dim dim_sptR As MxDrawXLib.MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(ptR)
            Dim dist As Integer = CInt(dim_sptL.DistanceTo(dim_sptR))
            '判断是否采用小标注
            If resBlocks.Count > 5 Then
                drawMapData.Add("num", "small")
            Else
                drawMapData.Add("num", "big")
            End If
            ' Gaps under 90 drawing units are marked with bj = 1 and given a running uod number.
            ' Three short gaps in one pass get 1, 2 and 3, while wide gaps get bj = 0 and no
            ' number.
            If dist < 90 Then
                num = num + 1
                '创建牛角标注
                drawMapData.Add("bj", 1)
                drawMapData.Add("uod", num)
            Else
                drawMapData.Add("bj", 0)
            End If

            '标注范围线长度
            If Math.Abs(blkL.ps(0).Y - blkR.ps(0).Y) > 0.1 And Math.Abs(blkL.ps(0).X - blkR.ps(0).X) > 0.1 Then
                Dim dx As Double = Math.Sqrt((blkL.ps(0).X - blkR.ps(0).X) * (blkL.ps(0).X - blkR.ps(0).X) + (blkL.ps(0).Y - blkR.ps(0).Y) * (blkL.ps(0).Y - blkR.ps(0).Y))
                drawMapData.Add("distance", dx)
            End If

            Dim [dim] As New SelectProfileViewForm.MyDim
            [dim].DrawMapData = drawMapData
            [dim].Spt = dim_sptL
            [dim].Ept = dim_sptR
            dims.Add([dim])
        Next
        ' Every dimension is drawn after the loop, all on 标注图层 in white, each carrying its own map
        ' data.
        For Each item In dims
            CadObj.DrawLineDimession(item.Spt, item.Ept, "标注图层", System.Drawing.Color.White, item.DrawMapData)
        Next

    End Sub

    ''' <summary>
    ''' Converts each range-line entity into a two-point polyline, keeping the input order. The four
    ''' coordinates come from GetValues, as in GetRangeLines.
    ''' </summary>
    Private Shared Function HandleResult(ByVal rangeViewEntitys As List(Of MxDrawEntity)) As List(Of CadLib.PolyLineBlock)
        Dim resBlocks As New List(Of CadLib.PolyLineBlock)
        For Each ent As MxDrawEntity In rangeViewEntitys
            Dim mxcurEntity As MxDrawCustomEntity = ent
            Dim num As String = mxcurEntity.GetString("num")
            Dim block As GraphicsBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(mxcurEntity)
            Dim values As Double() = block.GetValues()
            Dim mxspt As New PointDouble(values(0), values(1))
            Dim mxept As New PointDouble(values(2), values(3))
            resBlocks.Add(LayerObjectClass.ConstructGraphy(mxspt, mxept))
        Next
        Return resBlocks
    End Function

    ''' <summary>
    ''' An in-place exchange sort, ascending, that reorders the list passed in and returns that same
    ''' list. An angle of exactly 90 orders by the first point's X, and any other angle orders by Y.
    ''' For example, at 90 degrees, lines starting at X 300, 100 and 200 become 100, 200, 300.
    ''' </summary>
    Private Shared Function SortResult(ByVal blocks As List(Of PolyLineBlock), ByVal lineAngle As Double) As List(Of PolyLineBlock)
        Dim temp As PolyLineBlock = Nothing
        For index As Integer = 0 To blocks.Count - 2
            For j As Integer = index + 1 To blocks.Count - 1
                If lineAngle = 90 Then
                    If blocks(index).ps(0).X > blocks(j).ps(0).X Then
                        temp = blocks(index)
                        blocks(index) = blocks(j)
                        blocks(j) = temp
                    End If
                Else
                    If blocks(index).ps(0).Y > blocks(j).ps(0).Y Then
                        temp = blocks(index)
                        blocks(index) = blocks(j)
                        blocks(j) = temp
                    End If
                End If
            Next
        Next
        Return blocks
    End Function
#End Region

#Region "获取剖面线的角度"
    Public Shared Function GetLineAngle() As Double
        Dim baseLine As MxDrawXLib.MxDrawCustomEntity = Nothing

        Dim AllSectionLines As List(Of MxDrawEntity) = DrawCommon.GetPxLayerEntity("1")
        ' Several section lines only produce a warning. The loop below then keeps the last one
        ' enumerated and uses it.
        If AllSectionLines.Count > 1 Then
            BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("当前剖面存在多条剖面线", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
        End If
        For Each ent As MxDrawEntity In AllSectionLines
            baseLine = ent
        Next
        Dim baseLineBlock As CadLib.GraphicsBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(baseLine)
        Dim baslineData As Double() = baseLineBlock.GetValues()
        Dim baseLineSpt As MxDrawXLib.MxDrawPoint = MxDrawCreate.NewMxDrawPoint(baslineData(0), baslineData(1))
        Dim baseLineEpt As MxDrawXLib.MxDrawPoint = MxDrawCreate.NewMxDrawPoint(baslineData(2), baslineData(3))
        ' The angle is taken from the chosen section line's start to its end, with points rebuilt
        ' from its first four values.
        Dim lineAngle As Double = MxMath.GeometryMath.GetLineAngle(baseLineSpt, baseLineEpt)
        Return lineAngle
    End Function
#End Region

#Region "判断剖面偏移点是否在墙体内部或端头鉴定"
    ''' <summary>
    ''' 判断剖面偏移点是否在墙体内部或端头鉴定
    ''' </summary>
    ''' <param name="newSpt"></param>
    ''' <param name="newEpt"></param>
    ''' <param name="direction"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function judgmentPoint(ByVal newSpt As MxDrawXLib.MxDrawPoint, ByVal newEpt As MxDrawXLib.MxDrawPoint, ByVal direction As String) As Boolean
        '判断偏移直线是否在墙体内
        Dim allarcEntity As MxDrawXLib.MxDrawEntity() = MxGraphic.GraphicFilter.GetAllEntity("截面图形", Nothing, False) '获取剖面线的包含墙体的末端圆和框的中轴线
        ' Builds one bounding box per cross-section entity. For an arc it uses the arc's box, for
        ' a union it uses the box of its second member when that is an arc, and otherwise the box
        ' of the whole block.
        Dim arc As CadLib.ArcBlock = Nothing
        Dim MBRVals As New List(Of MBRDoubleVar)
        For Each ent In allarcEntity
            arc = Nothing
            Dim mxcurEntity As MxDrawXLib.MxDrawCustomEntity = ent
            Dim str_num As String = mxcurEntity.GetString("num")
            Dim lb As CadLib.GraphicsBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(mxcurEntity)
            If (TypeOf (lb) Is CadLib.ArcBlock) Then
                arc = lb
            ElseIf TypeOf (lb) Is CadLib.UnionBlock Then
                Dim un As CadLib.UnionBlock = lb
                arc = un.data(1)
            End If
            If Not arc Is Nothing Then
                MBRVals.Add(DirectCast(arc, CadLib.GraphicsBlock).DblMbr)
                Dim value As CadLib.MBRDoubleVar = DirectCast(arc, CadLib.GraphicsBlock).DblMbr
            Else
                MBRVals.Add(lb.DblMbr)
            End If
        Next
        ' Both extremes are taken from the boxes' maximum corners (XMax/YMax) only, so the allowed
        ' band runs from the smallest to the largest of those maxima. At least one entity must be
        ' on 截面图形, or the helpers index an empty list.
        Dim maxPt As PointDouble = MaxComparePoint(MBRVals, direction) '比较最大值
        Dim minPt As PointDouble = MinComparePoint(MBRVals, direction) '比较最小值
        ' The check fails when either endpoint lies on or outside the band along the chosen axis.
        ' For example, with YMax values 100, 300 and 500 and endpoint y values 250 and 500, the
        ' result is False because 500 >= 500.
        If direction = "y" Then
            If ((newSpt.y <= minPt.Y) Or (newSpt.y >= maxPt.Y) Or (newEpt.y <= minPt.Y) Or (newEpt.y >= maxPt.Y)) Then
                Return False
            End If
        ElseIf direction = "x" Then
            If (newSpt.x <= minPt.X) Or (newSpt.x >= maxPt.X) Or (newEpt.x <= minPt.X) Or (newEpt.x >= maxPt.X) Then
                Return False
            End If
        End If
        ' An unrecognised direction skips both checks and returns True.
        Return True
    End Function

#Region "比较最小的点位置"
    ''' <summary>
    ''' 比较最小的点位置
    ''' </summary>
    ''' <param name="mbrVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function MinComparePoint(ByVal mbrVal As List(Of MBRDoubleVar), ByVal direction As String) As PointDouble
        ' Starts from the first box's maximum corner and keeps whole corners. The returned point's
        ' other coordinate therefore comes from the same box as the winning one. An unknown
        ' direction returns the first box's corner.
        Dim minPt As PointDouble = New PointDouble(mbrVal(0).XMax, mbrVal(0).YMax)
        For i As Integer = 1 To mbrVal.Count - 1
            If direction = "x" Then
                If mbrVal(i).XMax < minPt.X Then
                    minPt = New PointDouble(mbrVal(i).XMax, mbrVal(i).YMax)
                End If
            ElseIf direction = "y" Then
                If mbrVal(i).YMax < minPt.Y Then
                    minPt = New PointDouble(mbrVal(i).XMax, mbrVal(i).YMax)
                End If
            End If
        Next
        Return minPt
    End Function
#End Region

#Region "比较最大的点位置"
    ''' <summary>
    ''' 比较最大的点位置
    ''' </summary>
    ''' <param name="mbrVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function MaxComparePoint(ByVal mbrVal As List(Of MBRDoubleVar), ByVal direction As String) As PointDouble
        ' Mirrors MinComparePoint and likewise compares only maximum corners, keeping the first
        ' box's corner on ties or for an unknown direction.
        Dim maxPt As PointDouble = New PointDouble(mbrVal(0).XMax, mbrVal(0).YMax)
        For i As Integer = 1 To mbrVal.Count - 1
            If direction = "x" Then
                If mbrVal(i).XMax > maxPt.X Then
                    maxPt = New PointDouble(mbrVal(i).XMax, mbrVal(i).YMax)
                End If
            ElseIf direction = "y" Then
                If mbrVal(i).YMax > maxPt.Y Then
                    maxPt = New PointDouble(mbrVal(i).XMax, mbrVal(i).YMax)
                End If
            End If
        Next
        Return maxPt
    End Function
#End Region
#End Region

#Region "获取准确的剖面范围线数据"
    ''' <summary>
    ''' Pairs a range line's number with its polyline, as built by GetRangeLines.
    ''' </summary>
    Public Class Data
        Public Property Name As String
        Public Property Line As CadLib.PolyLineBlock
        Public Sub New(pName As String, pl As CadLib.PolyLineBlock)
            Name = pName
            Line = pl
        End Sub

        ''' <summary>
        ''' Returning the name lets a list of Data items display the range line numbers directly.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

#End Region

#Region "获取当前窗口绘制的剖面范围线"
    Public Shared Function GetViewRangeLine(ByVal m_Tdoc As CxToolDocument) As List(Of CadLib.PolyLineBlock)
        Dim cutView As CutView = m_Tdoc.ActivityView.View
        ' The lines come from the document's recognition of the cut view in the active view, not
        ' from the MxDraw layers.
        Dim ViewLines As List(Of CadLib.PolyLineBlock) = m_Tdoc.GetRecognizeCutViewLine(cutView)
        Return ViewLines
    End Function
#End Region

#Region "获取离对齐点最近的轴网线或框的中轴线"
    Public Shared Function GetRefetLine(ByVal refetEntitys As List(Of MxDrawEntity), ByRef linePointSpt As MxDrawPoint, ByRef linePointEpt As MxDrawPoint, ByVal CadObj As MxCadObject, ByVal alignPt As MxDrawPoint) As GraphicsBlock
        Dim axisOrBox As MxDrawPoint = Nothing
        Dim result As CadLib.GraphicsBlock = Nothing
        ' Only the first entity is examined, so the list must not be empty.
        Dim Entity As MxDrawEntity = refetEntitys(0)
        Dim mxcurEntity As MxDrawCustomEntity = Entity
        Dim entBlock As CadLib.GraphicsBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(mxcurEntity)
        ' A union block is split into curves, and the one nearest alignPt becomes the reference
        ' line, with its endpoints returned through the ByRef points.
        If TypeOf (entBlock) Is CadLib.UnionBlock Then
            Dim listMxCurve As List(Of MxDrawCurve) = TransfromCxAndMxCad.TransGraphicsBlockToListMxCurve(entBlock)
            Dim nearlyLine As MxDrawCurve = GetLatelyLine(listMxCurve, alignPt)
            linePointSpt = nearlyLine.GetStartPoint
            linePointEpt = nearlyLine.GetEndPoint
            result = MXCadDrawClass.MXCadDrawClass.GetGraphyByEntity(nearlyLine)
        ElseIf mxcurEntity.Layer = "中轴线" Then
            Dim cadFunc As New CxToolCadObj
            Dim bhcSide As Double = CadObj.bhcPly
            Dim box As MxBox = CadObj.BhcObj.GetMxBox
            If box Is Nothing Then
                Return Nothing
            End If
            Dim boxAxils As MxDrawLine() = box.GetCrossLine
            Dim listMxCurve As New List(Of MxDrawCurve)
            For Each axils As MxDrawLine In boxAxils
                listMxCurve.Add(axils)
            Next
            Dim nearlyLine As MxDrawCurve = GetLatelyLine(listMxCurve, alignPt)
            linePointSpt = nearlyLine.GetStartPoint
            linePointEpt = nearlyLine.GetEndPoint
            result = MXCadDrawClass.MXCadDrawClass.GetGraphyByEntity(nearlyLine)
        Else
            ' Any other entity is treated as a polyline, and its first two points define the
            ' reference line.
            Dim PolyLine As CadLib.PolyLineBlock = entBlock
            linePointSpt = NewMxDrawPoint(PolyLine.ps(0).X, PolyLine.ps(0).Y)
            linePointEpt = NewMxDrawPoint(PolyLine.ps(1).X, PolyLine.ps(1).Y)
            result = entBlock
        End If
        Return result
    End Function

    ''' <summary>
    ''' 获取离对齐点最近的轴网线
    ''' </summary>
    ''' <param name="listMxCurve"></param>
    ''' <param name="alignPt"></param>
    ''' <returns></returns>
    Private Shared Function GetLatelyLine(ByVal listMxCurve As List(Of MxDrawCurve), ByVal alignPt As MxDrawPoint) As MxDrawCurve
        ' Measures, for each curve, the GetPtToLine distance from alignPt to the line through that
        ' curve's start and end points. The strict comparison keeps the earliest curve on ties,
        ' and an empty list returns Nothing.
        Dim minDist As Double = Double.MaxValue
        Dim nearlyLine As MxDrawCurve = Nothing
        For Each AxilsLine As MxDrawCurve In listMxCurve
            Dim startPt As MxDrawPoint = AxilsLine.GetStartPoint()
            Dim endPt As MxDrawPoint = AxilsLine.GetEndPoint()
            Dim curDist As Double = GraphicsMathLib.ComponentMath.GetPtToLine(TransfromCxAndMxCad.TransMxPointToPointDouble(startPt), TransfromCxAndMxCad.TransMxPointToPointDouble(endPt), TransfromCxAndMxCad.TransMxPointToPointDouble(alignPt))
            If minDist > curDist Then
                minDist = curDist
                nearlyLine = AxilsLine
            End If
        Next
        Return nearlyLine
    End Function

#End Region

#Region "获取交点交点便于后续处理"
    Public Shared Sub SetSelectEntityInit(ByVal pEntity As MxDrawEntity, ByRef pStartPt As MxDrawPoint, ByRef pEndPt As MxDrawPoint)
        ' The start comes from the first curve and the end from the last, so the chain's overall
        ' endpoints are used whatever direction the last pick took.
        Dim ArrayCurve = MxDrawFunctionClass.GetArrayCurve(pEntity)
        pStartPt = ArrayCurve(0).GetStartPoint()  '添加此处防止选择的线是反向的
        pEndPt = ArrayCurve(ArrayCurve.Count - 1).GetEndPoint() '添加此处防止选择的线是反向的
        ' An end point of exactly (0,0) is treated as unusable. With more than two curves, the end
        ' of the second-to-last curve is used instead: for three curves, curve 1's end.
        If pEndPt.x = 0 AndAlso pEndPt.y = 0 Then
            If ArrayCurve.Count > 2 Then
                pEndPt = ArrayCurve(ArrayCurve.Count - 2).GetEndPoint()
            End If
        End If
    End Sub
#End Region

#Region "设置入口图形"
    Public Shared Sub SetTensileGraphy(ByVal endPt As MxDrawPoint, ByVal curTensileEntity As MxPointBar, ByVal selectEntity As MxDrawEntity, ByRef listCurve As List(Of MxDrawCurve), ByRef slistCurve As List(Of MxDrawCurve), ByRef elistCurve As List(Of MxDrawCurve))
        Dim spt As MxDrawPoint = curTensileEntity.Point
        ' The "flag" string stored on the marker entity tells whether the extension belongs to the
        ' start or the end of the selected bar.
        Dim flag As String = CType(curTensileEntity.CustomEntity, MxDrawXLib.MxDrawCustomEntity).GetString("flag")
        Dim _spt As PointDouble = TransfromCxAndMxCad.TransMxPointToPointDouble(spt)
        Dim _ept As PointDouble = TransfromCxAndMxCad.TransMxPointToPointDouble(endPt)
        Dim curArrayCurve As ArrayCuvreCustom = ArrayCuvreCustom.CreateArrayCuvreCustom(selectEntity)
        Dim cListMxcurve As List(Of MxDrawCurve) = curArrayCurve.GetArrayCurve()
        ' The ByRef lists are set to the custom's centre, start and end lists before the new
        ' segment is inserted.
        listCurve = curArrayCurve.cListCurve
        slistCurve = curArrayCurve.sListCurve
        elistCurve = curArrayCurve.eListCurve
        ' At the start, the new segment runs from endPt to the marker point and is placed first.
        ' At the end, it runs from the marker point to endPt and is appended, so the segment
        ' direction follows the chain in both cases.
        If flag = "start" Then
            Dim newBlock As GraphicsBlock = LayerObjectClass.ConstructGraphy(_ept, _spt)
            Dim newMxcurves As List(Of MxDrawCurve) = TransfromCxAndMxCad.TransGraphicsBlockToListMxCurve(newBlock)
            curArrayCurve.sListCurve.Insert(0, newMxcurves(0))
            cListMxcurve.Insert(0, newMxcurves(0))
        Else
            Dim newBlock As GraphicsBlock = LayerObjectClass.ConstructGraphy(_spt, _ept)
            Dim newMxcurves As List(Of MxDrawCurve) = TransfromCxAndMxCad.TransGraphicsBlockToListMxCurve(newBlock)
            curArrayCurve.eListCurve.Add(newMxcurves(0))
            cListMxcurve.Add(newMxcurves(0))
        End If
    End Sub
#End Region

#Region "获取最近的距离"
    Public Shared Function GetLatelyDis(ByVal linePointSpt As MxDrawPoint, ByVal linePointEpt As MxDrawPoint,
                                        ByVal pStartPt As MxDrawPoint, ByVal pEndPt As MxDrawPoint, ByVal CadObj As MxCadObject, ByRef operatePt As MxDrawPoint, ByRef flag As String) As MxPointBar
        ' The distances of both bar endpoints to the reference line decide which end is operated
        ' on. For example, startDis 12 and endDis 40 select "start". Ties go to "end".
        Dim startDis As Double = GraphicsMathLib.ComponentMath.GetPtToLine(TransfromCxAndMxCad.TransMxPointToPointDouble(linePointSpt), TransfromCxAndMxCad.TransMxPointToPointDouble(linePointEpt), TransfromCxAndMxCad.TransMxPointToPointDouble(pStartPt))
        Dim endDis As Double = GraphicsMathLib.ComponentMath.GetPtToLine(TransfromCxAndMxCad.TransMxPointToPointDouble(linePointSpt), TransfromCxAndMxCad.TransMxPointToPointDouble(linePointEpt), TransfromCxAndMxCad.TransMxPointToPointDouble(pEndPt))
        ' Markers are created for both ends before the comparison, tagged "start" and "end", and
        ' only the nearer one is returned.
        Dim sTensileEntity As MxPointBar = CadObj.Draw_TemporaryLayer_CJ(pStartPt, "start")
        Dim eTensileEntity As MxPointBar = CadObj.Draw_TemporaryLayer_CJ(pEndPt, "end")
        If startDis < endDis Then
            operatePt = pStartPt
            flag = "start"
            Return sTensileEntity
        Else
            operatePt = pEndPt
            flag = "end"
            Return eTensileEntity
        End If
    End Function
#End Region

#Region "绘制层间钢筋"
    Public Shared Sub DrawLevelRebar(ByVal CadObj As MxCadObject, ByVal selectEntity As MxDrawEntity, ByRef listCurve As List(Of MxDrawCurve), ByRef slistCurve As List(Of MxDrawCurve), ByRef elistCurve As List(Of MxDrawCurve))
        ' The rebar data is read from the selected entity before that entity is deleted on the
        ' next step, then redrawn from the given curve lists.
        Dim BindSpj As New MxSpjBar(DirectCast(CadObj, MxCadDraw), selectEntity)
        Dim spjRebar As CxToolRebar = BindSpj.GetCxToolRebar()
        CadObj.DeleteEntity(selectEntity)
        Dim newSpjBar As MxSpjBar = CadObj.Draw_CxTool_SPJ(spjRebar, listCurve, slistCurve, elistCurve)
    End Sub
#End Region

#Region "绘制垂直构件钢筋"
    Public Shared Sub DrawVerticalRebar(ByVal cadObj As MxCadObject, ByVal selectEntity As MxDrawEntity, ByVal intersecPt As MxDrawPoint, ByVal pStartPt As MxDrawPoint, ByVal pEndPt As MxDrawPoint, ByVal flag As String)
        Dim cxcurStartEnd As MxDrawLine = Nothing
        ' The intersection point replaces the endpoint named by flag: "start" gives intersecPt to
        ' pEndPt, and "end" gives pStartPt to intersecPt. Any other flag leaves the line Nothing,
        ' and that Nothing is still added to the list.
        If flag = "start" Then
            cxcurStartEnd = MxGraphic.GraphicConstruct.ConstructLine(intersecPt, pEndPt)
        ElseIf flag = "end" Then
            cxcurStartEnd = MxGraphic.GraphicConstruct.ConstructLine(pStartPt, intersecPt)
        End If
        Dim listCxcurve As New List(Of MxDrawCurve)
        listCxcurve.Add(cxcurStartEnd)
        ' As in DrawLevelRebar, the rebar is read from the entity before it is deleted, and then
        ' redrawn as a single-line vertical-member bar.
        Dim BindSpj As New MxSpjBar(DirectCast(cadObj, MxCadDraw), selectEntity)
        Dim spjRebar As CxToolRebar = BindSpj.GetCxToolRebar()

        '删除构件
        cadObj.DeleteEntity(selectEntity)
        '绘制钢筋
        cadObj.Draw_CxTool_CZGJ(spjRebar, listCxcurve)
    End Sub
#End Region

#Region "判断是否绘制层间钢筋"
    Public Shared Sub JudgeLevelRebar(ByVal cadObj As MxCadObject, ByVal operateEntity As MxDrawEntity)
        Dim listMxcurves As New List(Of MxDrawCurve)
        Dim entityBlock As CadLib.GraphicsBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(operateEntity)
        ' A plain polyline entity returns here without being redrawn.
        If TypeOf entityBlock Is CadLib.PolyLineBlock Then
            Return
        ElseIf TypeOf entityBlock Is CadLib.UnionBlock Then
            Dim unionBlock As CadLib.UnionBlock = entityBlock
            ' Union members are converted in order: polylines directly and arcs through
            ' GetArcLine, while Nothing members are skipped.
            For Each block In unionBlock.data
                If (Not block Is Nothing) AndAlso TypeOf block Is CadLib.PolyLineBlock Then
                    Dim mxcurve As MxDrawCurve = TransfromCxAndMxCad.TransGraphicsBlockToMxDrawCurve(block)
                    listMxcurves.Add(mxcurve)
                End If
                If (Not block Is Nothing) AndAlso TypeOf block Is CadLib.ArcBlock Then
                    Dim arcBlock As CadLib.ArcBlock = block
                    Dim mxcurve As MxDrawCurve = GetArcLine(block, cadObj)
                    listMxcurves.Add(mxcurve)
                End If
            Next
        ElseIf TypeOf entityBlock Is CadLib.ArcBlock Then
            Dim arcBlock As CadLib.ArcBlock = entityBlock
            Dim mxcurve As MxDrawCurve = GetArcLine(entityBlock, cadObj)
            listMxcurves.Add(mxcurve)
        End If
        ' The entity is redrawn from the rebuilt curves with no start or end lists. Block types
        ' other than those handled above produce an empty curve list.
        DrawCommon.DrawLevelRebar(cadObj, operateEntity, listMxcurves, Nothing, Nothing)
    End Sub

    Private Shared Function GetArcLine(ByVal gblock As CadLib.GraphicsBlock, ByVal cadObj As MxCadObject) As MxDrawCurve
        ' Rebuilds an arc from the block's endpoints and the bulge at the first vertex of its
        ' polyline form, passing the end point before the start point to ConstructArc.
        Dim mxcurve As MxDrawCurve = TransfromCxAndMxCad.TransGraphicsBlockToMxDrawCurve(gblock)
        Dim srpt As MxDrawPoint = mxcurve.GetStartPoint()
        Dim ept As MxDrawPoint = mxcurve.GetEndPoint()
        Dim mxpolyline As MxDrawPolyline = TransfromCxAndMxCad.TransGraphyObjToMxPolyline(gblock)
        Dim bulge As Double = mxpolyline.GetBulgeAt(0)
        Dim arc As MxDrawArc = MxGraphic.GraphicConstruct.ConstructArc(cadObj.MxDraw, ept, srpt, bulge)
        Return arc
    End Function
#End Region

End Class
