' Builds wall-like component records from BIM elements and keeps storey and level data. The
' WallCptInfo constructor loads the element's solid, except for the two slab types, and then works
' either from the solid's bottom face or from the centre-line attribute. Along the centre-line
' path, the line is offset and outlined at half the thickness, the outline edges are split into
' those parallel to the line and the rest, heights are taken from the solid's box, and the solid's
' faces are sorted into side and end faces. GetSideFace later cuts the solid with a vertical plane
' chosen from neighbouring walls. FloorInfo ties each storey to lower and upper LevelInfo entries
' in the shared LevelInfos list.
Imports BIMBaseCS
Imports BIMBaseCS.Data
Imports BIMBaseCS.GeoSys
Imports BimBaseLib
Imports CadLib
Imports CxGeometryLib
Imports GraphicsMathLib
Imports TJGraphicsDataClass

Public MustInherit Class WallCptInfo
    Inherits BaseCptInfo
    Implements ILineCptInfo, ISolidCptInfo, ISupportingPoint

    Public SideLines() As GraphicsBlock
    ''' <summary>
    ''' The constructor points each All* field at the same object as its unsuffixed counterpart, so
    ''' changing one changes the other.
    ''' </summary>
    Public AllSideLines() As GraphicsBlock
    Public DTLines As List(Of GraphicsBlock)
    Public AllDTLines As List(Of GraphicsBlock)
    Protected _Ply As Double
    ''' <summary>
    ''' 计算厚度
    ''' </summary>
    ''' <remarks>厚度对模型生成和信息获取非常重要，所以多提供几个属性。</remarks>
    Public Property Ply As Double
        Get
            Return _Ply
        End Get
        Set(value As Double)
            _Ply = value
        End Set
    End Property
    Public LeftPly As Double = 0
    Public RightPly As Double = 0
    Public AllPly As Double

    Private _AllAreaGraphics As GraphicsBlock
    Public ReadOnly Property AllAreaGraphics As GraphicsBlock
        Get
            Return _AllAreaGraphics
        End Get
    End Property
    Public IsLineCpt As Boolean
    Public IsRect As Boolean
    Public IsArc As Boolean = False
    Public PolygonWallArea As Double
    Public PolygonWallVol As Double


    Public refHeight As Double
    ''' <summary>
    ''' 是否是规则墙
    ''' </summary>
    ''' <remarks>通过构件类型区分</remarks>
    Public IsWallType As Boolean
    Public ListInserts As List(Of Integer)
    Public BottomFace As CptFace
    Public TopFace As CptFace
    Public SideFaces As List(Of CptFace)
    Public DTFaces As List(Of CptFace)

    Public Curve As CptCurve
    Public Curves As List(Of CptCurve)
    Public DtPoints As List(Of CptCurve)
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        ' The supporting point is kept as the raw property text.
        Me._SupportingPoint = BaseDBOClass.GetProperValue(elem, "厚度定位点")
        Me.IsWallType = True

        Dim solidx As CXSolidClass.CxSolid = Nothing
        ' No solid is loaded for the two slab types, so _solid and Box stay as the base class left
        ' them.
        If type <> "结构板" AndAlso type <> "现浇板" Then

            solidx = GetYZSolid(elem, type)

            If solidx IsNot Nothing Then
                Me._solid = New CptSolid(solidx)
                Box = solidx.Box
            End If

        End If

        If type.Contains("") Then
            Dim solidBottom = CalcGeometry3D.GetSolidBottomFace(solidx, True)
            If solidBottom IsNot Nothing Then Me.BottomFace = New CptFace(solidBottom)
            If Me.BottomFace IsNot Nothing Then
                Dim areaWithHole = CalcTransform.TransformFaceToAreaGraphy(Me.BottomFace.Face)
                Me._areaGraphics = areaWithHole.areaObj
            End If
        Else
            ''获取墙的中线信息
            Dim tkx = GetBPValueDbl(elem, "厚(宽)WX")
            Dim tky = GetBPValueDbl(elem, "厚(宽)WY")

            ' IsRect is true only when the two widths compare exactly equal.
            IsRect = (tkx = tky)

            ' The centre line is stored as JSON. Only its first curve becomes Curve and the main
            ' line graphic.
            Dim lineCpts As BaseLine = JsonHelper.JsonToT(Of BaseLine)(GetBPValueStr(elem, "中心线"))
            Dim move = GetBPValueDbl(elem, "偏移")
            If lineCpts IsNot Nothing AndAlso lineCpts.Data.Count > 0 Then
                Dim cx = lineCpts.Data(0).GetCurve


                ' The offset shifts a straight line sideways: its direction is turned +90° about Z
                ' for a positive offset or -90° for a negative one, then moved by |move|. Arcs and
                ' other curves are left in place.
                If move <> 0 Then
                    Dim d As Integer = 1
                    If move < 0 Then d = -1

                    If TypeOf cx Is CXSolidClass.CxLine Then
                        Dim dcx = DirectCast(cx, CXSolidClass.CxLine).Direction
                        Dim dcx1 = MeMatrix.MatrixRotationOnZ(dcx, Math.PI * d / 2)
                        cx = cx.CreateTransformed(CXSolidClass.CxTransform.TranslateTranform(dcx1 * Math.Abs(move)))
                    Else

                    End If

                End If

                Me.Curve = New CptCurve(cx)

                Me._lineGraphics = TransformCx2DAnd3D.CxCurveToGraphicsBlock(cx)

                Me.IsLineCpt = True

                ' With several curves, every curve, including the first, gets the same offset and
                ' is added to lineGraphicss.
                If lineCpts.Data.Count > 1 Then
                    For Each lineD In lineCpts.Data
                        Dim cxi = lineD.GetCurve
                        If move <> 0 Then
                            Dim d As Integer = 1
                            If move < 0 Then d = -1

                            If TypeOf cxi Is CXSolidClass.CxLine Then
                                Dim dcx = DirectCast(cxi, CXSolidClass.CxLine).Direction
                                Dim dcx1 = MeMatrix.MatrixRotationOnZ(dcx, Math.PI * d / 2)

                                cxi = cxi.CreateTransformed(CXSolidClass.CxTransform.TranslateTranform(dcx1 * Math.Abs(move)))

                            End If
                        End If
                        Me.lineGraphicss.Add(TransformCx2DAnd3D.CxCurveToGraphicsBlock(cxi))
                    Next
                End If
            End If

            ''墙的厚度获取
            Me._Ply = GetBPValueDbl(elem, "厚")

            ' The outline is built at half the thickness, rounded to Integer by CType, so _Ply
            ' must be read first. For example, a thickness of 250 gives 125, and 245 gives 122
            ' because the rounding goes to the even number.
            Me._areaGraphics = CalcGeometry2D.GetAreaObj(Me.LineGraphics, CType(Me.Ply / 2, Integer))

            ' The outline edges are split into those parallel to the centre line (the wall sides)
            ' and all the rest (the ends and any cut-outs).
            Me.SideLines = GetWallSideParallelMidLine(Me.AreaGraphics)

            Me.DTLines = GetNotParallelEdges(Me.AreaGraphics)
            Me.AllPly = Me.Ply
            Me._AllAreaGraphics = Me.AreaGraphics
            Me.AllSideLines = Me.SideLines
            Me.AllDTLines = Me.DTLines
            ''提取高度值
            Me._upHeight = CType(Me.Box.Max.Z, Integer)
            Me._downHeight = CType(Me.Box.Min.Z, Integer)
            Me.Height = Me.UpHeight - Me.DownHeight

            If type = "现浇板" Then
                ''现浇板单独处理
                Me.Height = GetBPValueStr(elem, "厚度")
            End If
            ''再修改自身的下表面位置
            Me._downHeight = CType(Me._upHeight - Me.Height, Integer)

            ''墙大面 
            Dim solidBottom = CalcGeometry3D.GetSolidBottomFace(solidx, True)
            If solidBottom IsNot Nothing Then Me.BottomFace = New CptFace(solidBottom)
            Dim solidTop = CalcGeometry3D.GetSolidTopFace(solidx, True)
            If solidTop IsNot Nothing Then Me.TopFace = New CptFace(solidTop)

            ' Both lists are left empty when Curve is not set. Both lists are replaced with new ones on every call.
            GetWallFaces(Me.SideFaces, Me.DTFaces)

            Me.refHeight = Me.DownHeight


            ' The material is set only when both dictionary lookups succeed. The key is the class
            ' id followed by the object id, and the second lookup appends the material suffix to
            ' the first lookup's value.
            If pubitem.ContainsKey(elem.dataKey.classId.ToString & elem.dataKey.objectId.ToString) Then
                If Povale.ContainsKey(pubitem(elem.dataKey.classId.ToString & elem.dataKey.objectId.ToString) & "材质") Then
                    Material = Povale(pubitem(elem.dataKey.classId.ToString & elem.dataKey.objectId.ToString) & "材质")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The result lists are replaced on every call. A straight wall sorts its planar faces by
    ''' normal direction. A curved wall treats its planar non-horizontal faces as sides and its
    ''' curved faces as DT faces.
    ''' </summary>
    Private Sub GetWallFaces(ByRef sideFaceList As List(Of CptFace), ByRef DTFaces As List(Of CptFace))
        sideFaceList = New List(Of CptFace)
        DTFaces = New List(Of CptFace)

        If Curve Is Nothing Then Return
        If Curve.IsLine Then
            Dim line As CXSolidClass.CxLine = Curve.Curve
            ' This is the horizontal perpendicular to the line. A face whose normal is parallel to
            ' it is a long side face.
            Dim dir = (line.Direction.CrossProduct(CXSolidClass.CxXYZ.BasisZ)).Normalize
            If _solid IsNot Nothing Then

                For Each face In _solid.Solid.Faces
                    Dim s As New CptFace(face)
                    If TypeOf face Is CXSolidClass.CxPlanarFace Then
                        Dim lengthCross = face.ComputeNormal.CrossProduct(dir).GetLength
                        If lengthCross < Precision2 Then
                            sideFaceList.Add(s)
                        End If
                        ' A face whose normal runs along the line is an end face. A face can land
                        ' in both lists only if dir and the line direction coincide, which they
                        ' cannot.
                        Dim lengthCross2 = face.ComputeNormal.CrossProduct(line.Direction).GetLength
                        If lengthCross2 < Precision2 Then
                            DTFaces.Add(s)
                        End If


                    End If
                Next
            End If

        Else
            If _solid IsNot Nothing Then
                For Each face In _solid.Solid.Faces
                    Dim s As New CptFace(face)
                    If TypeOf face Is CXSolidClass.CxPlanarFace Then

                        ' A near-zero cross product with Z means the face is horizontal (top or
                        ' bottom), so it is skipped.
                        Dim lengthCross = face.ComputeNormal.CrossProduct(CXSolidClass.CxXYZ.BasisZ).GetLength
                        If lengthCross < Precision2 Then
                            Continue For
                        Else
                            sideFaceList.Add(s)
                        End If

                    Else
                        DTFaces.Add(s)
                    End If
                Next

            End If
        End If
    End Sub


    Protected _solid As CptSolid

    Private _lineGraphics As GraphicsBlock
    Public ReadOnly Property LineGraphics As GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return Me._lineGraphics
        End Get
    End Property
    Public lineGraphicss As New List(Of GraphicsBlock)

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return Me._solid
        End Get
    End Property
    Private _SupportingPoint As String
    Public ReadOnly Property SupportingPoint As String Implements ISupportingPoint.SupportingPoint
        Get
            Return _SupportingPoint
        End Get
    End Property
    Public Material As String
    ''' <summary>
    ''' 提取中线的平行边
    ''' </summary>
    ''' <param name="wallAreaObj"></param>
    ''' <returns>可能有开洞的边也会组合进去</returns>
    Private Function GetWallSideParallelMidLine(wallAreaObj As GraphicsBlock) As GraphicsBlock()
        If wallAreaObj Is Nothing Then Return Nothing
        Dim parallelLines() As GraphicsBlock = Nothing
        If TypeOf wallAreaObj Is PolyLineBlock Then  ''第一阶段是可以固定边数，可自适应边数的
            Dim wallArea = CType(wallAreaObj, PolyLineBlock)
            ' The last point is never a start point: the final edge joins ps(Length-2) back to
            ' ps(0). A closed rectangle stored as 5 points with ps(4)=ps(0) therefore gives the
            ' edges 0-1, 1-2, 2-3 and 3-0.
            For i = 0 To wallArea.ps.Length - 2
                Dim tmpGraphic As GraphicsBlock
                If i < wallArea.ps.Length - 2 Then
                    tmpGraphic = LayerObjectClass.ConstructGraphy(wallArea.ps(i), wallArea.ps(i + 1))
                Else
                    tmpGraphic = LayerObjectClass.ConstructGraphy(wallArea.ps(i), wallArea.ps(0))
                End If

                If LayerObjectClass.IsParallelObj(tmpGraphic, LineGraphics) Then

                    If parallelLines Is Nothing Then
                        ReDim parallelLines(0)
                    Else
                        ReDim Preserve parallelLines(parallelLines.Length)
                    End If
                    parallelLines(parallelLines.Length - 1) = tmpGraphic
                End If
            Next
            Return parallelLines
        ElseIf TypeOf wallAreaObj Is UnionBlock Then
            Dim wallArea = CType(wallAreaObj, UnionBlock)
            Dim areas As New Collection
            For Each item As GraphicsBlock In wallArea.data
                If LayerObjectClass.IsParallelObj(item, LineGraphics) Then
                    If parallelLines Is Nothing Then
                        ReDim parallelLines(0)
                    Else
                        ReDim Preserve parallelLines(parallelLines.Length)
                    End If
                    parallelLines(parallelLines.Length - 1) = item
                End If
            Next
            Return parallelLines
        End If

        Return parallelLines
    End Function

    ''' <summary>
    ''' This is the complement of GetWallSideParallelMidLine. It walks the same edges but returns an
    ''' empty list instead of Nothing.
    ''' </summary>
    Private Function GetNotParallelEdges(wallAreaObj As GraphicsBlock) As List(Of GraphicsBlock)
        Dim lines As New List(Of GraphicsBlock)
        If TypeOf wallAreaObj Is PolyLineBlock Then  ''第一阶段是可以固定边数，可自适应边数的
            Dim wallArea = CType(wallAreaObj, PolyLineBlock)

            Dim tmpGraphic As GraphicsBlock = Nothing
            For i = 0 To wallArea.ps.Length - 2
                If i < wallArea.ps.Length - 2 Then
                    tmpGraphic = LayerObjectClass.ConstructGraphy(wallArea.ps(i), wallArea.ps(i + 1))
                Else
                    tmpGraphic = LayerObjectClass.ConstructGraphy(wallArea.ps(i), wallArea.ps(0))
                End If

                If Not LayerObjectClass.IsParallelObj(tmpGraphic, LineGraphics) Then
                    lines.Add(tmpGraphic)
                End If
            Next

        ElseIf TypeOf wallAreaObj Is UnionBlock Then
            Dim wallArea = CType(wallAreaObj, UnionBlock)
            For Each item As GraphicsBlock In wallArea.data
                If Not LayerObjectClass.IsParallelObj(item, LineGraphics) Then
                    lines.Add(item)
                End If
            Next
        End If
        Return lines
    End Function

    ''' <summary>
    ''' The first side face is returned, or Nothing if none was found.
    ''' </summary>
    Public Function GetSideFace() As CptFace
        Dim face As CptFace = Nothing
        If Me.SideFaces IsNot Nothing AndAlso Me.SideFaces.Count > 0 Then
            face = Me.SideFaces(0)
        End If
        Return face
    End Function
    ''' <summary>
    ''' The solid is cut by a vertical plane, and a horizontal-normal face of the kept piece that
    ''' passes through the plane point is returned. decSolid receives the piece, or the whole solid
    ''' for a curved wall. It is left untouched when there is no solid or no centre line.
    ''' </summary>
    Public Function GetSideFace(wList As List(Of WallCptInfo), ByRef decSolid As CptSolid) As CptFace
        ''4.26 添加半空间体切割分辨正面和反面
        If Me._solid Is Nothing OrElse Not Me.IsLineCpt Then Return Nothing

        Dim line = Me.Curve
        If line.IsLine = False Then
            decSolid = Me.Solid
            Return Me.SideFaces(0)
        End If

        Dim startP = line.Starxyz
        Dim endP = line.Endxyz
        Dim dir = (endP - startP)

        Dim midPt = line.Evaluate(0.5)

        Dim dir2 = dir.CrossProduct(New CXSolidClass.CxXYZ(0, 0, 1))

        ''获取当前墙的某个交点 ''也可能是12个点都不在同一条直线上，每个面都不在同一面上
        If wList IsNot Nothing AndAlso wList.Count > 0 Then
            For Each w In wList
                If w.IsWallType Then
                    Dim midPtw = w.Curve.Evaluate(0.5)

                    ' d1 is the signed distance along this line from its start to the foot of the
                    ' other wall's midpoint. For a line (0,0)-(10,0) and another midpoint at
                    ' (4,3), d1=4, the foot is (4,0), and the plane normal becomes (0,3).
                    Dim d1 = (dir.DotProduct(midPtw - line.Starxyz) / dir.GetLength)

                    Dim otherP = startP + d1 * dir.Normalize

                    Dim dirAB = midPtw - otherP
                    ' A wall whose midpoint lies on this line, including this wall itself if it is
                    ' listed, is skipped. If every wall is skipped, the plane passes through this
                    ' wall's midpoint with a normal perpendicular to the line.
                    If dirAB.GetLength > Precision2 Then
                        midPt = otherP
                        dir2 = dirAB
                        Exit For
                    End If

                End If
            Next
        End If

        Dim plane As New CXSolidClass.CxPlane(midPt, dir2)
        decSolid = Me.Solid.CutWithHalfSpace(plane)
        If decSolid Is Nothing Then Return Nothing
        Dim face1 As CptFace = Nothing
        For Each face In decSolid.Faces
            ' Only vertical faces whose plane contains midPt within PRECISION qualify. The first
            ' match wins, and Nothing results if there is none.
            If Math.Abs(face.ComputeNormal.Z) < PRECISION Then
                If Math.Abs(CalcGeometry3D.CalcPointToFaceDistance(face, midPt)) < PRECISION Then
                    face1 = face
                    Exit For
                End If
            End If
        Next
        Return face1
    End Function

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub
End Class

