' Computes where automatic ring and lintel beams go along a wall and checks where they would clash
' with framing already in the model. BeamQLRuleData holds one placement rule. The GetListOfQL1,
' GetListOfQL2 and GetListOfQL3 methods each pick a beam bottom elevation and lift the wall's
' location curve to it through GetQLLocation. GetQLLocation then runs CutCurve once per dCurves
' entry, so the path can step up over those curves. QLRepetitiveArrangement and
' CalculateNetHeightOfWall compare candidate beams with existing beams using the same
' parallel-or-overlap test, and IsCross gives the height the two share. Shared state is limited to
' FuncIxreVik.PubModule.doc, AutoQLForm.m_BeamRuleList and the beam type name list.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports RevitGeometryLib
Imports GraphicsMathLib
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports FuncIxreVik
Imports ColumnMjMake
''' <summary>
''' 强梁自动布置的规则数据类
''' </summary>
Public Class BeamQLRuleData
    Public bCheck As Boolean = False 'true:此条规则被选中
    '规则数据

    '1、墙宽
    Public WallWidthMin As Integer = 0
    ''' <summary>
    ''' Wall width range that a wall must fall within for this rule to apply, defaulting to 0–100.
    ''' </summary>
    Public WallWidthMax As Integer = 100

    '2、截面尺寸（		-1 代表不限）
    Public B As Integer = -1
    Public H As Integer = -1

    '3、主筋
    '1）墙高
    Public WallHight As Integer = 4000
    '2)梁底标高（没用-0.05）
    Public BottomH As Integer = -55555

    '梁配筋参数
    '新的
    Public DTL As Integer = 0  '墙顶伸入楼板或圈梁的长度
    Public FS As String = ""
    Public FSIndex As Integer = 0

    '3、族类型，反查族
    Public BeamFamily As Family
    ''' <summary>
    ''' Reinforcement settings are stored as free text with preset defaults; this class only holds
    ''' them and does not parse them.
    ''' </summary>
    Public pjType As String = "矩形配筋"
    Public gjUp As String = "2C20"
    Public gjDown As String = "2C22"
    Public fbGj As String = "A10@100"
    Public guJ As String = "A8@100"
    Public gjType As String = "2"
    Public gzyj As String = ""
    Public lj As String = ""
End Class

