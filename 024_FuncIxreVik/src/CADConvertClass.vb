' Converts Revit lines, arcs and imported text records into CadLib graphics objects in
' millimetres, and converts CadLib unions, polylines and ellipses back into Revit curve arrays in
' feet at the active view's level. GetGraphyByElem and GetGraphyByGJElem branch on the element
' type, scale coordinates, fix line direction with PtOrder and arc angles with TransAngle, and
' size text boxes through GetGraphyByText. On the way back, GraphicsBlockToCurveA first passes a
' union through GetOrderUnionBlock, which chains UnionTransOrderPs and TransOrderPs to rebuild the
' union as an ordered closed loop of segments. The only shared state is the handler flag that
' limits the out-of-range warning dialog to one showing.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports RevitCXConversionLib

Public Class CADConvertClass

    Private Shared IsNumOver As Boolean = True
    ''' <summary>
    ''' 将Revit图元转换成图元对象
    ''' </summary>
    ''' <param name="elem">转换的Revit图元</param>
    ''' <returns>返回GraphicsBlock图元类对象</returns>
    ''' <remarks></remarks>
    Public Shared Function GetGraphyByElem(elem As Object) As GraphicsBlock
        ' Only a Revit Line, a Revit Arc or a CADTextData produces a result; null and any other
        ' type give Nothing, so callers can skip the element.
        If elem Is Nothing Then Return Nothing

        If TypeOf (elem) Is Autodesk.Revit.DB.Line Then

            Dim objline As Autodesk.Revit.DB.Line = elem

            ' Revit lengths are in feet, and multiplying by 304.8 gives millimetres; Z is dropped
            ' because the CAD side is planar.
            Dim begpt As New PointDouble(objline.GetEndPoint(0).X * 304.8, _
                         objline.GetEndPoint(0).Y * 304.8)
            Dim endpt As New PointDouble(objline.GetEndPoint(1).X * 304.8, _
                         objline.GetEndPoint(1).Y * 304.8)
            '2018.1.5添加调整排除短线段的判断
            If ComponentMath.CalcDistance(begpt, endpt) < 2 Then Return Nothing
            ' Lines under 2 mm have already been discarded; PtOrder may swap the ends so each line
            ' has a predictable direction.
            PtOrder(begpt, endpt)
            Return LayerObjectClass.ConstructGraphy(begpt, endpt)

        ElseIf TypeOf (elem) Is Autodesk.Revit.DB.Arc Then
            Dim rvtarc As Autodesk.Revit.DB.Arc = elem
            Dim cenpt As New PointDouble(rvtarc.Center.X * 304.8, _
                      rvtarc.Center.Y * 304.8)
            Dim rad As Double = rvtarc.Radius * 304.8
            Dim BegAng As Double = 0
            Dim EndAng As Double = 180
            ' The starting values are overwritten by TransAngle; an unbound arc comes back as 0 to
            ' 360.
            TransAngle(rvtarc, BegAng, EndAng)

            ' Both branches build the same arc graphic, so a full circle is kept here, unlike
            ' GetGraphyByGJElem, which returns Nothing for it.
            If BegAng = 0 And EndAng = 360 Then
                Return LayerObjectClass.ConstructGraphy(cenpt, rad, BegAng, EndAng)
            Else
                Return LayerObjectClass.ConstructGraphy(cenpt, rad, BegAng, EndAng)
            End If
        ElseIf TypeOf (elem) Is CADTextData Then
            Dim revitText As CADTextData = elem
            Dim pt As PointDouble = TransformGraphy.XYToPointDouble(revitText.Point)
            ' Text whose insertion point lies beyond ±15,000,000 mm is dropped; the check also
            ' raises the one-time warning.
            If IsIntegerOver(pt) Then Return Nothing
            Dim width As Double = revitText.Width * 304.8
            Dim height As Double = revitText.Height * 304.8
            Dim comtext As New TextObjectBlock()
            ' Text size is fixed at 300 whatever the source height; width and height only size the
            ' bounding box.
            comtext.TextSize = 300
            comtext.TextStr = FilterRevitChar(revitText.Text)
            comtext.X = pt.X
            comtext.Y = pt.Y
            ' CInt rounds the angle to whole degrees, with .5 going to the even neighbour.
            comtext.Angle = CInt(revitText.Angle)
            ' Text over 30,000 mm in either direction is returned without its bounding box being
            ' set.
            If width > 30000 OrElse height > 30000 Then
                Return comtext
            End If

            ' XMax always gets the larger dimension and YMax the smaller, each rounded and plus 1;
            ' e.g. width 1200.4 and height 350.6 give XMax 1201 and YMax 352.
            If width > height Then
                comtext.MBR.XMax = CInt(width) + 1
                comtext.MBR.YMax = CInt(height) + 1
                Dim endpt As PointDouble = ComponentMath.GetExtendPt(pt, revitText.Angle, width)
            Else
                comtext.MBR.XMax = CInt(height) + 1
                comtext.MBR.YMax = CInt(width) + 1
                Dim endpt As PointDouble = ComponentMath.GetExtendPt(pt, revitText.Angle, height)
            End If
            ' GetGraphyByText reads X, Y, Angle and the MBR just assigned, so it must be called
            ' after them.
            comtext.DblMbr = GetGraphyByText(comtext)
            Return comtext
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Starts at the insertion point, runs MBR.XMax along the text angle and MBR.YMax at angle+90,
    ''' and closes the five-point loop by repeating the start; returns the double bounds of that
    ''' polyline, or Nothing when it cannot be built.
    ''' </summary>
    Public Shared Function GetTextDbkMbr(ByRef comtext As TextObjectBlock) As MBRDoubleVar
        Dim width As Double = comtext.MBR.XMax
        Dim height As Double = comtext.MBR.YMax
        Dim pts(4) As PointDouble
        pts(0) = New PointDouble(comtext.X, comtext.Y)
        pts(1) = ComponentMath.GetExtendPt(pts(0), comtext.Angle, width)
        pts(2) = ComponentMath.GetExtendPt(pts(1), comtext.Angle + 90, height)
        pts(3) = ComponentMath.GetExtendPt(pts(0), comtext.Angle + 90, height)
        pts(4) = pts(0)
        Dim bklyr As GraphicsBlock = LayerObjectClass.ConstructGraphy(pts)
        If bklyr Is Nothing Then Return Nothing
        Return bklyr.DblMbr
    End Function

    ''' <summary>
    ''' Values are in millimetres; anything beyond ±15,000,000 is treated as an unreasonable read,
    ''' and the bound itself still passes.
    ''' </summary>
    Private Shared Function IsIntegerOver(num As Double) As Boolean
        '2016.7.5中望sdk读取导入的dwg文件，如果数值大，读取时是double型，但转换过程
        '中出现Revit回退错误，出错的数值都转成单位的mm,超15000000的值为数值不合理情况
        If num > 15000000 OrElse num < -15000000 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Shared Function IsIntegerOver(pt As PointDouble) As Boolean
        ' An out-of-range value in either coordinate rejects the whole point.
        If IsIntegerOver(pt.X) OrElse IsIntegerOver(pt.Y) Then
            ' Clearing the handler flag after the dialog means a file with many bad values shows
            ' the message once, until the flag is set again.
            If PubModule.m_Handler.IsOverNumble Then
                Autodesk.Revit.UI.TaskDialog.Show("提示", "导入文件内的某数值数据超出范围，请复制原CAD文件内容至新建CAD文件中，再导入转换")
                PubModule.m_Handler.IsOverNumble = False
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 将Revit图元转换成图元对象
    ''' </summary>
    ''' <param name="elem">转换的Revit图元</param>
    ''' <returns>返回GraphicsBlock图元类对象</returns>
    ''' <remarks></remarks>
    Public Shared Function GetGraphyByGJElem(elem As Object) As GraphicsBlock
        ' Same dispatch as GetGraphyByElem with three differences: full circles return Nothing,
        ' text is neither range-checked nor filtered for characters, and there is no 30,000 mm
        ' size cutoff.
        If elem Is Nothing Then Return Nothing

        If TypeOf (elem) Is Autodesk.Revit.DB.Line Then

            Dim objline As Autodesk.Revit.DB.Line = elem

            Dim begpt As New PointDouble(objline.GetEndPoint(0).X * 304.8, _
                         objline.GetEndPoint(0).Y * 304.8)
            Dim endpt As New PointDouble(objline.GetEndPoint(1).X * 304.8, _
                         objline.GetEndPoint(1).Y * 304.8)
            '2018.1.5添加调整排除短线段的判断
            If ComponentMath.CalcDistance(begpt, endpt) < 2 Then Return Nothing
            PtOrder(begpt, endpt)
            Return LayerObjectClass.ConstructGraphy(begpt, endpt)

        ElseIf TypeOf (elem) Is Autodesk.Revit.DB.Arc Then
            Dim rvtarc As Autodesk.Revit.DB.Arc = elem
            Dim cenpt As New PointDouble(rvtarc.Center.X * 304.8, _
                      rvtarc.Center.Y * 304.8)
            Dim rad As Double = rvtarc.Radius * 304.8
            Dim BegAng As Double = 0
            Dim EndAng As Double = 180
            TransAngle(rvtarc, BegAng, EndAng)

            If BegAng = 0 And EndAng = 360 Then
                Return Nothing
            Else
                Return LayerObjectClass.ConstructGraphy(cenpt, rad, BegAng, EndAng)
            End If
        ElseIf TypeOf (elem) Is CADTextData Then
            Dim revitText As CADTextData = elem
            Dim pt As PointDouble = TransformGraphy.XYToPointDouble(revitText.Point)
            Dim width As Double = revitText.Width * 304.8
            Dim height As Double = revitText.Height * 304.8
            Dim comtext As New TextObjectBlock()
            comtext.TextSize = 300
            comtext.TextStr = revitText.Text
            comtext.X = pt.X
            comtext.Y = pt.Y
            comtext.Angle = CInt(revitText.Angle)

            If width > height Then
                comtext.MBR.XMax = CInt(width) + 1
                comtext.MBR.YMax = CInt(height) + 1
                Dim endpt As PointDouble = ComponentMath.GetExtendPt(pt, revitText.Angle, width)
            Else
                comtext.MBR.XMax = CInt(height) + 1
                comtext.MBR.YMax = CInt(width) + 1
                Dim endpt As PointDouble = ComponentMath.GetExtendPt(pt, revitText.Angle, height)
            End If
            comtext.DblMbr = GetGraphyByText(comtext)
            Return comtext
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function GraphicsBlockToCurveA(obj As CadLib.GraphicsBlock, insertpt As CadLib.PointDouble) As Autodesk.Revit.DB.CurveArray
        ' Requires the active view to have an associated level, whose elevation becomes the Z of
        ' every created curve.
        Dim baseLvlElev As Double = PubModule.doc.ActiveView.GenLevel.Elevation
        Dim curarr As Autodesk.Revit.DB.CurveArray = New Autodesk.Revit.DB.CurveArray
        '' a function to return a set of curves (lines and arcs) at some height
        If TypeOf (obj) Is CadLib.UnionBlock Then
            ' The union's members are replaced by ordered straight segments forming a closed loop;
            ' if no chain can be built, the original members, arcs included, stay in place.
            GetOrderUnionBlock(obj)
            Dim count As Integer = (CType(obj, CadLib.UnionBlock)).data.Count
            ' The member collection is 1-based, hence 1 To Count.
            For i As Integer = 1 To count
                If TypeOf ((CType(obj, CadLib.UnionBlock)).data(i)) Is CadLib.PolyLineBlock Then
                    Dim pline As CadLib.PolyLineBlock = (CType(obj, CadLib.UnionBlock)).data(i)
                    ' Only the first two points of each polyline are read, which matches the
                    ' two-point segments that GetOrderUnionBlock produces.
                    Dim beginit As PointDouble = pline.ps(0)
                    Dim endipt As PointDouble = pline.ps(1)

                    ' Each point is shifted by the insertion point, then converted from
                    ' millimetres back to feet.
                    Dim endPt1 As New XYZ((beginit.X - insertpt.X) / 304.8, (beginit.Y - insertpt.Y) / 304.8, baseLvlElev)
                    Dim endPt2 As New XYZ((endipt.X - insertpt.X) / 304.8, (endipt.Y - insertpt.Y) / 304.8, baseLvlElev)
                    curarr.Append(Line.CreateBound(endPt1, endPt2))
                ElseIf TypeOf ((CType(obj, CadLib.UnionBlock)).data(i)) Is CadLib.ArcBlock Then
                    Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(CType((CType(obj, CadLib.UnionBlock)).data(i), CadLib.ArcBlock).DblMbr)
                    Dim rad As Double = ComponentMath.GetRadiusByMbr(CType((CType(obj, CadLib.UnionBlock)).data(i), CadLib.ArcBlock).DblMbr)
                    Dim arcBlk As CadLib.ArcBlock = CType(obj, CadLib.UnionBlock).data(i)

                    ' CAD angles are mirrored by swapping start and end and subtracting from 360,
                    ' e.g. a 30°–120° arc becomes 240°–330°, before conversion to radians.
                    Dim startAng As Double = 360 - arcBlk.EndAng
                    Dim endAng As Double = 360 - arcBlk.StartAng
                    Dim center As New XYZ((pt.X - insertpt.X) / 304.8, (pt.Y - insertpt.Y) / 304.8, baseLvlElev)
                    Dim radius As Double = rad / 304.8
                    Dim start As Double = startAng / 180.0 * Math.PI
                    Dim [end] As Double = endAng / 180.0 * Math.PI
                    curarr.Append(Arc.Create(center, radius, start, [end], XYZ.BasisX, XYZ.BasisY))
                End If
            Next
        ElseIf TypeOf (obj) Is CadLib.PolyLineBlock Then

            ' The last index is Length-2 so that each pass joins point i to point i+1; n points
            ' give n−1 lines.
            Dim count As Integer = (CType(obj, CadLib.PolyLineBlock)).ps.Length - 2
            For i As Integer = 0 To count
                Dim pt As PointDouble = (CType(obj, CadLib.PolyLineBlock)).ps(i)
                Dim pt1 As PointDouble = (CType(obj, CadLib.PolyLineBlock)).ps(i + 1)
                Dim endPt1 As New XYZ((pt.X - insertpt.X) / 304.8, (pt.Y - insertpt.Y) / 304.8, baseLvlElev)
                Dim endPt2 As New XYZ((pt1.X - insertpt.X) / 304.8, (pt1.Y - insertpt.Y) / 304.8, baseLvlElev)
                curarr.Append(Line.CreateBound(endPt1, endPt2))

            Next
        ElseIf TypeOf (obj) Is CadLib.EllipseBlock Then
            ' The ellipse becomes a full circle whose centre and radius are derived from its
            ' bounding box.
            Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim rad As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            Dim center As New XYZ((pt.X - insertpt.X) / 304.8, (pt.Y - insertpt.Y) / 304.8, baseLvlElev)
            curarr.Append(Arc.Create(center, rad / 304.8, 0, 2 * Math.PI, XYZ.BasisX, XYZ.BasisY))
        End If
        Return curarr
    End Function
    ''' <summary>
    ''' ByRef lets the caller's variable be reassigned; it ends up referring to the same union with
    ''' rebuilt data.
    ''' </summary>
    Public Shared Sub GetOrderUnionBlock(ByRef obj As CadLib.GraphicsBlock)
        If TypeOf (obj) Is CadLib.UnionBlock Then
            Dim pts() As CadLib.PointDouble = Nothing
            Dim Union As CadLib.UnionBlock = CType(obj, CadLib.UnionBlock)

            '2018.5.2调整将Union数据元素转换为直线段连接成多段线
            UnionTransOrderPs(Union, pts)
            ' Unions with fewer than two members produce no points and are left unchanged.
            If pts Is Nothing Then Exit Sub

            '2017.12.5调整对pts顺序后处理
            TransOrderPs(pts)
            ' A closed loop of n+1 points yields n two-point segments, which replace the union's
            ' original data.
            Dim transgos As New Collection
            For i As Integer = 0 To pts.Length - 2
                Dim curentobj As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(pts(i), pts(i + 1))
                transgos.Add(curentobj)
            Next
            Union.data = transgos
            obj = Union
        End If
    End Sub

    '2017.12.5从下或左开始排列
    Public Shared Sub TransOrderPs(ByRef ps() As PointDouble)
        '2017.12.11将pt头尾重复，通过删除尾重复后排序，再移动后加入头，最后形成头尾重复的点串
        '循环左下右上各不相同，找到极最下或最左的点(因位置相同的点已融合，所以此点唯一)
        '最下或最左为首，顺时针排序完成；中望附加如何顺时针读取顺序改变也保证顺时针排序
        '2017.12.7时按由下开始调整顺序，但读取没按顺序时，会出现比较前后connet相当于没有排序
        ReDim Preserve ps(ps.Length - 2)
        ' The input must be closed, with the last point equal to the first, because that duplicate
        ' was just removed. The scan keeps the smallest X, and among points within 1 of the
        ' current X it prefers the larger Y; e.g. (0,0), (0.5,100), (50,0) selects (0.5,100).
        Dim baseIndex As Integer = 0
        Dim basePt As PointDouble = ps(0)
        For i As Integer = 1 To ps.Length - 1
            Dim lst As PointDouble = ps(i)
            If Math.Abs(basePt.X - lst.X) < 1 Then
                If basePt.Y < lst.Y Then
                    baseIndex = i
                    basePt = lst
                End If
            Else
                If basePt.X > lst.X Then
                    baseIndex = i
                    basePt = lst
                End If
            End If
        Next

        ' Rotates the array cyclically so that baseIndex comes first; four points with baseIndex 2
        ' come out in the order 2, 3, 0, 1.
        Dim newpts(ps.Length - 1) As PointDouble
        Array.Copy(ps, baseIndex, newpts, 0, ps.Length - baseIndex)
        Array.Copy(ps, 0, newpts, ps.Length - baseIndex, baseIndex)
        ps = newpts
        ' Re-closes the loop by appending a copy of the new first point.
        ReDim Preserve ps(ps.Length)
        ps(ps.Length - 1) = ps(0)
    End Sub

    ''' <summary>
    ''' Assumes each member touches the next one in collection order. The chain starts at the
    ''' junction of members 1 and 2 and then follows each member's far end, so a closed n-member
    ''' union yields n junction points.
    ''' </summary>
    Private Shared Sub UnionTransOrderPs(Union As CadLib.UnionBlock, ByRef ps() As PointDouble)
        ps = Nothing
        If Union Is Nothing OrElse Union.data.Count < 2 Then Exit Sub
        Dim ent As CadLib.GraphicsBlock = Nothing
        Dim lstp As New PointDouble
        Dim endp As New PointDouble
        Dim lst1p As New PointDouble
        Dim end1p As New PointDouble
        Dim con As New CadLib.PointDouble
        CType(Union.data(1), CadLib.GraphicsBlock).GetBegEndPoint(lstp, endp)
        CType(Union.data(2), CadLib.GraphicsBlock).GetBegEndPoint(lst1p, end1p)
        If ComponentMath.IsSamePoint(lstp, lst1p) Or ComponentMath.IsSamePoint(lstp, end1p) Then
            con = lstp
        Else
            con = endp
        End If
        ReDim ps(0)
        ps(0) = con
        For i As Integer = 2 To Union.data.Count
            ent = Union.data(i)
            ent.GetBegEndPoint(lstp, endp)
            If ComponentMath.IsSamePoint(lstp, con) Then
                con = endp
            Else
                con = lstp
            End If
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = con
        Next
        Dim outp As New PointDouble
        ' A test point is derived from the first three chain points with distances of 10; when
        ' IsVisible accepts it for the union, the chain direction is reversed, otherwise the chain
        ' is only closed.
        GraphicsMathLib.ComponentMath.GetLineLineIntOutPt(ps(0), 10, ps(2), 10, ps(1), outp)
        If LayerObjectClass.IsVisible(Union, outp) Then
            ' The extra slot holds the closing point; chain A,B,C,D becomes A,D,C,B,A, keeping the
            ' same start.
            Dim newps(ps.Length) As PointDouble
            newps(0) = ps(0)
            For i As Integer = 1 To ps.Length - 1
                newps(i) = ps(ps.Length - i)
            Next
            newps(newps.Length - 1) = newps(0)
            ps = newps
        Else
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = ps(0)
        End If
    End Sub
    ''' <summary>
    ''' 过滤Revit不支持的特殊字符
    ''' </summary>
    ''' <param name="str">原始字符串</param>
    ''' <returns>返回符合Revit的字符串</returns>
    ''' <remarks></remarks>
    Public Shared Function FilterRevitChar(str As String) As String
        '2016.9.22中望sdk读取dwg文本对象
        '与CAD中文本字体大小不一致时，Revit已不支持单个文本字体大小改变
        '2017.3.19修改问题9，不对标高处理
        If str.Contains("梁面标高") Then Return str.Trim

        ' Strings containing the elevation marker have already been returned trimmed. This pattern
        ' removes { } : [ ] ' ; ` < > ? and ~, so "C{20}" becomes "C20".
        Dim reg As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[\{\}:\[\]';`<>\?~]")
        If reg.IsMatch(str) Then
            str = reg.Replace(str, "")
        End If
        Return str.Trim
    End Function
    ''' <summary>
    ''' Revit的XYZ数值转换成CadLib的PointDouble类对象数据
    ''' </summary>
    ''' <param name="pt">需转换的Revit的Xyz数值</param>
    ''' <returns>返回PointDouble类对象</returns>
    ''' <remarks></remarks>
    Public Shared Function XYToPointDouble(pt As Autodesk.Revit.DB.XYZ) As PointDouble
        ' Converts feet to millimetres and drops Z.
        Dim cenpt As New PointDouble(pt.X * 304.8, _
                        pt.Y * 304.8)
        Return cenpt
    End Function

    ''' <summary>
    ''' 转换Arc弧的起终角度到CAD的起终角度
    ''' </summary>
    ''' <param name="rvtArc">需转换的Revit弧线对象</param>
    ''' <param name="sAng">输出弧线的起始角度</param>
    ''' <param name="eAng">输出弧线的终点角度</param>
    ''' <remarks></remarks>
    Public Shared Sub TransAngle(rvtArc As Autodesk.Revit.DB.Arc, ByRef sAng As Double, ByRef eAng As Double)
        ' An unbound arc is a full circle, so it is reported as 0 to 360.
        If Not rvtArc.IsBound Then
            sAng = 0
            eAng = 360
            Exit Sub
        End If
        '2017.2.26将创建的点转换成CadLib.PointDouble类对象
        Dim nz As Double = rvtArc.Normal.Z     '当为-1时，说明起终角度都相反

        Dim tempstp As New PointDouble
        Dim tempPt As Autodesk.Revit.DB.XYZ = Nothing
        ' A negative normal Z means the arc runs the other way in plan, so the second endpoint is
        ' used as the start to keep the sweep counterclockwise.
        If nz < 0 Then
            tempPt = rvtArc.GetEndPoint(1)
        Else
            tempPt = rvtArc.GetEndPoint(0)
        End If
        tempstp = New PointDouble(tempPt.X * 304.8, tempPt.Y * 304.8)

        Dim cpt As New PointDouble(rvtArc.Center.X * 304.8, rvtArc.Center.Y * 304.8)
        sAng = ComponentMath.GetLineAngle(tempstp, cpt)
        ' The sweep is the absolute difference of the end parameters, converted to the unit of
        ' sAng and added to it.
        Dim ascAng As Double = GraphicsMathLib.Unit.CovertToJD(Math.Abs(rvtArc.GetEndParameter(0) - rvtArc.GetEndParameter(1)))
        eAng = sAng + ascAng
        ' If either angle is negative, both shift by 360; e.g. −30 with a 90 sweep gives 330 to
        ' 420, so the end may exceed 360.
        If sAng < 0 OrElse eAng < 0 Then
            sAng += 360
            eAng += 360
        End If

    End Sub

    Public Shared Sub PtOrder(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        '2017.8.4添加直线起终点排序以适应中望sdk读取线段读取左侧数据是起始点方法
        Dim angsmall As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt1, pt2)
        ' Lines within 2° of vertical are ordered by lower Y first, all others by smaller X first;
        ' e.g. (100,0)→(0,0) is swapped to (0,0)→(100,0).
        If Math.Abs(angsmall - 90) < 2 OrElse Math.Abs(angsmall - 270) < 2 Then
            If pt1.Y > pt2.Y Then
                Dim spt As PointDouble = pt1
                pt1 = pt2
                pt2 = spt
            End If
        Else
            If pt1.X > pt2.X Then
                Dim spt As PointDouble = pt1
                pt1 = pt2
                pt2 = spt
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws the rotated text rectangle as four segments from the insertion point, up at angle+90,
    ''' along the angle, and down at angle+270, then returns the bounds of their combined graphic.
    ''' </summary>
    Private Shared Function GetGraphyByText(text As TextObjectBlock) As MBRDoubleVar
        '2017.9.28调整文本对应的外接矩形，mbrdblvar用退出点代替的话用旋转的传送类型就将旋转消失，
        Dim sang As Integer = text.Angle
        Dim arr() As PolyLineBlock = New PolyLineBlock(3) {}
        '2017.11.21获取起始点，再分别计算文本左侧及右侧录入的中心线，
        '再分别根据文本长度产生前后两组垂直于中心线的pt1及pt2，用这四个点生成图元对象循环中
        'Return坐标核差的同样数据分析图元对象的dblmbr(2017.7.22获取中望输出的长宽不成正比问题)
        Dim sPt As PointDouble = New PointDouble(text.X, text.Y)
        ' Angles wrap into 0–359; e.g. text at 300° gives 30 here and 210 for the third side.
        Dim eangle As Integer = sang + 90
        If eangle >= 360 Then eangle -= 360
        Dim Height As Double = 0
        Dim width As Double = 0
        ' A nonzero integer counts as True; at zero the DblMbr extent is used if it exceeds 10,
        ' otherwise a default of 200.
        If text.MBR.YMax Then
            Height = text.MBR.YMax
        Else
            Dim lh As Double = Math.Abs(text.DblMbr.YMax - text.DblMbr.YMin)
            If lh > 10 Then
                Height = lh
            Else
                Height = 200
            End If
        End If
        If text.MBR.XMax Then
            width = text.MBR.XMax
        Else
            Dim lw As Double = Math.Abs(text.DblMbr.XMax - text.DblMbr.XMin)
            If lw > 10 Then
                width = lw
            Else
                width = 200
            End If
        End If
        Dim pt1 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(sPt, eangle, Height)
        arr(0) = LayerObjectClass.ConstructGraphy(sPt, pt1)
        Dim pt2 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt1, sang, width)
        arr(1) = LayerObjectClass.ConstructGraphy(pt1, pt2)
        eangle = sang + 270
        If eangle >= 360 Then eangle -= 360
        Dim pt3 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt2, eangle, Height)
        arr(2) = LayerObjectClass.ConstructGraphy(pt2, pt3)
        Dim pt4 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt3, -sang, width)
        ' The closing side runs straight back to the start point rather than through pt4.
        arr(3) = LayerObjectClass.ConstructGraphy(pt3, sPt)
        Dim retun As GraphicsBlock = LayerObjectClass.ConstructGraphy(arr)
        Return retun.DblMbr
    End Function
End Class
