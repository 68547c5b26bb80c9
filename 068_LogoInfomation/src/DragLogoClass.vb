' Draws annotation for rebar in the active view. The rebar geometry is laid flat beside its line
' or arc host as red detail curves and labelled with segment lengths and a summary text. Hoops are
' also dimensioned along a shifted copy of the host. DrawingRebarLogo does the whole job in one
' pass and creates elements, so it needs an open transaction. Text goes through NewTextNote, which
' turns an angle into base and up vectors with MatrixRotationOnZ; that routine resets the shared
' matrix fields through Init on every call. The ByRef counter i carries state across calls, so
' later drawings can sit further from the host.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RevitLib

Public Class DragLogoClass

    ''' <summary>
    ''' 获取箍筋线
    ''' </summary>
    Private Function GetHoopLine(rebarEle As Element, doc As Document) As Line
        ' Collects bound lines, arcs and solid edges from the element's geometry in the active
        ' view. It then builds a 1 ft vertical segment (0.5 ft either side) at the corner made of
        ' the smallest X, Y and Z among the curve start points. Returns Nothing when no bound
        ' curve is found.
        Dim opt As New Options()
        opt.ComputeReferences = True '几何信息中包含引用
        opt.View = doc.ActiveView
        Dim allLines As New List(Of Curve)()

        Dim ge As GeometryElement = rebarEle.get_Geometry(opt)
        Dim solids As New List(Of Solid)()
        For Each obj As GeometryObject In ge
            If TypeOf obj Is Line Then
                Dim lineObj As Line = TryCast(obj, Line)
                If Not lineObj.IsBound Then
                    Continue For
                End If
                allLines.Add(lineObj)
            ElseIf TypeOf obj Is Arc Then
                Dim arcObj As Arc = TryCast(obj, Arc)
                If Not arcObj.IsBound Then
                    Continue For
                End If
                allLines.Add(arcObj)
            ElseIf TypeOf obj Is Solid Then
                Dim solidObj As Solid = TryCast(obj, Solid)
                For Each e As Edge In solidObj.Edges
                    If Not e.AsCurve.IsBound Then
                        Continue For
                    End If
                    allLines.Add(e.AsCurve())
                Next
            End If
        Next

        If allLines.Count = 0 Then
            Return Nothing
        End If
        Dim oneX As Double = 99999999
        Dim oneY As Double = 99999999
        Dim oneZ As Double = 99999999
        For Each crv As Curve In allLines
            For Each p As XYZ In New XYZ() {crv.GetEndPoint(0), crv.GetEndPoint(0)}
                oneX = Math.Min(oneX, p.X)
                oneY = Math.Min(oneY, p.Y)
                oneZ = Math.Min(oneZ, p.Z)
            Next
        Next
        Dim ln As Line = Line.CreateBound(New XYZ(oneX, oneY, oneZ) - New XYZ(0, 0, 0.5), New XYZ(oneX, oneY, oneZ) + New XYZ(0, 0, 0.5))
        Return ln
    End Function

    ''' <summary>
    ''' Draws only the first rebar id whose geometry yields bound curves. i sets the plan offset and
    ''' is advanced by one for non-hoop rebar, and again when rebarobj.typeIndex is 1, so callers
    ''' should pass the same variable on each call. Returns without drawing when the list is empty,
    ''' the host has no curve location, or the curve is neither a line nor an arc.
    ''' </summary>
    Public Shared Sub DrawingRebarLogo(doc As Document, hostId As ElementId, rebarIdList As List(Of ElementId), options As Options, textType As TextNoteType, isHoop As Boolean, ByRef i As Integer, _
        rebarobj As RebarInfoClass, DimensionTypeEle As DimensionType)
        If rebarIdList.Count = 0 Then
            Return
        End If
        ' 钢筋类型
        Dim rebarType As Element = doc.GetElement(doc.GetElement(rebarIdList(0)).GetTypeId())
        Dim detaleLineIdList As New List(Of ElementId)()
        Dim hostele As Element = doc.GetElement(hostId)
        ' Point-located or unlocated hosts give no reference line, so nothing is drawn for them;
        ' the LocationCurve cast below depends on this check.
        If hostele.Location Is Nothing OrElse TypeOf hostele.Location Is LocationPoint Then Exit Sub
        ' 获取设置主体构件位置线
        Dim obj As Curve = CType(hostele.Location, LocationCurve).Curve
        ' Every detail curve created below gets this red projection-line override.
        Dim lineStyleColor As New Autodesk.Revit.DB.Color(255, 0, 0)
        Dim otherOverride As New OverrideGraphicSettings()
        otherOverride.SetProjectionLineColor(lineStyleColor)
        Dim hostLine As Line = Nothing
        ' 获取起点终点坐标
        If TypeOf obj Is Line Then
            Dim p1 As XYZ = obj.GetEndPoint(0)
            Dim p2 As XYZ = obj.GetEndPoint(1)
            hostLine = Line.CreateBound(p1, p2)
        ElseIf TypeOf obj Is Arc Then
            ' An arc host is replaced by its chord, so all later projections and rotation axes use
            ' a straight line.
            Dim p1 As XYZ = obj.GetEndPoint(0)
            Dim p2 As XYZ = obj.GetEndPoint(1)
            hostLine = Line.CreateBound(p1, p2)
        End If
        If hostLine Is Nothing Then
            Return
        End If
        ' Unbounding lets Project return the foot of the perpendicular even for points beyond the
        ' host's ends, instead of clamping to an endpoint.
        hostLine.MakeUnbound()
        Dim getAllsh As New List(Of Curve)()
        ' 遍历选中的钢筋
        Dim o As Integer = 0
        Dim j As Integer = 1
        Dim ss As Integer = 0
        Dim allgs2 As New List(Of Curve)()
        Dim hoop As Curve = Nothing
        ' The Exit For at the bottom of this loop stops after the first rebar that produced
        ' curves. A rebar with no bound curves falls through to the next id via Continue For.
        For Each Id As ElementId In rebarIdList

            ' 所有钢筋线集合
            Dim allLines As New List(Of Curve)()
            ' 选中的钢筋对象
            Dim rebarEle As Rebar = CType(doc.GetElement(Id), Rebar)

            ' 获取边界框
            Dim rebarBund = rebarEle.get_BoundingBox(doc.ActiveView)

            ' 获取单根钢筋的所有线集合
            Dim oneallLines As New List(Of Curve)()
            Dim ge As GeometryElement = rebarEle.get_Geometry(options)
            Dim solids As New List(Of Solid)()
            For Each obj1 As GeometryObject In ge
                If TypeOf obj1 Is Line Then
                    Dim ln As Line = TryCast(obj1, Line)
                    If Not ln.IsBound Then
                        Continue For
                    End If
                    oneallLines.Add(ln)
                ElseIf TypeOf obj1 Is Arc Then
                    Dim ln As Arc = TryCast(obj1, Arc)
                    If Not ln.IsBound Then
                        Continue For
                    End If
                    oneallLines.Add(ln)
                ElseIf TypeOf obj1 Is Solid Then
                    Dim solidObj As Solid = TryCast(obj1, Solid)
                    For Each e As Edge In solidObj.Edges
                        If Not e.AsCurve.IsBound Then
                            Continue For
                        End If
                        oneallLines.Add(e.AsCurve())
                    Next
                End If
            Next
            If oneallLines.Count = 0 Then
                Continue For
            End If
            Dim allgs As New List(Of Curve)()
            Dim newCrvs As New List(Of Curve)(), sgTrans As Transform = Nothing
            If isHoop Then
                ' A hoop is reduced to one marker. The minimum X, Y and Z of its curve start
                ' points is projected onto the host line, and a vertical segment of plus or minus
                ' offsize is built there.
                Dim oneX As Double = 99999999
                Dim oneY As Double = 99999999
                Dim oneZ As Double = 99999999
                For Each l As Curve In oneallLines
                    For Each p As XYZ In New XYZ() {l.GetEndPoint(0), l.GetEndPoint(0)}
                        oneX = Math.Min(oneX, p.X)
                        oneY = Math.Min(oneY, p.Y)
                        oneZ = Math.Min(oneZ, p.Z)
                    Next

                Next
                Dim sg As Curve = Nothing
                Dim sh1 As IntersectionResult = hostLine.Project(New XYZ(oneX, oneY, oneZ))
                ' Half-height of the marker in feet: 0.5, or 0.2 when typeIndex is 1, giving 1 ft
                ' or 0.4 ft overall.
                Dim offsize As Double = 0.5
                If rebarobj.typeIndex = 1 Then
                    offsize = 0.2
                End If
                If sh1 IsNot Nothing Then
                    sg = Line.CreateBound(sh1.XYZPoint - New XYZ(0, 0, offsize), sh1.XYZPoint + New XYZ(0, 0, offsize))
                End If
                ' 创建旋转转换
                sgTrans = Transform.CreateRotation(hostLine.Direction.Normalize(), -Math.PI / 2.0)
                ' The rotation turns about the host direction through the model origin; -π/2 lays
                ' the vertical marker flat in plan.
                newCrvs.Add(sg.CreateTransformed(sgTrans))
            Else
                ' Each non-hoop curve is rotated by -π/2 about the host direction to lay the
                ' section into plan. The exception is an arc segment on an arc host, which is
                ' instead shifted one foot along the unit vector from the host centre to its
                ' midpoint.
                For Each l As Curve In oneallLines
                    ' 主体为直线时创建旋转为-pi/2的转换，主体为弧线时按钢筋线类型创建旋转或移动转换
                    If TypeOf obj Is Line Then
                        ' 创建旋转转换
                        sgTrans = Transform.CreateRotation(hostLine.Direction.Normalize(), -Math.PI / 2.0)
                    ElseIf TypeOf obj Is Arc Then
                        If TypeOf l Is Line Then
                            ' 创建旋转转换
                            sgTrans = Transform.CreateRotation(hostLine.Direction.Normalize(), -Math.PI / 2.0)
                        ElseIf TypeOf l Is Arc Then
                            Dim a1 As XYZ = obj.Evaluate(0.5, True)
                            Dim a2 As XYZ = CType(obj, Arc).Center
                            Dim aa As XYZ = a1.Subtract(a2).Normalize()
                            ' 创建移动转换
                            sgTrans = Transform.CreateTranslation(aa)
                        End If
                    End If
                    newCrvs.Add(l.CreateTransformed(sgTrans))
                Next
            End If
            Dim ofsetNı1S As Double = 0
            Dim ofsetNı2S As Double = 0
            Dim liT As XYZ = Nothing
            Dim offsetY As Double = 99999
            Dim offsetX As Double = 99999
            Dim offsetZ As Double = 99999
            For Each l As Curve In newCrvs
                For Each p As XYZ In New XYZ() {l.GetEndPoint(0), l.GetEndPoint(1)}
                    If offsetY < p.X Then
                        offsetY = p.X
                    End If
                    If offsetX < p.Y Then
                        offsetX = p.Y
                    End If
                    If offsetZ < p.Z Then
                        offsetZ = p.Z
                    End If
                Next
            Next
            liT = New XYZ(offsetY, offsetX, offsetZ)
            ' The reference point is the centre of the first curve when that curve is an arc,
            ' otherwise its start point. Its distance to the host, measured in plan with Z set to
            ' zero, drives both offsets.
            If TypeOf newCrvs(0) Is Arc Then
                liT = CType(newCrvs(0), Arc).Center
            Else
                liT = newCrvs(0).GetEndPoint(0)
            End If
            Dim aT1 As XYZ = hostLine.Project(liT).XYZPoint
            aT1 = New XYZ(aT1.X, aT1.Y, 0)
            Dim aT2 As XYZ = New XYZ(liT.X, liT.Y, 0)
            ' Each offset is that plan distance minus a gap, so moving a curve by minus the offset
            ' along its point-to-host direction leaves it the gap away from the host. Example: a
            ' distance of 3 ft with i = 0 gives 3 - 400/304.8 ≈ 1.688, leaving the copy about
            ' 1.312 ft (400 mm) out; with i = 1 it sits 800 mm out.
            ofsetNı1S = Line.CreateBound(aT1, aT2).Length - (400 * (i + 1)) / 304.8
            ' The second offset uses a fixed gap that does not grow with i; it places the copies
            ' added to allLines and allgs2.
            ofsetNı2S = Line.CreateBound(aT1, aT2).Length - 0.6561679790026247
            For Each crv As Curve In newCrvs
                Dim gs As Curve = Nothing
                If TypeOf crv Is Line Then
                    Dim p1 As XYZ = crv.GetEndPoint(0)
                    Dim p2 As XYZ = crv.GetEndPoint(1)
                    ' Segments that are vertical in plan (same X and Y) are skipped, since they
                    ' would collapse to a point in the flat drawing.
                    If p1.X = p2.X AndAlso p1.Y = p2.Y Then
                        Continue For
                    End If
                    ' 线投影
                    Dim sh1 As IntersectionResult = hostLine.Project(p1)

                    Dim p5 As XYZ = sh1.XYZPoint
                    Dim z3 As XYZ = (p1.Subtract(p5).Normalize()) * (-ofsetNı2S)
                    ' 创建移动转换
                    Dim trans As Transform = Transform.CreateTranslation(z3)

                    Dim z2 As XYZ = (p1.Subtract(p5).Normalize()) * (-ofsetNı1S)
                    ' 创建移动转换
                    Dim z4 As Transform = Transform.CreateTranslation(z2)
                    ' On an arc host the i-based offset is replaced, and the curve is simply moved
                    ' one foot outward, from the arc centre towards its midpoint.
                    If TypeOf obj Is Arc Then
                        Dim z6 As XYZ = obj.Evaluate(0.5, True)
                        Dim z7 = CType(obj, Arc).Center
                        Dim z9 As XYZ = z6.Subtract(z7).Normalize()
                        z4 = Transform.CreateTranslation(z9)
                    End If
                    gs = Line.CreateBound(p1, p2)
                    allLines.Add(gs.CreateTransformed(trans))
                    If o = 0 Then
                        allgs2.Add(gs.CreateTransformed(trans))
                    End If
                    gs = gs.CreateTransformed(z4)
                    ' ss lets only the first drawn line of a hoop define the hoop curve. The host
                    ' curve is moved from p2's projection towards p1, by the p1 distance plus a
                    ' third of the segment length.
                    If isHoop AndAlso ss = 0 Then
                        ss = 1
                        p1 = gs.GetEndPoint(0)
                        p2 = gs.GetEndPoint(1)
                        sh1 = obj.Project(p2)
                        p5 = sh1.XYZPoint
                        Dim of5 As Double = Line.CreateBound(p1, p5).Length + gs.Length / 3
                        z2 = (p1.Subtract(p5).Normalize()) * of5
                        z4 = Transform.CreateTranslation(z2)
                        hoop = obj.CreateTransformed(z4)
                    End If
                ElseIf TypeOf crv Is Arc Then
                    Dim c1 As Arc = CType(crv, Arc)
                    Dim p1 As XYZ = c1.GetEndPoint(0)
                    Dim p2 As XYZ = c1.GetEndPoint(1)
                    Dim pm As XYZ = c1.Evaluate(0.5, True)
                    Dim sh1 As IntersectionResult = hostLine.Project(p1)
                    Dim p5 As XYZ = sh1.XYZPoint
                    ' Only the projected point is flattened to Z = 0 here, so the direction and
                    ' length below still include the arc's height.
                    p5 = New XYZ(p5.X, p5.Y, 0)
                    Dim lengthp As Double = Line.CreateBound(p1, p5).Length
                    Dim z3 As XYZ = p1.Subtract(p5).Normalize() * (-ofsetNı2S)
                    ' 创建移动转换
                    Dim trans As Transform = Transform.CreateTranslation(z3)

                    Dim z2 As XYZ = p1.Subtract(p5).Normalize() * (-ofsetNı1S)
                    ' 创建移动转换
                    Dim z4 As Transform = Transform.CreateTranslation(z2)
                    If TypeOf obj Is Arc Then
                        Dim z6 As XYZ = obj.Evaluate(0.5, True)
                        Dim z7 = CType(obj, Arc).Center
                        Dim z9 As XYZ = z6.Subtract(z7).Normalize()
                        z4 = Transform.CreateTranslation(z9)
                    End If
                    ' Rebuilding from the start, end and midpoint gives a bound arc with the same
                    ' shape as the transformed one.
                    gs = Arc.Create(p1, p2, pm)
                    allLines.Add(gs.CreateTransformed(trans))
                    If o = 0 Then
                        allgs2.Add(gs.CreateTransformed(trans))
                    End If
                    gs = gs.CreateTransformed(z4)
                End If
                allgs.Add(gs)
            Next
            ' Hoop calls leave i unchanged here, so successive hoops share the same offset step.
            If isHoop = False Then
                i = i + 1
            End If
            getAllsh.AddRange(allgs)
            Exit For
        Next
        If rebarobj.typeIndex = 1 Then
            i = i + 1
        End If
        Dim zdsh As Curve = Nothing
        ' Finds the longest curve in getAllsh. Its length becomes the second label line, and its
        ' midpoint anchors the summary text.
        Dim lens As Double = -100
        Dim indexmm As Integer = 0
        For index As Integer = 0 To getAllsh.Count - 1
            Dim x1 As Curve = getAllsh(index)
            Dim x2 As Double = x1.Length
            If x2 > lens Then
                indexmm = index
                zdsh = x1
                lens = x2
            End If

        Next
        ' Every other straight segment gets its own length label in millimetres at its midpoint,
        ' rotated by π; hoops skip this loop. Example: a 2.5 ft segment prints 762.
        For ix As Integer = 0 To getAllsh.Count - 1
            If indexmm = ix Then
                Continue For
            End If
            If isHoop Then
                Exit For
            End If
            If TypeOf getAllsh(ix) Is Line Then
                ' 获取中点坐标
                Dim liT1 As XYZ = getAllsh(ix).Evaluate(0.5, True)
                Dim hsh1 As String = Math.Round(getAllsh(ix).Length * 304.8, 3, MidpointRounding.AwayFromZero).ToString()
                ' The width argument grows by 0.007 per character of the label.
                NewTextNote(doc, doc.ActiveView, textType, liT1, Math.PI, hsh1.Length * 0.007, CType(128, TextAlignFlags), hsh1)
            End If
        Next
        ' 钢筋尺寸标注字符串
        Dim hsh2 As String = CStr(rebarobj.gs) & "-" & rebarType.Name
        ' The summary reads rebarobj.gs, the type name and the total length. The length parameter
        ' is found by its definition name and its "mm" suffix is stripped; the length part is left
        ' out when no parameter has that name.
        For Each p As Parameter In doc.GetElement(rebarIdList(0)).Parameters
            If p.Definition.Name = "总钢筋长度" Then
                hsh2 += "-" & p.AsValueString().ToString().Replace("mm", "")
                Exit For
            End If
        Next
        If isHoop = False Then
            ' Non-hoop labels add a second line with the longest segment in mm, rounded to three
            ' decimals away from zero.
            hsh2 += vbLf & Math.Round(lens * 304.8, 3, MidpointRounding.AwayFromZero).ToString()
        End If
        Dim liT3 As XYZ
        If zdsh IsNot Nothing Then
            liT3 = zdsh.Evaluate(0.5, True)
            ' Hoop text sits at the hoop curve midpoint, pulled 0.5 ft away from the host's start
            ' point.
            If isHoop Then
                liT3 = CType(hoop, Curve).Evaluate(0.5, True)
                liT3 += (obj.GetEndPoint(0) - liT3).Normalize() * (-0.5)
            End If
            NewTextNote(doc, doc.ActiveView, textType, liT3, Math.PI, hsh2.Length * 0.007, CType(128, TextAlignFlags), hsh2)
        End If


        Dim dimensionArray As New ReferenceArray()

        For iq As Integer = 0 To getAllsh.Count - 1
            Dim oldcrv As Curve = getAllsh(iq)
            ' For hoops, straight segments that are nearly axis-aligned are snapped. If the X
            ' values differ by under 0.07 ft, both ends take the mean X (for example 1.00 and 1.04
            ' become 1.02); Y is handled the same way.
            If Not (TypeOf oldcrv Is Line) OrElse Not isHoop Then
            Else
                ' 获取起点终点坐标
                Dim p1 As XYZ = oldcrv.GetEndPoint(0)
                Dim p2 As XYZ = oldcrv.GetEndPoint(1)
                If Math.Abs(p1.X - p2.X) < 0.07 Then
                    Dim xx1 As Double = ((p1.X + p2.X) / 2)
                    p1 = New XYZ(xx1, p1.Y, p1.Z)
                    p2 = New XYZ(xx1, p2.Y, p2.Z)
                ElseIf Math.Abs(p1.Y - p2.Y) < 0.07 Then
                    Dim xx1 As Double = ((p1.Y + p2.Y) / 2)
                    p1 = New XYZ(p1.X, xx1, p1.Z)
                    p2 = New XYZ(p2.X, xx1, p2.Z)
                End If
                oldcrv = Line.CreateBound(p1, p2)
            End If
            If hoop IsNot Nothing Then
                Dim z2 As New IntersectionResultArray()
                oldcrv.Intersect(hoop, z2)
            End If
            ' Each curve becomes a red detail curve, and its reference is collected for the hoop
            ' dimension.
            Dim detailCurve As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, oldcrv)
            doc.ActiveView.SetElementOverrides(detailCurve.Id, otherOverride)
            dimensionArray.Append(detailCurve.GeometryCurve.Reference)
        Next
        ' 钢筋尺寸标注
        If isHoop Then
            ' The dimension runs along the shifted host copy built from the first hoop line.
            Dim dimLine As Line = TryCast(hoop, Line)
            If dimLine Is Nothing Then
                ' An arc host is dimensioned along the chord of the shifted curve.
                dimLine = Line.CreateBound(hoop.GetEndPoint(0), hoop.GetEndPoint(1))
            End If
            Dim dimensionObj As Dimension = doc.Create.NewDimension(doc.ActiveView, dimLine, dimensionArray, DimensionTypeEle)
            Dim dimensionEle1_type As Element = doc.GetElement(dimensionObj.GetTypeId())
        End If

    End Sub

    ''' <summary>
    ''' 创建文本
    ''' </summary>
    ''' <param name="doc">文档</param>
    ''' <param name="view">当前视图</param>
    ''' <param name="textT">文本类型</param>
    ''' <param name="origin">定位点</param>
    ''' <param name="angle">文本旋转的角度</param>
    ''' <param name="length">文本的宽度</param>
    ''' <param name="textAlign">文本的对齐方式</param>
    ''' <param name="strText">文本的内容</param>
    Public Shared Function NewTextNote(ByVal doc As Document, ByVal view As View, ByVal textT As TextNoteType, ByVal origin As XYZ, ByVal angle As Double, ByVal length As Double, _
        ByVal textAlign As TextAlignFlags, ByVal strText As String) As TextNote
        ' Rotating the X and Y basis vectors about Z by the angle gives the note's base and up
        ' directions; with π they become (-1,0,0) and (0,-1,0).
        Dim base1 As XYZ = XYZ.BasisX
        Dim up As XYZ = XYZ.BasisY

        base1 = MatrixRotationOnZ(base1, angle)
        up = MatrixRotationOnZ(up, angle)

        Dim textNote As TextNote = Nothing

        ' Creation failures are swallowed and Nothing is returned; the callers in this class
        ' ignore the result.
        Try
            textNote = NewTextNote(doc, view, textT, origin, base1, up, length, textAlign, strText)
        Catch ex As Exception
        End Try
        Return textNote
    End Function

    Public Shared Function NewTextNote(ByVal doc As Document, ByVal view As View, ByVal textT As TextNoteType, ByVal origin As XYZ, ByVal base As XYZ, ByVal up As XYZ, _
        ByVal length As Double, ByVal textAlign As TextAlignFlags, ByVal strText As String) As TextNote
        Return RevitVersionClass.NewTextNote(doc, view, textT, origin, base, up, length, _
           textAlign, strText)
    End Function


    ''' <summary>
    ''' Shared 4×3 matrix whose implied last column is 0,0,0,1; being shared, it is rewritten by
    ''' every MatrixRotationOnZ call.
    ''' </summary>
    Private Shared _11, _12, _13 As Double
    Private Shared _21, _22, _23 As Double
    Private Shared _31, _32, _33 As Double
    Private Shared _41, _42, _43 As Double

    ''' <summary>
    ''' 初始化
    ''' </summary>
    Public Shared Sub Init()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '  _11  _12  _13   0
        '  _21  _22  _23   0
        '  _31  _32  _33   0
        '  _41  _42  _43   1
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' 初始化成单位矩阵

        _11 = 1 : _12 = 0 : _13 = 0
        _21 = 0 : _22 = 1 : _23 = 0
        _31 = 0 : _32 = 0 : _33 = 1

        _41 = 0 : _42 = 0 : _43 = 0
    End Sub



    ''' <summary>
    ''' 矩阵相乘(v*Matrix4f)
    ''' </summary>
    Public Shared Function MatrixRotationOnZ(v As XYZ, Angle As Double) As XYZ

        Dim v2 As XYZ = Nothing
        ' Init resets the matrix to identity, so only the Z-rotation entries below differ from it.
        ' v is multiplied as a row vector by the upper 3×3 block, so the fourth row has no effect.
        ' Example: v = (1,0,0) with Angle = π/2 gives (0,1,0).
        Init()

        _11 = Math.Cos(Angle)
        _12 = Math.Sin(Angle)

        _21 = -Math.Sin(Angle)
        _22 = Math.Cos(Angle)
        Dim zz1 As Double = v.X * _11 + v.Y * _21 + v.Z * _31
        Dim ff1 As Double = v.X * _12 + v.Y * _22 + v.Z * _32
        Dim qq1 As Double = v.X * _13 + v.Y * _23 + v.Z * _33
        v2 = New XYZ(zz1, ff1, qq1)

        Return v2
    End Function
End Class