''' <summary>
''' Shared helpers for ring and lintel beam placement: building check results, computing beam
''' elevations and paths, and detecting clashes with existing framing.
''' </summary>
Public Class ColumnAppCommon
    ''' <summary>
    ''' Existing beams whose "构件类型" value matches one of these names count as a clash in
    ''' QLRepetitiveArrangement; beams of any other type are ignored.
    ''' </summary>
    Public Shared QLbeamClassNames() As String = {"框架梁", "次梁", "连梁", "圈梁", "过梁"}
    ''' <summary>
    ''' Packs the given ids and messages into a new CheckResult with no further logic; RepeatElemID
    ''' and RoomID are passed through as given, even when empty.
    ''' </summary>
    Public Shared Function AddResult(ByVal id As String, ByVal RepeatElemID As String, ByVal RoomID As String, ByVal FunctionName As String, ByVal FailReason As String, ByVal ProcessingMode As String) As CheckResult
        Dim cr As New CheckResult
        cr.FunctionName = FunctionName
        cr.FailReason = FailReason
        cr.ElemID = id
        cr.RepeatElemID = RepeatElemID
        cr.RoomID = RoomID
        cr.ProcessingMode = ProcessingMode
        Return cr
    End Function
    ''' <summary>
    ''' 显示错漏窗口
    ''' </summary>
    ''' <param name="resultList">错漏信息集合</param>
    Public Shared Sub ShowMisForm(ByVal resultList As List(Of CheckResult), ByVal app As Autodesk.Revit.UI.UIApplication)
        ' An empty list opens no window, so callers can pass their result list without checking it
        ' first.
        If resultList.Count = 0 Then
            Return
        End If
        Dim msForm As New MisplacementForm
        msForm.InitTreeView(app.ActiveUIDocument, resultList)
        ' The form is owned by the Revit main window and shown modeless.
        msForm.Show(New PeltaTia.WindowsHandler())
    End Sub
    ''' <summary>
    ''' 设置构件计算信息
    ''' </summary>
    ''' <param name="gjdy">构件字典</param>
    Public Shared Sub SetQLGJ(ByVal gjdy As List(Of String))
        ' Each entry must be two integers joined by "_". For example, "3_1" gives i=3 and j=1, and
        ' j indexes AutoQLForm.m_BeamRuleList. A non-numeric part makes CInt throw, and an entry
        ' with no "_" fails on sid(1).
        For Each strr As String In gjdy
            Dim sid() As String = Split(strr, "_")
            Dim i As Integer = CInt(sid(0))
            Dim j As Integer = CInt(sid(1))
            Dim rd As BeamQLRuleData = AutoQLForm.m_BeamRuleList(j)
        Next
    End Sub
    ''' <summary>
    ''' 获取圈梁的底标高,获取a高度
    ''' </summary>
    ''' <param name="wLocation">墙的originLine</param>
    ''' <param name="r">规则</param>
    ''' <param name="wallH">墙高</param>
    ''' <param name="BottomH">梁的尾标高</param>
    ''' <param name="qlZ">梁的底高度值</param>
    ''' <param name="level_down">圈梁底边界标高</param>
    ''' <param name="level_downOffset">圈梁底边界标高偏移</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetListOfQL1(ByVal wLocation As Autodesk.Revit.DB.Curve, ByVal r As BeamQLRuleData, ByRef wallH As Double, ByRef BottomH As Double, ByRef qlZ As Double, _
                                        ByVal level_down As Autodesk.Revit.DB.Level, ByVal level_downOffset As Double, _
                                        ByVal dCurves As List(Of Autodesk.Revit.DB.Curve), ByVal ZMaxs As List(Of Double), ByVal H As Double) As List(Of Autodesk.Revit.DB.Curve)
        ' Converts the rule's millimetre length to Revit's internal feet by dividing by 304.8.
        Dim DTL As Double = r.DTL / 304.8

        ' Any negative BottomH, such as the -55555 rule default, places the beam at mid-height of
        ' the wall. For example, wallH=10 puts the beam bottom 5 above the lower level plus its
        ' offset.
        If BottomH < 0 Then
            qlZ = level_down.ProjectElevation + level_downOffset + wallH / 2
        Else
            qlZ = level_down.ProjectElevation + level_downOffset + BottomH
        End If
        ' Subtracts the level and offset again, so the lift is exactly wallH/2 or BottomH relative
        ' to the wall location curve's own elevation.
        Dim z As Double = qlZ - level_down.ProjectElevation - level_downOffset
        Dim vector As New XYZ(0, 0, z)
        Dim transf As Transform = Transform.CreateTranslation(vector)

        Return GetQLLocation(wLocation, dCurves, ZMaxs, transf, H)
    End Function

    ''' <summary>
    ''' 获取过梁的底标高，获取a高度
    ''' </summary>
    ''' <param name="wLocation"></param>
    ''' <param name="r"></param>
    ''' <param name="wallH"></param>
    ''' <param name="BottomH"></param>
    ''' <param name="qlZ"></param>
    ''' <param name="level_down"></param>
    ''' <param name="level_downOffset"></param>
    ''' <param name="zMaxs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetListOfQL2(ByVal wLocation As Autodesk.Revit.DB.Curve, ByVal r As BeamQLRuleData, ByRef wallH As Double, ByRef BottomH As Double, ByRef qlZ As Double, _
                                        ByVal level_down As Autodesk.Revit.DB.Level, ByVal level_downOffset As Double, _
                                        ByVal dCurves As List(Of Autodesk.Revit.DB.Curve), ByVal ZMaxs As List(Of Double), ByVal H As Double) As List(Of Autodesk.Revit.DB.Curve)
        ' With no heights in ZMaxs, the beam falls back to wall mid-height. Otherwise it sits H
        ' above the highest entry: for example, ZMaxs {7.2, 8.0} with H=0.5 gives qlZ=8.5.
        If ZMaxs IsNot Nothing AndAlso ZMaxs.Count = 0 Then
            qlZ = level_down.ProjectElevation + level_downOffset + wallH / 2
        Else
            Dim qlAbsoluteH As Double = ZMaxs.Max
            qlZ = qlAbsoluteH + H
        End If
        ' Unlike GetListOfQL1, only the level elevation is subtracted here, not level_downOffset,
        ' so the lift is measured from the level itself.
        Dim z As Double = qlZ - level_down.ProjectElevation
        Dim vector As New XYZ(0, 0, z)
        Dim transf As Transform = Transform.CreateTranslation(vector)

        Return GetQLLocation(wLocation, dCurves, ZMaxs, transf, H)
    End Function
    ''' <summary>
    ''' 计算墙体过梁和矮梁的平均数量
    ''' </summary>
    ''' <param name="wallH"></param>
    ''' <param name="BottomH"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CalculateNumberOfBeams(ByVal wallH As Double, ByVal BottomH As Double) As Integer
        ' Truncates the wall-height-to-spacing ratio, then drops one when the ratio is a whole
        ' number within 0.0001. For example, 10/3 gives 3, but 9/3 gives 2, so no beam lands
        ' exactly on the wall top. A zero BottomH yields infinity, and CInt then throws an
        ' overflow.
        Dim n As Integer = CInt(Fix(wallH / BottomH))
        If Math.Abs(wallH / BottomH - n) < 0.0001 Then
            n -= 1
        End If
        Return n
    End Function
    ''' <summary>
    ''' 矮梁的底高度和location
    ''' </summary>
    ''' <param name="wLocation"></param>
    ''' <param name="i"></param>
    ''' <param name="n"></param>
    ''' <param name="BottomH"></param>
    ''' <param name="qlZ_"></param>
    ''' <param name="level_down"></param>
    ''' <param name="level_downOffset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetListOfQL3(ByVal wLocation As Autodesk.Revit.DB.Curve, ByVal i As Integer, ByVal n As Integer, ByRef BottomH As Double, ByRef qlZ_ As Double, _
                                        ByVal level_down As Autodesk.Revit.DB.Level, ByVal level_downOffset As Double, ByVal level_up As Autodesk.Revit.DB.Level, ByVal level_upOffset As Double, _
                                        ByVal dCurves As List(Of Autodesk.Revit.DB.Curve), ByVal ZMaxs As List(Of Double), ByVal H As Double) As List(Of Autodesk.Revit.DB.Curve)
        ' Beam i sits BottomH*(i+1) above the lower boundary. For example, with a boundary at 0
        ' and spacing 3, i=0 gives 3 and i=1 gives 6, while i=n is pinned to the upper boundary
        ' elevation instead.
        Dim z_down As Double = level_down.ProjectElevation + level_downOffset + BottomH
        qlZ_ = z_down + BottomH * i
        If i = n Then
            qlZ_ = level_up.ProjectElevation + level_upOffset
        End If
        Dim z As Double = qlZ_ - level_down.ProjectElevation
        Dim vector As New XYZ(0, 0, z)
        Dim transf As Transform = Transform.CreateTranslation(vector)
    
        Return GetQLLocation(wLocation, dCurves, ZMaxs, transf, H)
    End Function

    '获取圈梁的new location
    Public Shared Function GetQLLocation(ByVal wLocation As Autodesk.Revit.DB.Curve, ByVal dCurves As List(Of Autodesk.Revit.DB.Curve), ByVal ZMaxs As List(Of Double), ByVal transf As Transform, ByVal H As Double) As List(Of Autodesk.Revit.DB.Curve)
        ' The lifted wall curve is always the first entry. dCurves then splits it into pieces, and
        ' ZMaxs must hold one height per dCurves entry at the same index.
        Dim clist As New List(Of Autodesk.Revit.DB.Curve)
        wLocation = wLocation.CreateTransformed(transf)
        clist.Add(wLocation)

        ' Without any curves to step over, the result is just the single lifted wall curve.
        If dCurves Is Nothing OrElse dCurves.Count = 0 Then
            Return clist
        End If
        For ii As Integer = 0 To dCurves.Count - 1
            Dim dFDCurve As Autodesk.Revit.DB.Curve = dCurves(ii)
            Dim dZMax As Double = ZMaxs(ii)
            ' The raised copy's start point ends up at dZMax+H-0.0001. For example, a start Z of
            ' 3.0, a dZMax of 6.0 and H=0.5 give newZ=3.4999, which puts that end at 6.4999.
            Dim newZ As Double = dZMax - dFDCurve.GetEndPoint(0).Z + (H - 0.0001)
            Dim ErupsVector As New XYZ(0, 0, newZ)
            Dim ErupsMt As Transform = Transform.CreateTranslation(ErupsVector)
            Dim newdFDCurve As Autodesk.Revit.DB.Curve = dFDCurve.CreateTransformed(ErupsMt)

            '打断。
            Dim Ds As Line = GeometryClass.CreateLine(dFDCurve.GetEndPoint(0) + New XYZ(0, 0, 0.0001), newdFDCurve.GetEndPoint(0))
            Dim De As Line = GeometryClass.CreateLine(dFDCurve.GetEndPoint(1) + New XYZ(0, 0, 0.0001), newdFDCurve.GetEndPoint(1))

            CutCurve(Ds, De, clist)
        Next

        Return clist
    End Function
    'curve与dd曲线相关的部分打断，赋值给curves
    Public Shared Sub CutCurve(ByVal line1 As Autodesk.Revit.DB.Line, ByVal line2 As Autodesk.Revit.DB.Line, ByRef curves As List(Of Autodesk.Revit.DB.Curve))
        ' For each curve, CutCurve replaces the first one the two vertical lines touch and then
        ' returns, so a single call changes at most one curve in the list. The code treats a
        ' non-null result array from Intersect as a hit.
        For Each curve As Autodesk.Revit.DB.Curve In curves

            Dim ret1 As IntersectionResultArray = Nothing
            Dim ret2 As IntersectionResultArray = Nothing
            curve.Intersect(line1, ret1)
            curve.Intersect(line2, ret2)

            ' When both lines cross the curve, it becomes three parts: the piece before the first
            ' hit, a bridge joining the tops of the two vertical lines, and the piece after the
            ' second hit.
            If ret1 IsNot Nothing AndAlso ret2 IsNot Nothing Then
                curves.Remove(curve)
                If curve.GetType() Is GetType(Line) Then
                    Dim cL As Line = GeometryClass.CreateLine(curve.GetEndPoint(0), ret1(0).XYZPoint)
                    Dim cline As Line = GeometryClass.CreateLine(line1.GetEndPoint(1), line2.GetEndPoint(1))
                    Dim cR As Line = GeometryClass.CreateLine(ret2(0).XYZPoint, curve.GetEndPoint(1))
                    curves.Add(cL)
                    curves.Add(cline)
                    curves.Add(cR)
                    Return
                ElseIf curve.GetType() Is GetType(Arc) Then
                    Dim arcCurve As Arc = TryCast(curve, Arc)
                    Dim oldstartParam As Double = arcCurve.GetEndParameter(0)
                    Dim oldAngleEndParam As Double = arcCurve.GetEndParameter(1)
                    Dim startParam As Double = 0
                    Dim angleEndParam As Double = 0
                    ' Measures the angle from the arc start to the first hit. When the turn's
                    ' direction disagrees with the arc's plane normal, the complement to 2π is
                    ' used, so the angle always runs in the arc's own sense before being added to
                    ' the start parameter.
                    Dim normal As XYZ = arcCurve.GetEndPoint(0) - arcCurve.Center
                    Dim pointXDec As XYZ = ret1(0).XYZPoint - arcCurve.Center
                    Dim angle As Double = normal.AngleTo(pointXDec)
                    If normal.CrossProduct(pointXDec).AngleTo(arcCurve.XDirection.CrossProduct(arcCurve.YDirection)) > 0.1 Then
                        angle = Math.PI * 2 - angle
                    End If
                    startParam = oldstartParam + angle

                    ' Measures the angle from the second hit to the arc end in the same way and
                    ' takes it off the end parameter, giving the parameter where the right-hand
                    ' piece begins.
                    normal = ret2(0).XYZPoint - arcCurve.Center
                    pointXDec = arcCurve.GetEndPoint(1) - arcCurve.Center
                    Dim angleEnd As Double = normal.AngleTo(pointXDec)
                    If normal.CrossProduct(pointXDec).AngleTo(arcCurve.XDirection.CrossProduct(arcCurve.YDirection)) > 0.1 Then
                        angleEnd = Math.PI * 2 - angleEnd
                    End If
                    angleEndParam = oldAngleEndParam - angleEnd

                    ' The middle arc keeps the centre's plan position but is moved to the height
                    ' of the vertical lines' tops, forming the raised span.
                    Dim newXYZPoint As XYZ = New XYZ(arcCurve.Center.X, arcCurve.Center.Y, line1.GetEndPoint(1).Z)
                    Dim l3 As Arc
                    Dim l2 As Arc
                    Dim l1 As Arc
                    ' If the two hit parameters come out in reverse order, the pieces are built
                    ' with the bounds swapped so that every Arc.Create call gets an increasing
                    ' parameter range.
                    If startParam > angleEndParam Then
                        l3 = Arc.Create(arcCurve.Center, arcCurve.Radius, oldstartParam, angleEndParam, arcCurve.XDirection, arcCurve.YDirection)
                        l2 = Arc.Create(newXYZPoint, arcCurve.Radius, angleEndParam, startParam, arcCurve.XDirection, arcCurve.YDirection)
                        l1 = Arc.Create(arcCurve.Center, arcCurve.Radius, startParam, oldAngleEndParam, arcCurve.XDirection, arcCurve.YDirection)
                    Else
                        l3 = Arc.Create(arcCurve.Center, arcCurve.Radius, oldstartParam, oldstartParam + angle, arcCurve.XDirection, arcCurve.YDirection)
                        l2 = Arc.Create(newXYZPoint, arcCurve.Radius, startParam, angleEndParam, arcCurve.XDirection, arcCurve.YDirection)
                        l1 = Arc.Create(arcCurve.Center, arcCurve.Radius, oldAngleEndParam - angleEnd, oldAngleEndParam, arcCurve.XDirection, arcCurve.YDirection)
                    End If
                    curves.Add(l3)
                    curves.Add(l2)
                    curves.Add(l1)
                    Return
                End If
            ElseIf Math.Abs(curve.Length - GeometryClass.CreateLine(line1.GetEndPoint(1), line2.GetEndPoint(1)).Length) < 0.00263 Then
                If Math.Abs(curve.GetEndPoint(0).X - line1.GetEndPoint(0).X) < 0.001 AndAlso Math.Abs(curve.GetEndPoint(0).Y - line1.GetEndPoint(0).Y) < 0.001 AndAlso Math.Abs(curve.GetEndPoint(1).X - line2.GetEndPoint(0).X) < 0.001 AndAlso Math.Abs(curve.GetEndPoint(1).Y - line2.GetEndPoint(0).Y) < 0.001 Then
                    'remove curve
                    curves.Remove(curve)
                    curves.Add(GeometryClass.CreateLine(line1.GetEndPoint(1), line2.GetEndPoint(1)))
                    Return
                ElseIf Math.Abs(curve.GetEndPoint(1).X - line1.GetEndPoint(0).X) < 0.001 AndAlso Math.Abs(curve.GetEndPoint(1).Y - line1.GetEndPoint(0).Y) < 0.001 AndAlso Math.Abs(curve.GetEndPoint(0).X - line2.GetEndPoint(0).X) < 0.001 AndAlso Math.Abs(curve.GetEndPoint(0).Y - line2.GetEndPoint(0).Y) < 0.001 Then
                    'remove curve
                    curves.Remove(curve)
                    curves.Add(GeometryClass.CreateLine(line1.GetEndPoint(1), line2.GetEndPoint(1)))
                    Return
                End If
            ElseIf (ret1 IsNot Nothing OrElse ret2 IsNot Nothing) Then
                If curve.GetType() Is GetType(Line) Then
                    curves.Remove(curve)
                    If ret1 IsNot Nothing Then
                        Dim cL As Line = GeometryClass.CreateLine(curve.GetEndPoint(0), ret1(0).XYZPoint)
                        curves.Add(cL)
                    End If
                    Dim cline As Line = GeometryClass.CreateLine(line1.GetEndPoint(1), line2.GetEndPoint(1))
                    curves.Add(cline)
                    If ret2 IsNot Nothing Then
                        Dim cR As Line = GeometryClass.CreateLine(ret2(0).XYZPoint, curve.GetEndPoint(1))
                        curves.Add(cR)
                    End If
                    Return
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 判断两梁是否相交
    ''' </summary>
    ''' <param name="upheight1"></param>
    ''' <param name="downHeight1"></param>
    ''' <param name="upheight2"></param>
    ''' <param name="downHeight2"></param>
    ''' <param name="CrossHeight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsCross(ByVal upheight1 As Double, ByVal downHeight1 As Double, ByVal upheight2 As Double, ByVal downHeight2 As Double, ByRef CrossHeight As Double) As Boolean
        ' Treats each beam as the vertical range from its bottom to its top and reports how much
        ' of that range the two share. For example, tops 10 and 9.5 with bottoms 9 and 8 give
        ' 9.5-9=0.5. Equal tops always count as crossing.
        CrossHeight = 0

        If upheight1 > upheight2 Then
            If upheight2 > downHeight1 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight2 - downHeight1
                Else
                    CrossHeight = upheight2 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        ElseIf upheight1 < upheight2 Then
            If upheight1 > downHeight2 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight1 - downHeight1
                Else
                    CrossHeight = upheight1 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        Else
            If downHeight1 >= downHeight2 Then
                CrossHeight = upheight1 - downHeight1
            Else
                CrossHeight = upheight2 - downHeight2
            End If
            Return True
        End If

    End Function

    Public Shared Sub QLRepetitiveArrangement(ByVal curve As Curve, ByVal wLocation As Curve, ByRef bCover As Boolean, ByVal qlBox As Autodesk.Revit.DB.BoundingBoxXYZ, ByVal wall As Wall, ByVal h As Double, ByRef crs As List(Of CheckResult), ByRef m_DelElemIds As List(Of Integer), Optional ByVal canCover As Boolean = False)

        ' Checks every structural framing element inside the candidate beam's bounding box against
        ' the candidate curve, using height h as the candidate's depth.
        Dim AllBeam As IList(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(FuncIxreVik.PubModule.doc, BuiltInCategory.OST_StructuralFraming, qlBox)
        For Each ele As Element In AllBeam
            Dim EleCur As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(ele)
            '计算强、圈梁之间是否重叠
            If EleCur.GetType = GetType(Line) AndAlso curve.GetType = GetType(Line) Then
                ' AngleTo lies between 0 and π, so this value is π for lines pointing the same way
                ' and 0 for opposite lines. Any other value means the lines are not parallel, and
                ' the beam is skipped.
                Dim v1 As XYZ = EleCur.GetEndPoint(0) - EleCur.GetEndPoint(1)
                Dim v2 As XYZ = curve.GetEndPoint(0) - curve.GetEndPoint(1)
                Dim angle As Double = Math.Abs(v1.AngleTo(v2) - Math.PI)
                If Math.Abs(Math.PI - angle) > 0.001 AndAlso Math.Abs(angle) > 0.001 Then
                    Continue For
                End If
            Else
                ' For non-straight curves, the existing beam's path is flattened to the wall
                ' location's start elevation. Both curves are then extended via
                ' GeometryMath.ExtendCurve with the wall width, and the beam is kept only if the
                ' two compare as Equal, Overlap or Subset.
                Dim Abretfirst As Curve = GeometryMath.ExtendCurve(GeometryClass.CreateLine(New XYZ(EleCur.GetEndPoint(0).X, EleCur.GetEndPoint(0).Y, wLocation.GetEndPoint(0).Z), New XYZ(EleCur.GetEndPoint(1).X, EleCur.GetEndPoint(1).Y, wLocation.GetEndPoint(0).Z)), wall.Width, 2, -9999)
                Dim Abretseconder As Curve = GeometryMath.ExtendCurve(wLocation, wall.Width, 2, -9999)
                If Abretfirst.Intersect(Abretseconder) <> SetComparisonResult.Equal AndAlso Abretfirst.Intersect(Abretseconder) <> SetComparisonResult.Overlap AndAlso Abretfirst.Intersect(Abretseconder) <> SetComparisonResult.Subset Then
                    Continue For
                End If
            End If

            Dim beamW As Double = 0
            Dim beamH As Double = 0
            RevitGeometryLib.GeometryGraphy.GetBeamDimensionSize(FuncIxreVik.PubModule.doc, ele, beamW, beamH)

            Dim CrossHeight As Double = 0
            ' Vertical overlap must reach at least half of the shallower depth. For example, h=1.5
            ' and beamH=2 require at least 0.75; a smaller overlap is not a clash.
            Call IsCross(EleCur.GetEndPoint(0).Z, EleCur.GetEndPoint(0).Z - beamH, curve.GetEndPoint(0).Z, curve.GetEndPoint(0).Z - h, CrossHeight)
            Dim minh As Double = Math.Min(h, beamH)
            If CrossHeight < minh * 0.5 Then
                Continue For
            End If
            Dim obj As String = RevitDBOClass.GetPropertyValue(ele, "构件类型", FuncIxreVik.PubModule.doc)
            If QLbeamClassNames.Contains(obj) Then
                ' With canCover set, a clashing beam is queued for deletion once, since duplicate
                ' ids are skipped, and scanning continues. Otherwise the first clash adds a check
                ' result, sets bCover and stops the scan.
                If canCover Then
                    If Not m_DelElemIds.Contains(ele.Id.IntegerValue) Then
                        m_DelElemIds.Add(ele.Id.IntegerValue)
                    End If
                Else
                    Dim cr As CheckResult = AddResult(ele.Id.ToString, "", wall.Id.ToString, "布置圈梁", "重复布置圈梁", "生成位置已布置梁，不再布置新圈梁，请核查模型进行调整后重新布置。")
                    crs.Add(cr)
                    bCover = True
                    Exit For
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' 重新计算墙体内部的墙高
    ''' </summary>
    ''' <param name="wall"></param>
    ''' <param name="elem"></param>
    ''' <param name="wLocation"></param>
    ''' <param name="level_down"></param>
    ''' <param name="level_up"></param>
    ''' <param name="level_downOffset"></param>
    ''' <param name="level_upOffset"></param>
    ''' <param name="wallH"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CalculateNetHeightOfWall(ByVal wall As Wall, ByVal elem As Element, ByVal wLocation As Curve, ByVal level_down As Level, ByVal level_up As Level, ByVal level_downOffset As Double, ByVal level_upOffset As Double, ByRef wallH As Double) As Boolean
        ' A beam with no location curve leaves wallH untouched and still returns True. False means
        ' the beam is not aligned with or does not sit on the wall.
        Dim beamCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem)
        If beamCurve IsNot Nothing Then
            '计算强、圈梁之间是否重叠
            If wLocation.GetType = GetType(Line) AndAlso beamCurve.GetType = GetType(Line) Then
                Dim v1 As XYZ = wLocation.GetEndPoint(0) - wLocation.GetEndPoint(1)
                Dim v2 As XYZ = beamCurve.GetEndPoint(0) - beamCurve.GetEndPoint(1)
                Dim angle As Double = Math.Abs(v1.AngleTo(v2) - Math.PI)
                ' Uses the same parallel test as QLRepetitiveArrangement, where a value of π or 0
                ' means same or opposite direction.
                If Math.Abs(Math.PI - angle) > 0.001 And Math.Abs(angle) > 0.001 Then
                    Return False
                End If
            Else
                Dim Abretfirst As Curve = GeometryMath.ExtendCurve(GeometryClass.CreateLine(New XYZ(beamCurve.GetEndPoint(0).X, beamCurve.GetEndPoint(0).Y, wLocation.GetEndPoint(0).Z), New XYZ(beamCurve.GetEndPoint(1).X, beamCurve.GetEndPoint(1).Y, wLocation.GetEndPoint(0).Z)), wall.Width, 2, -9999)
                Dim Abretseconder As Curve = GeometryMath.ExtendCurve(wLocation, wall.Width, 2, -9999)
                If Abretfirst.Intersect(Abretseconder) <> SetComparisonResult.Equal AndAlso Abretfirst.Intersect(Abretseconder) <> SetComparisonResult.Overlap AndAlso Abretfirst.Intersect(Abretseconder) <> SetComparisonResult.Subset Then
                    Return False
                End If
            End If

            Dim beamW As Double = 0
            Dim beamH As Double = 0
            RevitGeometryLib.GeometryGraphy.GetBeamDimensionSize(FuncIxreVik.PubModule.doc, elem, beamW, beamH)

            ' The beam must overlap the wall's width in plan once a 0.03 margin is added. For
            ' example, beamW=0.8 and wall width 0.6 give a limit of 0.7, so an offset of 0.7 fails
            ' (0.73>0.7). An offset of exactly 0 always passes.
            Dim offSet As Double = GetTwoCurveDistance(wLocation, beamCurve)
            If offSet <> 0 AndAlso offSet + 0.03 > (beamW + wall.Width) / 2 Then
                Return False
            End If


            ' Only a beam bottom lying strictly between the wall's lower and upper boundaries
            ' shortens the wall. The new height runs from the lower boundary up to the beam
            ' bottom, and only wallH is handed back to the caller.
            If beamCurve.GetEndPoint(0).Z - beamH > level_down.ProjectElevation + level_downOffset AndAlso beamCurve.GetEndPoint(0).Z - beamH < level_up.ProjectElevation + level_upOffset Then
                level_upOffset = beamCurve.GetEndPoint(0).Z - beamH - level_up.ProjectElevation
                wallH = level_up.ProjectElevation + level_upOffset - (level_down.ProjectElevation + level_downOffset)
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' 计算curve1与curve2的距离
    ''' </summary>
    ''' <param name="curve1"></param>
    ''' <param name="curve2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTwoCurveDistance(ByVal curve1 As Curve, ByVal curve2 As Curve) As Double
        Dim result As Double = 0

        ' Uses the curve GeometryMath.CurveVerticalToZ returns for curve1's start elevation and
        ' measures from curve1's start point only. The result is therefore a distance at that
        ' single point, not along the whole curve.
        Dim CompareCurve As Curve = GeometryMath.CurveVerticalToZ(curve2, curve1.GetEndPoint(0).Z)
        result = CompareCurve.Distance(curve1.GetEndPoint(0))

        Return result
    End Function

End Class
