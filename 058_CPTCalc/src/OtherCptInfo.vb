' Builds the quantity record for an element by sorting its solid's faces rather than through solid
' booleans. The constructor fetches the solid, picks a path curve, then runs one of three
' classifiers that sort faces into mould, brush, end, top and lowest lists and add up their areas.
' The path comes from a stored base-line template, which can be shifted sideways, or from the
' swept or extruded solids that GetCurves reads from the element's graphics. The classifiers write
' into the public fields through ByRef arguments. The first classifier reads Curves(0), so Curves
' must be filled before it runs.
Imports BIMBaseCS.Data
Imports BIMBaseCS.Geometry
Imports CXSolidClass

''' <summary>
''' 实体布尔之外的路径信息
''' </summary>
Public MustInherit Class OtherCptInfo
    Inherits BaseCptInfo
    Implements ISolidCptInfo, ISolidsCptInfo

    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        ' _solids is created before the solid check, so Solids is an empty list, not Nothing, when
        ' the element has no solid.
        _solids = New List(Of CptSolid)()
        '要判断模型中布尔运算之后是否有实体融合的情况
        Dim s = MyBase.GetSolid(elem, "")
        If s IsNot Nothing Then
            _solid = New CptSolid(s)
            Box = s.Box
            _solids.Add(_solid)
        Else
            ' Returning here leaves _solid as Nothing and Curves and every face list empty, and
            ' Box is not set by this constructor.
            Return
        End If
        ' A non-empty stored string is parsed as JSON into a BaseLine. An empty one leaves bas as
        ' Nothing, which sends control to the graphics-based branch below.
        Dim Templete As String = MyBase.GetBPValueStr(elem, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32020))
        Dim bas As BaseCptInfo.BaseLine = Nothing
        If Not String.IsNullOrEmpty(Templete) Then
            bas = JsonHelper.JsonToT(Of BaseCptInfo.BaseLine)(Templete)
        End If
        ' Offset is a signed sideways shift, used only when a template path with data exists.
        Dim Offset As Double = MyBase.GetBPValueDbl(elem, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32040))
        If Not bas Is Nothing AndAlso bas.Data.Count > 0 Then
            Dim cur = bas.Data(0).GetCurve
            ' Only straight lines are shifted: the line direction is turned +90° or -90° about Z,
            ' following the sign of Offset, and scaled by Abs(Offset) to form the translation. For
            ' example, Offset = -30 gives sign -1, a -π/2 turn and a move of 30 times the turned
            ' direction; arcs are not moved.
            If Not Offset = 0 Then
                '偏移之后
                Dim sign As Integer = 1
                If Offset < 0 Then sign = -1 Else sign = 1
                If TypeOf cur Is CxLine Then
                    Dim line As CxLine = cur
                    Dim dn As CxXYZ = MeMatrix.MatrixRotationOnZ(line.Direction, (Math.PI * sign) / 2.0)
                    cur = cur.CreateTransformed(CxTransform.TranslateTranform(dn * Math.Abs(Offset)))
                End If
            End If
            ' Only the first template curve is kept, and GetTempleteBrushLengthAndFace1 reads it
            ' back as Curves(0).
            Curves.Add(New CptCurve(cur))
            '判断模板、刷模面
            GetTempleteBrushLengthAndFace1(_solid.Solid, MouldFaces, BrushFaces, DtFaces, TopFaces, LowestFaces, SideFace, SideArea, MouldArea, BrushArea, DtArea)
        Else
            ' GetCurves returns Nothing when reading the graphics fails; this is treated the same
            ' as having no path.
            Dim ls = GetCurves(elem)
            If ls Is Nothing Then ls = New List(Of CxCurve)
            ' Curves now holds ls in the same order, so the closure test below compares the last
            ' curve's end with the first curve's start within 0.38 units. For example, an end 0.2
            ' from the start counts as closed and goes to GetTempleteBrushLengthAndFace3, while
            ' one 1.0 away goes to GetTempleteBrushLengthAndFace2.
            ls.ForEach(Sub(x) Curves.Add(New CptCurve(x)))
            '根据路径条数来计算
            If ls.Count = 0 Then
                '开洞信息用不到路径条数，没有路径条数的话说明该实体的构成不是路径拉伸创建的
                GetTempleteBrushLengthAndFace3(_solid.Solid, MouldFaces, BrushFaces, DtFaces, TopFaces, LowestFaces, SideFace, SideArea, MouldArea, BrushArea, DtArea)
            ElseIf ls.Count = 1 Then
                '路径只有一条的时候，说明初步可以确定路径创建出的实体为斜模板，不再进行判断就计算
                GetTempleteBrushLengthAndFace1(_solid.Solid, MouldFaces, BrushFaces, DtFaces, TopFaces, LowestFaces, SideFace, SideArea, MouldArea, BrushArea, DtArea)
            Else
                '如果拉伸的多条路径首尾相连在一起，将会形成一个实体，如果找到不首尾相连的，路径就表达这个实体可以计算成直路径的情况
                If Not Curves.Last.Endxyz.IsSameXyz(Curves.First.Starxyz, 0.38) Then
                    '拉伸路径首尾不相连，从路径条数上判断为直模板，按直模板进行计算
                    GetTempleteBrushLengthAndFace2(_solid.Solid, ls, MouldFaces, BrushFaces, DtFaces, TopFaces, LowestFaces, SideFace, SideArea, MouldArea, BrushArea, DtArea)
                Else
                    '拉伸路径首尾相连，不确定实体的求解是否可以鞋垫斜模板的情况，按斜模板的情况进行计算
                    GetTempleteBrushLengthAndFace3(_solid.Solid, MouldFaces, BrushFaces, DtFaces, TopFaces, LowestFaces, SideFace, SideArea, MouldArea, BrushArea, DtArea)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each swept body contributes all curves of its path, in order. Each extrusion contributes one
    ''' line that starts at its first base-curve point and runs along the extrusion vector, so the
    ''' line's length equals the extrusion length. Other solid types and non-solid entries add
    ''' nothing, and a successful read with no such solids returns an empty list.
    ''' </summary>
    Protected Function GetCurves(ByVal elem As BPGraphicElement) As List(Of CxCurve)
        Dim Curves As New List(Of CxCurve)
        Dim lstGr As List(Of BIMBaseCS.Core.BPGraphics) = Nothing
        Dim ret As BIMBaseCS.BPStatus = elem.getGraphics(lstGr)
        If ret = BIMBaseCS.BPStatus.Fail Then Return Nothing
        For Each gr In lstGr
            For i As Integer = 0 To gr.size - 1
                If gr.getType(i) = BIMBaseCS.Core.BPGraphics.Type.Solid Then
                    Dim soilid As IGeSolidBase = gr.getAsSolid(i)
                    If soilid.solidType = IGeSolidBase.GeSolidBaseType.Swept_Body Then
                        Dim info As GeSweptBodyInfo = soilid.getGeSweptBodyInfo()
                        Curves.AddRange(TransformCxAndFenbevo.GetAllListCurvesByCurves(info.m_path))
                    ElseIf soilid.solidType = IGeSolidBase.GeSolidBaseType.Extrusion Then
                        Dim infoTuji As GeExtrusionInfo = soilid.getGeExtrusionInfo()
                        Dim Cur = TransformCxAndFenbevo.GetAllListCurvesByCurves(infoTuji.m_baseCurve)
                        Dim er = TransformCxAndFenbevo.FenbevoBimXYZToCxXYZ(infoTuji.m_extrusionVector)
                        ' Cur(0) must exist, so an extrusion's base curve is expected to yield at
                        ' least one curve.
                        Curves.Add(New CxLine(Cur(0).Starxyz, Cur(0).Starxyz + er))
                    End If
                End If
            Next
        Next
        Return Curves
    End Function

    ''' <summary>计算竖模板面、刷模面长度</summary>
    Protected Sub GetTempleteBrushLengthAndFace1(ByVal s As CxSolid, ByRef colTempliteFace As List(Of CptFace), ByRef colBrushFace As List(Of CptFace), ByRef dtFaces As List(Of CptFace) _
                                                 , ByRef topestFaces As List(Of CptFace), ByRef lowestFaces As List(Of CptFace), ByRef sideFace As CptFace, ByRef sideArea As Double, ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        ' Upward planar faces become brush faces and compete for the top level. Downward ones
        ' become brush and mould faces and compete for the lowest level. Other planar faces near
        ' the first path curve may become end faces, and non-planar faces count fully as mould and
        ' brush.
        Dim br As CxCurve = Curves(0).Curve
        Dim sar As CxXYZ = br.Starxyz
        Dim ear As CxXYZ = br.Endxyz
        ' Starting at the Int32 extremes makes the first upward or downward face always reset its
        ' list.
        Dim topz As Double = Int32.MinValue
        Dim lowz As Double = Int32.MaxValue
        For Each f As CxFace In s.Faces
            Dim face As New CptFace(f)
            If TypeOf f Is CxPlanarFace Then
                Dim t As CxXYZ = DirectCast(CType(f, CxPlanarFace), CxFace).ComputeNormal(Nothing)
                ' PRECISION absorbs numeric noise in the normal; a normal whose Z is within it of
                ' 1 marks an upward face.
                If Math.Abs(t.Z - 1) < PRECISION Then
                    Dim center As CxXYZ = (f.Box.Max + f.Box.Min) / 2.0        '表面中央的xyz
                    colBrushFace.Add(face)
                    brushArea += f.Area
                    '增加一个计算累计面积，并判断能否实现初表面、刷模面、模板面的提取
                    If Math.Abs(center.Z - topz) < PRECISION Then
                        topestFaces.Add(face)
                    ElseIf center.Z > topz Then
                        topz = center.Z
                        ' The new list is assigned through the ByRef parameter, so it replaces the
                        ' caller's field (for example TopFaces) rather than clearing it.
                        topestFaces = New List(Of CptFace)
                        topestFaces.Add(face)
                    End If
                ElseIf Math.Abs(t.Z + 1) < PRECISION Then
                    Dim center As CxXYZ = (f.Box.Max + f.Box.Min) / 2.0
                    colBrushFace.Add(face)
                    colTempliteFace.Add(face)
                    brushArea += f.Area
                    templeteArea += f.Area
                    '增加一个计算累计面积，并判断能否实现初表面、刷模面、模板面的提取
                    If Math.Abs(center.Z - lowz) < PRECISION Then
                        lowestFaces.Add(face)
                    ElseIf center.Z < lowz Then
                        lowz = center.Z
                        lowestFaces = New List(Of CptFace)
                        lowestFaces.Add(face)
                    End If
                Else
                    ' A side face is tested as an end face only if the path crosses it or either
                    ' path end lies within 2 units of it.
                    If CalcGeometry3D.IsCurveFaceIntersect(br, f) OrElse CalcGeometry3D.CalcPointToFaceDistance(f, sar) < 2 OrElse
                        CalcGeometry3D.CalcPointToFaceDistance(f, ear) < 2 Then
                        If TypeOf br Is CxLine Then
                            ' GetTowVectorAngle gives degrees here. A normal at 0° or 180° to the
                            ' line marks an end cap: the first such face becomes sideFace, and
                            ' every such face is counted in dtFaces and dtArea but not in
                            ' brushArea or templeteArea.
                            If Math.Abs(t.GetTowVectorAngle(DirectCast(br, CxLine).Direction)) < PRECISION OrElse Math.Abs(t.GetTowVectorAngle(DirectCast(br, CxLine).Direction) - 180) < PRECISION Then
                                If sideFace Is Nothing Then
                                    sideFace = face
                                    sideArea = f.Area
                                End If
                                dtFaces.Add(face)
                                colBrushFace.Add(face)
                                colTempliteFace.Add(face)
                                dtArea += f.Area
                                Continue For
                            ElseIf Math.Abs(t.GetTowVectorAngle(DirectCast(br, CxLine).Direction) - 90) < PRECISION Then
                            Else
                                ' Near-path faces whose normal is neither parallel nor
                                ' perpendicular to the line are left out of every list and sum.
                                ' Perpendicular ones fall through to the general rule below.
                                Continue For
                            End If
                        ElseIf TypeOf br Is CxArc Then
                            ' For an arc path only the normal's Z is checked, so any vertical face
                            ' near the path counts as an end face.
                            If Math.Abs(t.Z) < PRECISION Then
                                If sideFace Is Nothing Then
                                    sideFace = face
                                    sideArea = f.Area
                                End If
                                dtFaces.Add(face)
                                colBrushFace.Add(face)
                                colTempliteFace.Add(face)
                                dtArea += f.Area
                                Continue For
                            End If
                        End If
                    End If
                    '当面和Z轴的弧度大于60°时添加到模板面
                    If t.GetTowVectorAngle(CxXYZ.BasisZ).ToRad > Math.PI / 3 Then
                        ' A face whose normal is more than 60° from Z counts as mould. For
                        ' example, a normal at 70° makes the face mould and brush, while one at
                        ' 45° makes it brush only.
                        colTempliteFace.Add(face)
                        templeteArea += f.Area
                    End If
                    colBrushFace.Add(face)
                    brushArea += f.Area
                End If
            Else
                ' Curved faces go into both lists with their full area, without any end-face test.
                colTempliteFace.Add(face)
                colBrushFace.Add(face)
                templeteArea += f.Area
                brushArea += f.Area
            End If
        Next
    End Sub

    ''' <summary>计算竖模板面、刷模面长度</summary>
    Protected Sub GetTempleteBrushLengthAndFace2(ByVal s As CxSolid, ByVal curves As List(Of CxCurve), ByRef colTempliteFace As List(Of CptFace), ByRef colBrushFace As List(Of CptFace) _
                                                      , ByRef dtFaces As List(Of CptFace), ByRef topestFaces As List(Of CptFace), ByRef lowestFaces As List(Of CptFace), ByRef sideFace As CptFace _
                                                 , ByRef sideArea As Double, ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        ' Horizontal faces are handled as in GetTempleteBrushLengthAndFace1, but end faces are
        ' found only by distance to the first curve's start or the last curve's end. There is no
        ' normal-angle test, and sideFace and sideArea are never set.
        Dim sar As CxXYZ = curves.First.Starxyz
        Dim ear As CxXYZ = curves.Last.Endxyz
        Dim topz As Double = Int32.MinValue
        Dim lowz As Double = Int32.MaxValue
        For Each f As CxFace In s.Faces
            Dim face As New CptFace(f)
            If TypeOf f Is CxPlanarFace Then
                Dim t As CxXYZ = DirectCast(CType(f, CxPlanarFace), CxFace).ComputeNormal(Nothing)
                If Math.Abs(t.Z - 1) < PRECISION Then
                    Dim center As CxXYZ = (f.Box.Max + f.Box.Min) / 2.0        '表面中央的xyz
                    colBrushFace.Add(face)
                    brushArea += f.Area
                    '增加一个计算累计面积，并判断能否实现初表面、刷模面、模板面的提取
                    If Math.Abs(center.Z - topz) < PRECISION Then
                        topestFaces.Add(face)
                    ElseIf center.Z > topz Then
                        topz = center.Z
                        topestFaces = New List(Of CptFace)
                        topestFaces.Add(face)
                    End If
                ElseIf Math.Abs(t.Z + 1) < PRECISION Then
                    Dim center As CxXYZ = (f.Box.Max + f.Box.Min) / 2.0
                    colBrushFace.Add(face)
                    colTempliteFace.Add(face)
                    brushArea += f.Area
                    templeteArea += f.Area
                    '增加一个计算累计面积，并判断能否实现初表面、刷模面、模板面的提取
                    If Math.Abs(center.Z - lowz) < PRECISION Then
                        lowestFaces.Add(face)
                    ElseIf center.Z < lowz Then
                        lowz = center.Z
                        lowestFaces = New List(Of CptFace)
                        lowestFaces.Add(face)
                    End If
                Else
                    If CalcGeometry3D.CalcPointToFaceDistance(f, sar) < 2 OrElse CalcGeometry3D.CalcPointToFaceDistance(f, ear) < 2 Then
                        ' End faces join the dt, brush and mould lists, but their area is added
                        ' only to dtArea.
                        dtFaces.Add(face)
                        colBrushFace.Add(face)
                        colTempliteFace.Add(face)
                        dtArea += f.Area
                    Else
                        ' Every other side face counts fully as mould and brush, whatever its
                        ' tilt.
                        colBrushFace.Add(face)
                        colTempliteFace.Add(face)
                        brushArea += f.Area
                        templeteArea += f.Area
                    End If
                End If
            Else
                colTempliteFace.Add(face)
                colBrushFace.Add(face)
                templeteArea += f.Area
                brushArea += f.Area
            End If
        Next
    End Sub

    ''' <summary>计算竖模板面、刷模面长度</summary>
    Protected Sub GetTempleteBrushLengthAndFace3(ByVal s As CxSolid, ByRef colTempliteFace As List(Of CptFace), ByRef colBrushFace As List(Of CptFace) _
                                                      , ByRef dtFaces As List(Of CptFace), ByRef topestFaces As List(Of CptFace), ByRef lowestFaces As List(Of CptFace), ByRef sideFace As CptFace _
                                                 , ByRef sideArea As Double, ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        ' No path is used. Horizontal faces are handled as in the other classifiers, and every
        ' other face counts fully as mould and brush, so dtFaces, sideFace, sideArea and dtArea
        ' are left untouched.
        Dim topz As Double = Int32.MinValue
        Dim lowz As Double = Int32.MaxValue
        For Each f As CxFace In s.Faces
            Dim face As New CptFace(f)
            If TypeOf f Is CxPlanarFace Then
                Dim t As CxXYZ = DirectCast(CType(f, CxPlanarFace), CxFace).ComputeNormal(Nothing)
                If Math.Abs(t.Z - 1) < PRECISION Then
                    Dim center As CxXYZ = (f.Box.Max + f.Box.Min) / 2.0        '表面中央的xyz
                    colBrushFace.Add(face)
                    brushArea += f.Area
                    '增加一个计算累计面积，并判断能否实现初表面、刷模面、模板面的提取
                    If Math.Abs(center.Z - topz) < PRECISION Then
                        topestFaces.Add(face)
                    ElseIf center.Z > topz Then
                        topz = center.Z
                        topestFaces = New List(Of CptFace)
                        topestFaces.Add(face)
                    End If
                ElseIf Math.Abs(t.Z + 1) < PRECISION Then
                    Dim center As CxXYZ = (f.Box.Max + f.Box.Min) / 2.0
                    colBrushFace.Add(face)
                    colTempliteFace.Add(face)
                    brushArea += f.Area
                    templeteArea += f.Area
                    '增加一个计算累计面积，并判断能否实现初表面、刷模面、模板面的提取
                    If Math.Abs(center.Z - lowz) < PRECISION Then
                        lowestFaces.Add(face)
                    ElseIf center.Z < lowz Then
                        lowz = center.Z
                        lowestFaces = New List(Of CptFace)
                        lowestFaces.Add(face)
                    End If
                Else
                    colBrushFace.Add(face)
                    colTempliteFace.Add(face)
                    brushArea += f.Area
                    templeteArea += f.Area
                End If
            Else
                colTempliteFace.Add(face)
                colBrushFace.Add(face)
                templeteArea += f.Area
                brushArea += f.Area
            End If
        Next
    End Sub

    '轮廓线信息
    Public Curves As New List(Of CptCurve)
    '模板信息
    Public MouldFaces As New List(Of CptFace)
    '刷模面信息
    Public BrushFaces As New List(Of CptFace)
    '底面信息
    Public DtFaces As New List(Of CptFace)
    '顶面信息
    Public TopFaces As New List(Of CptFace)
    '最低面
    Public LowestFaces As New List(Of CptFace)
    '侧面信息
    Public SideFace As CptFace
    '模板面积
    Public MouldArea As Double
    '侧模面积
    Public SideArea As Double
    '刷膜面积
    Public BrushArea As Double
    '底面面积
    Public DtArea As Double
    '款式类型信息用来判断砼的强度等级
    Public materialStr As String

    ''' <summary>
    ''' The constructor adds only _solid to this list.
    ''' </summary>
    Protected _solids As List(Of CptSolid)
    Protected _solid As CptSolid

    ''' <summary>
    ''' Nothing when the element had no solid.
    ''' </summary>
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Public ReadOnly Property Solids As List(Of CptSolid) Implements ISolidsCptInfo.Solids
        Get
            Return _solids
        End Get
    End Property

    ''' <summary>
    ''' Floor data is taken from the element's elevation.
    ''' </summary>
    Protected Overrides Sub InitFloorInfo()
        Me.GetElementElevation()
    End Sub
End Class
