' Classifies Revit structural rebar into named roles, returned as Chinese strings: hanger (吊筋),
' not drawn (未画), longitudinal (纵筋), stirrup (箍筋), tie (拉筋), top (面筋), bottom (底筋), side (侧面筋) and
' spacer (垫铁). The class also sorts CAD points and encodes bitmaps as PNG. GetRebarClassName is
' the entry point; it sends beam and slab bars to JudgeBeam and JudgeBan. Those take a centerline
' midpoint, project it onto the host's top and bottom faces, and fall back to beams or floors
' found through GetBeamList or GetBanList when projection fails. JudgeType turns the face
' distances into a label. Every member is Shared and no state is kept between calls.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Linq
Imports Autodesk.Revit.DB.Electrical
Imports System.Data.SqlClient
Imports RevitLib
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel
Imports BaseControlLib
Partial Public Class PublicClass
    ''' <summary>
    ''' Reorders the ArrayList of CadLib.PointDouble in place with a pairwise exchange sort. Points
    ''' whose Y values differ by less than 0.01 count as one row and go left to right by X. The
    ''' whole-row order depends on the dataset: descending Y when table 0 is empty or its row 7
    ''' "prjvalue" is "0", ascending Y otherwise. OrElse means row 7 is never read when the table is
    ''' empty.
    ''' </summary>
    Private Shared Sub OrderPt(newdataSet As DataSet, ByRef arrList As ArrayList)
        '将点按照从左到右的顺序排序
        If newdataSet.Tables(0).Rows.Count = 0 OrElse newdataSet.Tables(0).Rows(7)("prjvalue") = "0" Then
            ' Top-to-bottom order. For example, (5,10),(1,10),(3,0) becomes (1,10),(5,10),(3,0):
            ' the first pair swaps by X and the lower point stays last.
            For i = 0 To arrList.Count - 1
                For j = i + 1 To arrList.Count - 1
                    ' Equal X within the 0.01 tolerance is left unswapped, so the relative order
                    ' of near-duplicate points is kept.
                    If Math.Abs(CType(arrList(i), CadLib.PointDouble).Y - arrList(j).y) < 0.01 Then
                        If Math.Abs(CType(arrList(i), CadLib.PointDouble).X - arrList(j).x) > 0.01 Then
                            If CType(arrList(i), CadLib.PointDouble).X > arrList(j).x Then
                                Dim pt As CadLib.PointDouble = CType(arrList(i), CadLib.PointDouble)
                                arrList(i) = arrList(j)
                                arrList(j) = pt
                            End If
                        End If
                    ElseIf arrList(i).y < arrList(j).y Then
                        Dim pt As CadLib.PointDouble = CType(arrList(i), CadLib.PointDouble)
                        arrList(i) = arrList(j)
                        arrList(j) = pt
                    End If
                Next
            Next
        Else
            ' Bottom-to-top order. The same input (5,10),(1,10),(3,0) ends as (3,0),(1,10),(5,10).
            For i = 0 To arrList.Count - 1
                For j = i + 1 To arrList.Count - 1
                    If Math.Abs(CType(arrList(i), CadLib.PointDouble).Y - arrList(j).y) < 0.01 Then
                        If Math.Abs(CType(arrList(i), CadLib.PointDouble).X - arrList(j).x) > 0.01 Then
                            If CType(arrList(i), CadLib.PointDouble).X > arrList(j).x Then
                                Dim pt As CadLib.PointDouble = CType(arrList(i), CadLib.PointDouble)
                                arrList(i) = arrList(j)
                                arrList(j) = pt
                            End If
                        End If
                    ElseIf arrList(i).y > arrList(j).y Then
                        Dim pt As CadLib.PointDouble = CType(arrList(i), CadLib.PointDouble)
                        arrList(i) = arrList(j)
                        arrList(j) = pt
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Saves the bitmap into an in-memory stream in PNG format and returns the stream's bytes,
    ''' whatever format the bitmap was loaded from.
    ''' </summary>
    Public Shared Function BitmapToByte(bmp As Bitmap) As Byte()
        Dim bmpBytes As Byte() = Nothing
        Dim m As New MemoryStream()
        bmp.Save(m, ImageFormat.Png)
        bmpBytes = m.ToArray()
        Return bmpBytes
    End Function
    ''' <summary>
    ''' Returns a role name for one rebar element. The shape parameter "造型" is checked first. Then
    ''' isHoop chooses the stirrup/tie rules or the longitudinal rules, keyed by the host kind
    ''' passed in getName: 墙, 柱, 梁, 板 or 其它. A getName not handled in the matching branch gives an
    ''' empty string. The host is taken from the rebar's host id and passed on to the beam and slab
    ''' checks.
    ''' </summary>
    Public Shared Function GetRebarClassName(doc As Document, rebarEle As Element, isHoop As Boolean, getName As String) As String
        Dim rebar = CType(rebarEle, [Structure].Rebar)
        Dim host = doc.GetElement(rebar.GetHostId())
        Dim rebarTypeName As String = ""

        ' Each shape test uses Or, not OrElse, so every comparison runs. The element must have a
        ' "造型" parameter or indexing (0) fails. The listed shapes are named hangers, and shapes
        ' 10, 11 and 35 are marked not drawn.
        If rebarEle.GetParameters("造型")(0).AsValueString = "27NGJ" Or rebarEle.GetParameters("造型")(0).AsValueString = "16" Then
            '钢筋参数报错"OverrideAssignModel"
            rebarTypeName = "吊筋"

        ElseIf rebarEle.GetParameters("造型")(0).AsValueString = "钢筋形状 40" Or rebarEle.GetParameters("造型")(0).AsValueString = "钢筋形状 39" Then
            rebarTypeName = "吊筋"
        ElseIf rebarEle.GetParameters("造型")(0).AsValueString = "钢筋形状 10" Or rebarEle.GetParameters("造型")(0).AsValueString = "钢筋形状 11" Or rebarEle.GetParameters("造型")(0).AsValueString = "钢筋形状 35" Then
            '钢筋形状出现不为U,直,或者带弯钩的钢筋时，不指定,从而不在图元中显示
            rebarTypeName = "未画"
        Else
            ' For bars flagged as hoops, a missing hook at either end ("无") reclassifies the bar
            ' as longitudinal, because a bar without both hooks cannot close around the section.
            If isHoop Then
                If rebarEle.GetParameters("起点的弯钩")(0).AsValueString = "无" Or rebarEle.GetParameters("终点的弯钩")(0).AsValueString = "无" Then
                    rebarTypeName = "纵筋"
                Else
                    If getName = "墙" Then
                        rebarTypeName = "拉筋"
                    ElseIf getName = "柱" Then
                        rebarTypeName = "箍筋"
                    ElseIf getName = "梁" Then
                        ' In beams, a hooked bar is told apart by its shared, non-built-in length
                        ' parameters. Two non-zero values mean a stirrup and fewer mean a tie.
                        Dim lists As New List(Of Double)
                        For Each para As Parameter In rebarEle.Parameters
                            If para.IsShared = False Then
                                Continue For
                            End If
                            ' Only definitions whose BuiltInParameter is INVALID are counted,
                            ' which leaves just user-defined shared parameters. Zero values are
                            ' skipped, and the loop stops at the second value, rounded to 3
                            ' decimals away from zero.
                            If TypeOf (para.Definition) Is InternalDefinition Then
                                If CType(para.Definition, InternalDefinition).BuiltInParameter.ToString.ToUpper = "INVALID".ToUpper Then
                                    Dim name As String = para.Definition.Name + para.AsValueString
                                    If para.AsDouble() = 0 Then
                                        Continue For
                                    Else
                                        lists.Add(Math.Round(para.AsDouble(), 3, MidpointRounding.AwayFromZero))
                                        If lists.Count = 2 Then
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        If lists.Count = 2 Then
                            rebarTypeName = "箍筋"
                        Else
                            rebarTypeName = "拉筋"
                        End If
                    End If
                    '实测35没有判断在体量里的钢筋不显示问题
                End If
            Else
                ' Non-hoop bars in columns, walls and "其它" hosts are always longitudinal. Beam and
                ' slab bars need geometry and return directly from their helpers.
                If getName = "柱" Or getName = "墙" Or getName = "其它" Then
                    rebarTypeName = "纵筋"
                ElseIf getName = "梁" Then
                    ' Any exception from JudgeBeam is shown as a stack trace in a message box.
                    ' Execution then falls through and returns the still-empty name.
                    Try
                        Return JudgeBeam(rebarEle, doc, host)
                    Catch ex As Exception
                        MsgBox(ex.StackTrace)
                    End Try
                ElseIf getName = "板" Then
                    Return JudgeBan(rebarEle, doc, host)
                End If
            End If
            Return rebarTypeName
        End If
        Return rebarTypeName
    End Function

    ''' <summary>
    ''' Labels a slab bar as top or bottom. It uses the midpoint of the longest bound straight
    ''' centerline segment and compares the distance to the host's top face with the distance to its
    ''' bottom face. Arcs are ignored. The method needs at least one straight segment, because
    ''' lists(0) is read before the loop.
    ''' </summary>
    Private Shared Function JudgeBan(rebarEle As Element, doc As Document, fathHost As Element)
        Dim rebarName As String = ""
        Dim rebarLists As List(Of Autodesk.Revit.DB.Curve) = RevitLib.RevitVersionClass.GetCenterlineCurves(CType(rebarEle, [Structure].Rebar), False, False, False, [Structure].MultiplanarOption.IncludeAllMultiplanarCurves, 0)
        Dim opt As New Options
        Dim lists As New List(Of Autodesk.Revit.DB.Curve)
        ' Centerline curves are read with all multiplanar curves included; unbound lines are
        ' dropped.
        For Each geoObj As GeometryObject In rebarLists
            If TypeOf geoObj Is Line Then
                If CType(geoObj, Line).IsBound = False Then Continue For
                lists.Add(CType(geoObj, Line))
            End If

        Next
        ' The starting value of -9000 lets any real length win, so maxLine ends as the longest
        ' segment. On equal lengths the first one found is kept.
        Dim maxLength As Double = -9000
        Dim maxLine As Autodesk.Revit.DB.Curve = Nothing
        If TypeOf lists(0) Is Line Then
            For i = 0 To lists.Count - 1
                If lists(i).Length > maxLength Then
                    maxLength = lists(i).Length
                    maxLine = lists(i)
                End If
            Next
            ' Evaluate with normalized=True takes parameter 0.5, the true midpoint of the segment.
            Dim midXyz As XYZ = maxLine.Evaluate(0.5, True)
            Dim downFace = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, fathHost)(0)
            Dim upFace = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, fathHost)(0)
            Dim upFacePorject = (upFace.Project(midXyz))
            Dim downFacePorject = (downFace.Project(midXyz))
            ' Face.Project returns Nothing when the point cannot be projected inside the face, so
            ' both faces must cover the midpoint before distances are compared.
            If Not upFacePorject Is Nothing And Not downFacePorject Is Nothing Then
                Dim upLength As Double = Line.CreateBound(upFace.Project(midXyz).XYZPoint, midXyz).Length
                Dim downLength As Double = Line.CreateBound(downFace.Project(midXyz).XYZPoint, midXyz).Length
                ' Being farther from the top than from the bottom means the bar sits low. For
                ' example, a midpoint 0.1 ft above the bottom in a 0.5 ft slab gives 0.4 > 0.1, so
                ' it is a bottom bar. Equal distances give 面筋.
                If upLength > downLength Then
                    rebarName = "底筋"
                Else
                    rebarName = "面筋"
                End If
            Else
                '线找面相交不到
                '造型操作体不一定在同一个高度 降筋要借助于楼板上表面
                '底筋有一部分嵌入到了楼板钢筋
                '获取楼板的部分
                Dim beamLists As List(Of Element) = GetBanList(rebarEle, doc)
                For Each beam As Element In beamLists
                    ' Floors whose "体积" parameter exists and reads 0 are skipped. Floors without
                    ' that parameter are still used.
                    If Not (beam.GetParameters("体积").Count > 0 AndAlso beam.GetParameters("体积")(0).AsDouble() = 0) Then
                    Else
                        Continue For
                    End If
                    Dim downFaceBeam = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, beam)(0)
                    Dim upFaceBeam = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, beam)(0)
                    '拉伸并对象插入,可能因为粗糙度问题,线没有两端穿出梁,稍微再处理一下.
                    '求出直线方向,以放延整个钢筋方向长生一条直线,进行线与模型的相交.
                    Dim normalLine As Line = Line.CreateBound(midXyz + upFaceBeam.FaceNormal * 1000, midXyz - upFaceBeam.FaceNormal * 1000)
                    Dim upLength As Double = normalLine.Project(upFaceBeam.Origin).XYZPoint.DistanceTo(midXyz)
                    Dim downLength As Double = normalLine.Project(downFaceBeam.Origin).XYZPoint.DistanceTo(midXyz)
                    If upLength > downLength Then
                        rebarName = "底筋"
                    Else
                        rebarName = "面筋"
                    End If
                    ' Only the first usable floor decides; if none qualifies, the empty name is
                    ' returned.
                    Exit For
                Next
            End If
        End If
        Return rebarName
    End Function

    ''' <summary>
    ''' Labels a beam bar from its centerline segments and the host beam's location curve. Only
    ''' segments of the same curve type as the beam are kept. Arc-shaped beams never reach a
    ''' decision and return "". The host must have a curve location, otherwise "" is returned at
    ''' once.
    ''' </summary>
    Public Shared Function JudgeBeam(rebarEle As Element, doc As Document, fathId As Element)
        '获取钢筋方向向量和梁线向量
        Dim rebarName As String = ""

        Dim mainBeamPos As LocationCurve
        If TryCast(fathId.Location, LocationCurve) Is Nothing Then
            Return ""
        End If
        mainBeamPos = CType(fathId.Location, LocationCurve)
        Dim mainBeamDir = mainBeamPos.Curve
        '延长主体构件，以免钢筋与之无交点
        RevitGeometryLib.GeometryOperation.ExtendCurve(mainBeamDir, 0.001, 2, 999)
        Dim rebarLists As List(Of Autodesk.Revit.DB.Curve) = RevitLib.RevitVersionClass.GetCenterlineCurves(CType(rebarEle, [Structure].Rebar), False, False, False, [Structure].MultiplanarOption.IncludeAllMultiplanarCurves, 0)

        Dim opt As New Options

        Dim lists As New List(Of Autodesk.Revit.DB.Curve)
        '钢筋中心线可能出现弧线（箍筋），则需对象筛选
        For Each geoObj As GeometryObject In rebarLists
            If TypeOf geoObj Is Line AndAlso TypeOf mainBeamDir Is Line Then
                If CType(geoObj, Line).IsBound = False Then Continue For
                lists.Add(CType(geoObj, Line))
            ElseIf TypeOf geoObj Is Arc AndAlso TypeOf mainBeamDir Is Arc Then
                If CType(geoObj, Arc).IsBound = False Then Continue For
                lists.Add(CType(geoObj, Arc))
            End If
        Next

        '钢筋相对于梁的位置界定，本质还是和面做相交，所以先找到与线相交的面，再找面与钢筋的方向向量
        '排除箍筋的影响，只考虑纵筋


        If TypeOf mainBeamDir Is Line Then
            '实测34没有判断相对于线段的位置，只有刚好在线段上时，才开始判断其上面，下面
            If lists.Count = 4 Then
                ' Exactly four straight segments are labelled a top bar without any position
                ' check.
                rebarName = "面筋"
            ElseIf lists.Count = 1 Then
                ' A single straight bar no longer than the section width is a spacer. The width is
                ' read as a display string and converted implicitly, and the length is converted
                ' from feet with 304.8. For example, width 300 and a 0.9 ft bar give 300 - 274.32
                ' = 25.68 ≥ 0, so it is a spacer.
                If fathId.GetParameters("截面宽度").Count > 0 AndAlso fathId.GetParameters("截面宽度")(0).AsValueString() - lists(0).Length * 304.8 >= 0 Then
                    rebarName = "垫铁"
                Else
                    ' A longer single bar is located against the host's faces first. If its
                    ' midpoint falls outside them, neighbouring framing found by bounding box is
                    ' tried instead.
                    Dim midXyz As XYZ = lists(0).Evaluate(0.5, True)
                    Dim downFace = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, fathId)(0)
                    Dim upFace = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, fathId)(0)
                    Dim upFacePorject = (upFace.Project(midXyz))
                    Dim downFacePorject = (downFace.Project(midXyz))
                    If Not upFacePorject Is Nothing And Not downFacePorject Is Nothing Then
                        rebarName = JudgeType(midXyz, downFace, upFace)
                    Else
                        '线找面相交不到
                        '造型操作体不一定在同一个高度 降筋要借助于梁上表面
                        '底筋有一部分嵌入到了梁了钢筋
                        '获取梁的部分
                        Dim beamLists As List(Of Element) = GetBeamList(rebarEle, doc)
                        For Each beam As Element In beamLists
                            Dim pos As LocationCurve
                            ' Point-located framing has no curve to use and is skipped; the first
                            ' beam whose faces both cover the midpoint decides.
                            If TypeOf beam.Location Is LocationPoint = True Then
                                Continue For
                            End If
                            pos = CType(beam.Location, LocationCurve)
                            Dim beamCurve = pos.Curve
                            Dim downFaceBeam = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, beam)(0)
                            Dim upFaceBeam = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, beam)(0)
                            Dim upFacePorjectBeam = (upFaceBeam.Project(midXyz))
                            Dim downFacePorjectBeam = (downFaceBeam.Project(midXyz))
                            If Not upFacePorjectBeam Is Nothing And Not downFacePorjectBeam Is Nothing Then
                                rebarName = JudgeType(midXyz, downFaceBeam, upFaceBeam)
                                Exit For
                            End If
                        Next
                    End If
                End If
            Else
                ' For any other segment count, including 0, 2, 3 or more than 4, the first segment
                ' parallel to the beam decides the label. A dot product of unit vectors within
                ' 0.01 of ±1 means an angle of about 8° or less, in either direction.
                Dim mainDir As XYZ = CType(mainBeamDir, Line).Direction.Normalize
                For Each rebarLine As Line In lists
                    Dim dir As XYZ = rebarLine.Direction.Normalize
                    Dim aa As Double = (mainDir.X * dir.X) + (mainDir.Y * dir.Y) + (mainDir.Z * dir.Z)
                    If Math.Abs(aa - 1) < 0.01 OrElse Math.Abs(aa + 1) < 0.01 Then
                        '在平行线上
                        Dim midXyz As XYZ = rebarLine.Evaluate(0.5, True)
                        Dim downFace = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, fathId)(0)
                        Dim upFace = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, fathId)(0)
                        Dim upFacePorject = (upFace.Project(midXyz))
                        Dim downFacePorject = (downFace.Project(midXyz))
                        If Not upFacePorject Is Nothing And Not downFacePorject Is Nothing Then
                            rebarName = JudgeType(midXyz, downFace, upFace)
                        Else
                            '线找面相交不到
                            '造型操作体不一定在同一个高度 降筋要借助于梁上表面
                            '底筋有一部分嵌入到了梁了钢筋
                            '获取梁的部分
                            Dim beamLists As List(Of Element) = GetBeamList(rebarEle, doc)
                            ' Collects every nearby beam whose top and bottom faces both cover the
                            ' midpoint, so the choice between them can be made below.
                            Dim beamLists1 = New List(Of Element)
                            For Each beam As Element In beamLists
                                Dim pos As LocationCurve
                                If TypeOf beam.Location Is LocationPoint = True Then
                                    Continue For
                                End If
                                pos = CType(beam.Location, LocationCurve)
                                Dim curve1 = pos.Curve
                                Dim downFaceBeam = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, beam)(0)
                                Dim upFaceBeam = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, beam)(0)
                                Dim upFacePorjectBeam = (upFaceBeam.Project(midXyz))
                                Dim downFacePorjectBeam = (downFaceBeam.Project(midXyz))
                                If Not upFacePorjectBeam Is Nothing And Not downFacePorjectBeam Is Nothing Then
                                    beamLists1.Add(beam)
                                End If
                            Next
                            ' With several candidates, the beam whose active-view bounding-box
                            ' minimum lies farthest from the segment's end point 1 is used. If no
                            ' candidate is found, the name stays empty.
                            If beamLists1.Count > 1 Then
                                Dim maxLength As Double = -9000
                                Dim maxEle As Element = Nothing
                                For Each ele In beamLists1
                                    Dim xyz1 = rebarLine.GetEndPoint(1)
                                    Dim xyz2 = ele.BoundingBox(doc.ActiveView).Min

                                    Dim length = Line.CreateBound(xyz1, xyz2).Length
                                    If length > maxLength Then
                                        maxLength = length
                                        maxEle = ele
                                    End If
                                Next


                                Dim downFaceBeam = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, maxEle)(0)
                                Dim upFaceBeam = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, maxEle)(0)
                                rebarName = JudgeType(midXyz, downFaceBeam, upFaceBeam)
                            ElseIf beamLists1.Count = 1 Then
                                Dim downFaceBeam = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, beamLists1(0))(0)
                                Dim upFaceBeam = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, beamLists1(0))(0)
                                rebarName = JudgeType(midXyz, downFaceBeam, upFaceBeam)
                            End If
                        End If
                        ' Returns right after the first parallel segment, even when it yields an
                        ' empty name; non-parallel segments are passed over.
                        Return rebarName
                    Else
                        Continue For
                    End If
                Next
            End If
        End If
        ' Reached for arc beams, for no parallel segment, and for the four-segment, spacer and
        ' single-bar results.
        Return rebarName
    End Function

    ''' <summary>
    ''' Turns a bar midpoint and a host's bottom and top faces into bottom, top or side. The bar is
    ''' matched to the nearer face and must lie within outDis of it; otherwise it is a side bar.
    ''' </summary>
    Public Shared Function JudgeType(centerXyz As Autodesk.Revit.DB.XYZ, downf As Face, upf As Face)
        Dim rebarName As String
        ' Threshold in feet, equal to 95 mm at 304.8 mm per foot.
        Dim outDis As Double = 0.3116797900262467
        Dim upDis As Double = 0
        ' A face that cannot take the projection leaves its distance at 0, which makes that face
        ' look nearest. With the top face missing, upDis is 0, so the bar is labelled a top bar.
        If Not upf.Project(centerXyz) Is Nothing AndAlso Not upf.Project(centerXyz).XYZPoint Is Nothing Then upDis = Line.CreateBound(upf.Project(centerXyz).XYZPoint, centerXyz).Length
        Dim downDis As Double = 0
        If Not downf.Project(centerXyz) Is Nothing AndAlso Not downf.Project(centerXyz).XYZPoint Is Nothing Then downDis = Line.CreateBound(downf.Project(centerXyz).XYZPoint, centerXyz).Length
        ' Example: in a 600 mm beam, a bar 50 mm above the bottom has downDis ≈ 0.164 ft < upDis ≈
        ' 1.804 ft, and 0.3117 - 0.164 > 0 gives a bottom bar. At mid-depth the two distances are
        ' equal, the Else branch runs and 0.3117 - 0.984 < 0 gives a side bar.
        If downDis < upDis Then
            If outDis - downDis > 0 Then
                rebarName = "底筋"
            Else
                rebarName = "侧面筋"
            End If
        Else
            If outDis - upDis > 0 Then
                rebarName = "面筋"
            Else
                rebarName = "侧面筋"
            End If
        End If
        Return rebarName
    End Function
    ''' <summary>
    ''' Returns the structural framing family instances that
    ''' RevitLib.RevitIntersectClass.GetElementByBox reports for the rebar's bounding box in the
    ''' active view. All framing ids in the document are gathered first as the candidate set.
    ''' </summary>
    Public Shared Function GetBeamList(rebarEle As Element, doc As Document)
        '主体框的范围  如YH200*300，获取整个梁的范围 

        '钢筋平铺在模型上时，会有一定的偏移方向的偏移 导致boundingbox和梁的偏移高度一样
        Dim beamListsIds As List(Of ElementId) = (New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming)).ToList.Select(Function(ByVal ele As Element) ele.Id).ToList()
        Dim bounding As BoundingBoxXYZ = rebarEle.BoundingBox(doc.ActiveView)
        Dim beamLists As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(doc, bounding, beamListsIds)
        Return beamLists
    End Function

    ''' <summary>
    ''' Same search as GetBeamList but over Floor elements in the floors category, used by JudgeBan
    ''' when the slab host's faces miss the bar midpoint.
    ''' </summary>
    Public Shared Function GetBanList(rebarEle As Element, doc As Document)
        '主体框的范围  如YH200*300，获取整个梁的范围 

        '钢筋平铺在模型上时，会有一定的偏移方向的偏移 导致boundingbox和梁的偏移高度一样
        Dim bounding As BoundingBoxXYZ = rebarEle.BoundingBox(doc.ActiveView)
        Dim beamListsIds As List(Of ElementId) = (New FilteredElementCollector(doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors)).ToList.Select(Function(ByVal ele As Element) ele.Id).ToList()
        Dim beamLists As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(doc, bounding, beamListsIds)
        Return beamLists
    End Function
End Class