Public Class YZQCptInfo
    Inherits WallCptInfo

    Public holeVol As Double = 0, wyHoleVol As Double = 0, bwHoleVol As Double = 0, holeArea As Double = 0
    Public bwSolid As CptSolid = Nothing, wybSolid As CptSolid = Nothing
    Public isParamWall As Boolean = False
    Public ZJHeight As Double
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)

        ' ZJHeight stays 0 unless the property has a value; CType throws if that text is not
        ' numeric.
        If BaseDBOClass.GetProperValue(elem, "增加高度值") <> "" Then
            Me.ZJHeight = CType(BaseDBOClass.GetProperValue(elem, "增加高度值"), Double)

        End If

    End Sub
    Public BaoWenAreaGraphics As GraphicsBlock
    Public BaoWenUpHeight As Integer = 0
    Public BaoWenDownHeight As Integer = 0

End Class

Public Class ZJCCptInfo
    Inherits WallCptInfo
    Public isFamilyInstance As Boolean
    Public Strength As String
    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
    End Sub
End Class



Public Class FloorInfo

    Public UpLevel As LevelInfo
    Public DownLevel As LevelInfo
    Public Height As Double
    Public Id As Integer
    Public Name As String
    Public Number As String

    Public key As BPDataKey
    Public storey As BIMBaseCS.BIMCore.BPStorey

    ''' <summary>
    ''' The storey's elevation and height locate its two levels in the shared LevelInfos list, and a
    ''' level is created only where none matches exactly. For example, a storey at 3000 with a
    ''' height of 3000 uses the levels at 3000 and 6000. The next storey at 6000 then reuses the
    ''' 6000 level as its floor.
    ''' </summary>
    Sub New(storey As BIMBaseCS.BIMCore.BPStorey)
        key = storey.dataKey
        Me.storey = storey

        Dim tag As String = ""
        Dim baseHeight As Double = 0
        Dim elevation = storey.getValue("立面", tag)
        If elevation IsNot Nothing Then
            baseHeight = elevation.getDouble()
        End If

        Dim hxhd = storey.getValue("层高", tag)
        If hxhd IsNot Nothing Then
            Me.Height = hxhd.getDouble()
        End If

        Dim nameValue = storey.getValue("名称", tag)
        If nameValue IsNot Nothing Then
            Me.Name = nameValue.getString()

        End If

        Dim numberValue = storey.getValue("楼层", tag)
        If numberValue IsNot Nothing Then
            Me.Number = numberValue.getInteger()
        End If


        ' Matching uses exact Double equality. A matched lower level is relabelled with this
        ' storey's name, number and key, overwriting any earlier labels.
        For Each level In LevelInfos
            If level.Height = baseHeight Then
                Me.DownLevel = level
                Me.DownLevel.Name = Me.Name
                Me.DownLevel.Number = Me.Number
                Me.DownLevel.IsFloor = True
                Me.DownLevel.key = Me.key
            ElseIf level.Height = baseHeight + Me.Height Then
                Me.UpLevel = level
            End If
        Next
        If Me.DownLevel Is Nothing Then
            Me.DownLevel = New LevelInfo(baseHeight, Me.Name, Me.Number, True)
            Me.DownLevel.key = Me.key
            LevelInfos.Add(Me.DownLevel)
        End If
        ' With a zero height, the ElseIf never matches, so a second level is added at the same
        ' height as the lower one.
        If Me.UpLevel Is Nothing Then
            Me.UpLevel = New LevelInfo(baseHeight + Me.Height, "", "", False)

            LevelInfos.Add(Me.UpLevel)
        End If
    End Sub
End Class
Public Class LevelInfo
    Public Height As Double
    Public Id As Integer
    Public Name As String
    Public Number As String
    Public IsFloor As Boolean
    ''' <summary>
    ''' Ids come from this shared counter, numbered from 0 in creation order across all instances.
    ''' </summary>
    Public Shared MaxId = 0
    Sub New(height As Double, name As String, number As String, isFloor As Boolean)
        Me.Height = height
        Me.Id = MaxId
        MaxId += 1
        Me.Name = name
        Me.Number = number
        Me.IsFloor = isFloor
    End Sub

    Public key As BPDataKey

End Class
