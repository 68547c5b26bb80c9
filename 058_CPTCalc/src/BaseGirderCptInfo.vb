' Builds a beam component from a BIM object and supplies the plan-view geometry that later steps
' use to trim or extend beam ends where beams and columns meet. The constructor runs once per
' element. It picks the main solid, reads and optionally offsets the location curve, turns section
' data into Width and Height, and then derives the plan outline, the top and bottom elevations and
' the top and bottom faces. The extension methods read the LineGraphics, AreaGraphics, Height,
' Width and elevations set there, so they need a fully built instance. The edge helpers split the
' outline into edges parallel and not parallel to the location line, and the two distance helpers
' measure how far an end must move to reach the far side of a crossing beam.
Imports System.Runtime.Serialization
Imports BimBaseLib
Imports CadLib
Imports CXSolidClass
Imports GraphicsMathLib

''' <summary>
''' 梁构件基类
''' </summary>
''' <remarks></remarks>
Public MustInherit Class BaseGirderCptInfo
    Inherits BaseCptInfo
    Implements ILineCptInfo, ISolidCptInfo, ISolidsCptInfo
#Region "提取信息"

    Public Material As String
    ''' <summary>
    ''' The constructor sets TopFace and BottomFace from the main solid's top and bottom faces found
    ''' by CalcGeometry3D. Either one stays Nothing when no such face is returned, and both stay
    ''' Nothing for forms, which return before that step.
    ''' </summary>
    Public TopFace As CptFace
    Public BottomFace As CptFace
    Public RightArea As System.Double
    Public LeftArea As System.Double
    ''' <summary>
    ''' Wraps the location curve after the sideways offset has been applied in the constructor. It
    ''' stays Nothing for forms and for elements where no location line was found.
    ''' </summary>
    Public Curve As CPTCalc.CptCurve
    ''' <summary>
    ''' These face lists, and SideFaces below, start as empty lists rather than Nothing. Nothing in
    ''' this class adds to them, so a reader sees zero items unless a derived class or a caller
    ''' fills them.
    ''' </summary>
    Public TopFaces As System.Collections.Generic.List(Of CPTCalc.CptFace) = New System.Collections.Generic.List(Of CPTCalc.CptFace)()
    Public DTFaces As System.Collections.Generic.List(Of CPTCalc.CptFace) = New System.Collections.Generic.List(Of CPTCalc.CptFace)()
    Public MouldFaces As System.Collections.Generic.List(Of CPTCalc.CptFace) = New System.Collections.Generic.List(Of CPTCalc.CptFace)()
    ''' <summary>
    ''' 构件长度
    ''' </summary>
    ''' <remarks></remarks>
    Public Length As System.Double

    Public SideFaces As System.Collections.Generic.List(Of CPTCalc.CptFace) = New System.Collections.Generic.List(Of CPTCalc.CptFace)()

    ''' <summary>
    ''' 是否族实例 
    ''' </summary> 
    Public IsFamilyInstance As Boolean

    ''' <summary>
    ''' 是否直线形构件
    ''' </summary>
    Public IsLineCpt As Boolean

    Public IsSlopeArc As Boolean

    ''' <summary>
    ''' Set from GetGirderXS only when a location curve exists. The constructor compares it with 1,
    ''' within 0.0001, to decide whether the bottom elevation is recomputed from Height.
    ''' </summary>
    Public XS As System.Double
#End Region

#Region "梁 独有属性"
    ''' <summary>
    ''' Set True for rectangular section codes or for a description that starts with 矩形. A
    ''' rectangular beam with a location line gets its outline by offsetting that line by half the
    ''' width, instead of projecting the solid.
    ''' </summary>
    Public IsRect As Boolean
    ''' <summary>
    ''' Plan width of the section in model units. For non-rectangular codes it is an overall extent
    ''' combined from several section parameters. It is not assigned when no section data matches,
    ''' and it also sets the half-width band used by the extension area methods.
    ''' </summary>
    Public Width As Double
    ''' <summary>
    ''' Set only for section codes 25, 26 and 27. For these codes Width holds B1 or the larger
    ''' bottom width only.
    ''' </summary>
    Public IsCantilevelred As Boolean '是否带悬臂板
#End Region

#Region "构件几何及标记的图形"
    ''' <summary>
    ''' Plan location line built from the offset location curve. It is Nothing for forms and for
    ''' elements without a location line, and most extension methods then fall back to returning it
    ''' unchanged.
    ''' </summary>
    Private _lineGraphics As CadLib.GraphicsBlock
    ''' <summary>
    ''' Exposed through Solids. This class never adds to the list, so it stays empty unless
    ''' something else fills it.
    ''' </summary>
    Private _solids As List(Of CPTCalc.CptSolid) = New List(Of CPTCalc.CptSolid)()
    ''' <summary>
    ''' Wrapper around the main solid chosen in the constructor. It is protected, so derived classes
    ''' can read or replace it.
    ''' </summary>
    Protected _cxSolid As CptSolid

    ''' <summary>
    ''' 梁的位置线   图形类型：线
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property LineGraphics() As CadLib.GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return _lineGraphics
        End Get
    End Property

    Public ReadOnly Property Solid() As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _cxSolid
        End Get
    End Property

    Public ReadOnly Property Solids() As List(Of CPTCalc.CptSolid) Implements ISolidsCptInfo.Solids
        Get
            Return _solids
        End Get
    End Property

#End Region
    ''' <summary>
    ''' The order of steps matters. The solid and Box are set first because the forms early return
    ''' keeps only them. The outline, elevations and faces at the end depend on the Width, Height,
    ''' IsRect, XS and LineGraphics worked out in between.
    ''' </summary>
    Public Sub New(ByVal elem As BIMBaseCS.Data.BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Dim mainSolid As CXSolidClass.CxSolid = Me.GetSolid(elem, type)
        ' When the element yields a solid list, its first entry replaces the single solid, so
        ' GetSolids takes priority over GetSolid for both Solid and Box.
        Dim cxSolids As List(Of CXSolidClass.CxSolid) = Me.GetSolids(elem, type)
        If cxSolids IsNot Nothing Then
            mainSolid = cxSolids(0)
        End If
        If Not mainSolid Is Nothing Then
            Me._cxSolid = New CptSolid(mainSolid)
            ' Box is read again at the end for the top and bottom elevations.
            ' ConstructExtensionLineGraphics also uses it for the XY bounding-box test.
            Me.Box = mainSolid.Box
        End If
        ' Forms stop here with only the solid and Box set. They get no location line, section
        ' size, outline or faces, so LineGraphics stays Nothing and every extension method returns
        ' early for them.
        If type = ConstCs.Const_Forms Then Return   '如果是模板直接返回 不用获取下边信息
        Dim baseLineInfo As BaseCptInfo.BaseLine
        ' The source of the location line depends on the element class. Architectural beams read
        ' the JSON stored under Con_Basline. Structural beams skip this step and use their own
        ' BaseLine further down. Any other class reads the JSON under con_Struct_Basline.
        If elem.className.ToLower = ConstCs.Con_Class_ArchitecturBeam.ToLower Then
            baseLineInfo = JsonHelper.JsonToT(Of BaseCptInfo.BaseLine)(Me.GetBPValueStr(elem, ConstCs.Con_Basline))
        ElseIf elem.className.ToLower = ConstCs.con_Class_StructBeam.ToLower Then
            '结构梁的定位线在下边由BaseLine取得
        Else
            baseLineInfo = JsonHelper.JsonToT(Of BaseCptInfo.BaseLine)(Me.GetBPValueStr(elem, ConstCs.con_Struct_Basline))
        End If
        ' Signed sideways offset read from the element. Its sign picks the side to which a
        ' straight location line is moved, and its absolute value is the distance moved.
        Dim offset As Double = GetBPValueDbl(elem, ConstCs.Con_Struct_Offset)   '偏移。
        Dim locationCurve As CXSolidClass.CxCurve = Nothing
        Dim hasLocation As Boolean = False  '是否为直线形构件
        ' Only the first curve in the JSON data is used. When the data is missing or empty, only a
        ' structural beam still gets a line, through the ElseIf below. Every other class is left
        ' with no location line, so hasLocation stays False.
        If baseLineInfo IsNot Nothing AndAlso baseLineInfo.Data.Count > 0 Then
            locationCurve = baseLineInfo.Data(0).GetCurve
            hasLocation = True
        ElseIf elem.className.ToLower = ConstCs.con_Class_StructBeam.ToLower Then  '不规则梁定位线
            ' Structural beams convert their own BaseLine into a CxCurve instead of reading JSON.
            locationCurve = TransformCxAndFenbevo.IGecurvetoCxCurve(CType(elem, BIMBaseCS.Struct.BPStructBeam).BaseLine)
            hasLocation = True
        End If

        If hasLocation Then '部分圆弧形梁提取不规则梁 BaseLine为空，部分的为零，异形梁的Centerline的Count>0
            If offset <> 0 Then '获取偏移后的定位线
                ' d carries only the sign of offset. The line direction is rotated by plus or
                ' minus 90 degrees about Z, and the line is translated along that rotated vector
                ' by the absolute offset. Example: offset -200 gives d = -1, a rotation of -90
                ' degrees and a shift of 200.
                Dim d As Integer = 1
                If offset < 0D Then
                    d = -1
                Else
                    d = 1
                End If
                ' Only straight lines are offset. An arc location curve keeps its original
                ' position even when offset is non-zero.
                If TypeOf (locationCurve) Is CxLine Then
                    '进行定位线偏移
                    Dim v1 As CXSolidClass.CxXYZ = CType(locationCurve, CxLine).Direction
                    Dim v2 As CXSolidClass.CxXYZ = MeMatrix.MatrixRotationOnZ(v1, Math.PI * d / 2)
                    locationCurve = locationCurve.CreateTransformed(CxTransform.TranslateTranform(v2 * Math.Abs(offset)))
                End If
            End If
            ' Both the stored Curve and the plan graphics use the offset curve, so every later
            ' outline and crossing test sees the shifted position.
            Me.Curve = New CptCurve(locationCurve)
            '梁的中心线
            _lineGraphics = TransformCx2DAnd3D.CxCurveToGraphicsBlock(locationCurve)
            XS = Me.GetGirderXS(LineGraphics, locationCurve)
            ' These flags are set only when a location line exists. IsLineCpt gates the extension
            ' methods. ConstructBigGirderLocationGraphy checks IsFamilyInstance when it picks
            ' crossing beams.
            IsLineCpt = True
            IsFamilyInstance = True
        End If
        ' A positive section code selects the structural section table below. Zero or negative
        ' codes go to the second branch, which reads the alternative section format.
        Dim sectType As Integer = GetBPValueInt(elem, ConstCs.Con_Struct_SectShape)

        IsRect = False '是否为矩形梁
        Dim sect As GirderSectionInfo
        Dim archSect As GirderArchiSectionInfo
        If sectType > 0 Then
            If elem.className.ToLower = ConstCs.Con_Class_ArchitecturBeam.ToLower Then
                ' The description is split at the full-width colon and then at "×". For
                ' example, "矩形：300×600" sets IsRect, Width 300 and Height 600. A
                ' description without the colon throws an index error, and non-numeric text
                ' makes CDbl throw.
                If Me.GetBPValueStr(elem, ConstCs.Con_Struct_SectDesc).Split("：")(0) = "矩形" Then
                    IsRect = True
                End If
                Me.Width = CDbl(Me.GetBPValueStr(elem, ConstCs.Con_Struct_SectDesc).Split("：")(1).Split("×")(0))
                Me.Height = CDbl(Me.GetBPValueStr(elem, ConstCs.Con_Struct_SectDesc).Split("：")(1).Split("×").Last)
            Else
                '实体构件截面形状参数 
                sect = JsonHelper.JsonToT(Of  _
        GirderSectionInfo)(Me.GetBPValueStr(elem, ConstCs.Con_Struct_Section))
            End If
            ' For architectural beams sect is never parsed, so the selector becomes 0 and no case
            ' matches, and the Width and Height taken from the description stand. The same happens
            ' whenever sect is Nothing. Every section value is a string passed to CDbl, so
            ' non-numeric text throws.
            Select Case If(sect Is Nothing, 0, sectType)
                ' Rectangular codes take width B and height H directly, for example B = 300 and H
                ' = 600.
                Case 1, 101, 102, 103, 104, 201
                    IsRect = True
                    Me.Width = CDbl(sect.B)
                    Me.Height = CDbl(sect.H)
                ' Round codes use B for both sizes. For example, B = 500 gives a 500 by 500
                ' extent. The outline of a non-rectangular section comes from the solid, not from
                ' this width.
                Case 3, 202  '圆形2
                    Me.Width = CDbl(sect.B)
                    Me.Height = CDbl(sect.B)
                Case 4  ' 圆环形3
                    Me.Width = CDbl(sect.B)
                    Me.Height = CDbl(sect.B)
                ' For the L section, width is the larger of D and U plus B. For example, D = 100,
                ' U = 150 and B = 200 give Width 350, and Height is H.
                Case 5  'L形截面4
                    Me.Width = System.Math.Max(CDbl(sect.D), CDbl(sect.U)) + CDbl(sect.B)
                    Me.Height = CDbl(sect.H)
                Case 6  '工字形5
                    Me.Width = CDbl(sect.B1) + CDbl(sect.T1) + CDbl(sect.B2)
                    Me.Height = CDbl(sect.H1) + CDbl(sect.T2) + CDbl(sect.H2)
                ' Width adds twice the larger of U and D to F. For example, U = 80, D = 60 and F =
                ' 200 give 360.
                Case 9
                    Me.Width = System.Math.Max(CDbl(sect.U), CDbl(sect.D)) * 2 + CDbl(sect.F)
                    Me.Height = CDbl(sect.H)
                ' Width sums B, T and F. For example, B = 200, T = 20 and F = 100 give 320.
                Case 10  ' T形截面6
                    Me.Width = CDbl(sect.B) + CDbl(sect.T) + CDbl(sect.F)
                    Me.Height = CDbl(sect.H)
                Case 15, 23  '7  '槽形截面
                    Me.Width = CDbl(sect.B1)
                    Me.Height = CDbl(sect.H1)
                Case 16 ' 箱形截面8
                    ' Width is the larger of the two widths, so B1 = 300 and B2 = 400 give 400.
                    Me.Width = System.Math.Max(CDbl(sect.B1), CDbl(sect.B2))
                    Me.Height = CDbl(sect.H1)
                Case 17 ' 圆形10
                    Me.Width = CDbl(sect.B1)
                    Me.Height = CDbl(sect.B1)
                Case 19 '双槽钢 槽形和工字形组合截面12
                    ' For both combined sections, height adds twice F to H. For example, H = 200
                    ' and F = 10 give 220.
                    Me.Width = CDbl(sect.B)
                    Me.Height = CDbl(sect.H) + CDbl(sect.F) * 2
                Case 20 ''双角钢 L形与L形组合截面13
                    Me.Width = CDbl(sect.B)
                    Me.Height = CDbl(sect.H) + CDbl(sect.F) * 2
                Case 25, 26 'T形截面16 T形截面17  
                    ' Only B1 and H1 are used, so the stored width leaves out the overhang. The
                    ' flag set here marks that case.
                    IsCantilevelred = True
                    Me.Width = CDbl(sect.B1)  '带悬挑的宽度应为B1+B2 
                    Me.Height = CDbl(sect.H1) '不带悬挑的宽度
                Case 27 '梯形截面18
                    IsCantilevelred = True  '带悬挑的梯形
                    Me.Width = System.Math.Max(CDbl(sect.B1), CDbl(sect.B2))
                    Me.Height = CDbl(sect.H1)

            End Select
        Else  'PKPM梁的构件截面
            ' Uses the same description parsing as the positive-code architectural branch.
            ' archSect stays Nothing here, so the Select below matches nothing.
            If elem.className.ToLower = ConstCs.Con_Class_ArchitecturBeam.ToLower Then
                If Me.GetBPValueStr(elem, ConstCs.Con_Struct_SectDesc).Split("：")(0) = "矩形" Then
                    IsRect = True
                End If
                Me.Width = CDbl(Me.GetBPValueStr(elem, ConstCs.Con_Struct_SectDesc).Split("：")(1).Split("×")(0))
                Me.Height = CDbl(Me.GetBPValueStr(elem, ConstCs.Con_Struct_SectDesc).Split("：")(1).Split("×").Last)
            Else
                'PKPM的构件截面
                If elem.className.ToLower <> ConstCs.con_Class_StructBeam.ToLower Then
                    archSect = JsonHelper.JsonToT(Of _
                GirderArchiSectionInfo)(Me.GetBPValueStr(elem, ConstCs.Con_Struct_Section))
                End If

            End If
            ' Negative codes come from the alternative format. For example, code -2 with
            ' colBottomWidth 300 and colTopWidth 400 gives Width 400. Code -3 adds colThickness to
            ' that maximum, so a thickness of 50 gives 450.
            Select Case If(archSect Is Nothing, 0, sectType)
                Case -1 '单排柱子
                    IsRect = True
                    Me.Width = CDbl(archSect.colWidth)
                    Me.Height = CDbl(archSect.colHeight)
                Case -2 '双拍柱子
                    Me.Width = System.Math.Max(CDbl(archSect.colBottomWidth), CDbl(archSect.colTopWidth))
                    Me.Height = CDbl(archSect.colHeight)
                Case -3 '折墙大截面
                    Me.Width = System.Math.Max(CDbl(archSect.colBottomWidth), CDbl(archSect.colTopWidth)) + CDbl(archSect.colThickness)
                    Me.Height = CDbl(archSect.colHeight)
                Case -4 '圆台
                    Me.Width = CDbl(archSect.colBottomWidth)
                    Me.Height = CDbl(archSect.colHeight)
                Case -5 ' 反圆台
                    Me.Width = CDbl(archSect.colTopWidth)
                    Me.Height = CDbl(archSect.colHeight)
            End Select
        End If
#Region "获取构件相关图形"
        ' The rectangular band is offset from the line by CInt(Width / 2). CInt rounds half to
        ' even, so Width 255 gives 127.5, which becomes 128. All other beams, including
        ' rectangular ones without a line, project the outline from the main solid.
        If Not Me._lineGraphics Is Nothing AndAlso IsRect Then
            '以宽度的一半由定位线得出轮廓
            Me._areaGraphics = CalcGeometry2D.GetAreaObj(Me.LineGraphics, CInt(Me.Width / 2))
        Else
            Me._areaGraphics = Me.GetComponentAreaGraphy(mainSolid)
        End If
        ' Elevations are the Z range of Box, converted with CInt. When that range differs from
        ' Height and XS is within 0.0001 of 1, the bottom is recomputed from the top. For example,
        ' top 3000, bottom 2300 and Height 600 give a bottom of 2400. Any other XS keeps the box
        ' bottom.
        Me._upHeight = CInt(Box.Max.Z)
        Me._downHeight = CInt(Box.Min.Z)
        If Me._upHeight - Me._downHeight <> Me.Height Then
            If System.Math.Abs(XS - 1) < 0.0001 Then
                Me._downHeight = CInt(Me._upHeight - Me.Height)
            End If
        End If
        ' The True argument is passed on to CalcGeometry3D unchanged. A Nothing result leaves the
        ' matching face field unset.
        Dim f1 As CxFace = CalcGeometry3D.GetSolidBottomFace(mainSolid, True)
        Dim f2 As CxFace = CalcGeometry3D.GetSolidTopFace(mainSolid, True)
        If f1 IsNot Nothing Then
            Me.BottomFace = New CptFace(f1)
        End If
        If f2 IsNot Nothing Then
            Me.TopFace = New CptFace(f2)
        End If
#End Region
    End Sub
    ''' <summary>
    ''' 处理大截面梁位置线交叉图形，针对连续梁
    ''' </summary>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="colCrossKQPole">靠墙板的一边，以柱为边界</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 使用范围：在计算大截面时调用，使得以规定点为基础的长度统一
    ''' </remarks>
    Public Function ConstructBigGirderLocationGraphy(Of T As BaseGirderCptInfo)(ByRef colCrossGirder As List(Of T), ByVal colCrossKQPole As List(Of PoleCptInfo)) As GraphicsBlock
        ' Returns this beam's own line unchanged when there are no crossing beams, when the line
        ' is an arc, or when the beam is not linear. Otherwise it rebuilds a straight line whose
        ' ends may move to the far side of a qualifying crossing beam.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return LineGraphics
        If TypeOf LineGraphics Is ArcBlock Then Return LineGraphics
        If Not IsLineCpt Then Return LineGraphics
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return LineGraphics '有交叉梁
        Dim basePo As PointDouble = New PointDouble()
        Dim basePt As PointDouble = New PointDouble()
        ' basePo and basePt are the two ends of the line. Every containment test below asks
        ' whether one of these points lies inside, or on the boundary of, another component's
        ' outline.
        LineGraphics.GetBegEndPoint(basePo, basePt) 'basePo, basePt是该梁的位置线的最小点和最大点。
        Dim judger As Judgement = New Judgement()
        '该梁是连梁时为true否则是悬臂梁
        Dim IsLL As Boolean = judger.IsLL(Me.Type)
        ' Collects the outlines of supplied columns that overlap this beam in space and in plan
        ' and contain one of its two ends. An end inside such a column stays where it is and is
        ' never extended into a beam.
        Dim colKQPoleArea As Collection = New Collection()
        '--------------------------------获取靠墙的大截面柱图形
        If colCrossKQPole IsNot Nothing AndAlso colCrossKQPole.Count > 0 Then
            For Each spole As PoleCptInfo In colCrossKQPole
                Dim crossed As Boolean = Me.IsCross(spole, 0)   '先判断两个构件在空间上是否有重叠
                If Not crossed Then Continue For
                If spole.AreaGraphics Is Nothing Then Continue For
                If Not OverlayClass.IsOverGraphy(spole.AreaGraphics, Me.AreaGraphics) Then Continue For   '判断两个构件在平面上是否有交
                If LayerObjectClass.IsVisible(spole.AreaGraphics, basePo) OrElse LayerObjectClass.IsVisible(spole.AreaGraphics, basePt) Then colKQPoleArea.Add(spole.AreaGraphics)
            Next
        End If

        '-------------------
        Dim blCollenG As List(Of BaseGirderCptInfo) = New List(Of BaseGirderCptInfo)()
        ' Crossing beams are split by the end they cover. blCollenG holds beams that contain or
        ' touch basePo, and blCollenL holds those that contain or touch basePt. A beam that covers
        ' both ends goes only into blCollenG, because of the ElseIf.
        Dim blCollenL As List(Of BaseGirderCptInfo) = New List(Of BaseGirderCptInfo)()

        '筛选这根梁的两个端点的交叉构件。
        For Each g As T In colCrossGirder
            ' The spatial overlap from the base class is checked first, then the plan overlap of
            ' the two outlines. Beams without a location line are dropped because their edges are
            ' compared with it later.
            Dim crossed As Boolean = Me.IsCross(g, 0)   '先判断两个构件在空间上是否有重叠
            If Not crossed Then Continue For
            '两个构件在平面上有交
            If Not OverlayClass.IsOverGraphy(Me.AreaGraphics, g.AreaGraphics) Then Continue For
            If g.LineGraphics Is Nothing Then Continue For
            If LayerObjectClass.IsVisible(g.AreaGraphics, basePo) OrElse OverlayClass.IsOnObjPath(g.AreaGraphics, basePo) Then
                blCollenG.Add(g)
            ElseIf LayerObjectClass.IsVisible(g.AreaGraphics, basePt) OrElse OverlayClass.IsOnObjPath(g.AreaGraphics, basePt) Then
                blCollenL.Add(g)
            End If
        Next
        ' beginPt and endPt start as empty points. IsPtDblNothing detects that no rule chose a
        ' point, and each one then falls back to its original end.
        Dim beginPt As PointDouble = New PointDouble()
        Dim endPt As PointDouble = New PointDouble()
        If blCollenG.Count > 0 Then
            '-------------------先判断是否在柱的交节点上
            If colKQPoleArea.Count > 0 Then
                For Each poleArea As GraphicsBlock In colKQPoleArea
                    If LayerObjectClass.IsVisible(poleArea, basePo) OrElse OverlayClass.IsOnObjPath(poleArea, basePo) Then
                        beginPt = basePo
                        Exit For
                    End If
                Next
            End If
            '-------------------主要判断对象是梁
            If ComponentMath.IsPtDblNothing(beginPt) Then
                For Each girder As BaseGirderCptInfo In blCollenG
                    ' Only beams whose IsFamilyInstance flag is set are considered; in this class
                    ' the flag is set only when a location line was found. The beam itself, and
                    ' beams parallel to it, are skipped as well.
                    If Not girder.IsFamilyInstance Then Continue For '如果是连续梁 剔出板带
                    If girder.Id = Me.Id Then Continue For
                    If LayerObjectClass.IsParallelObj(girder.LineGraphics, Me.LineGraphics) Then Continue For
                    Dim g_PoBasePt As PointDouble = New PointDouble()
                    Dim gPoBasePt As PointDouble = New PointDouble()

                    girder.LineGraphics.GetBegEndPoint(g_PoBasePt, gPoBasePt)
                    ' Pairing rule. When the crossing beam's type passes IsLL but this beam's type
                    ' does not, the crossing beam is skipped. When only this beam's type passes,
                    ' isGLL skips the height and tie rules below.
                    Dim isGLL As Boolean = False
                    Dim IsLesGL As Boolean = judger.IsLL(girder.Type)
                    If IsLesGL Then
                        If Not IsLL Then
                            Continue For
                        End If
                    Else
                        If IsLL Then
                            isGLL = True
                        End If
                    End If

                    ' Without that exception, a taller crossing beam is skipped. An equal-height
                    ' beam is kept only when it shares an end point with this beam and
                    ' IsBigger(Me, girder, False) is false.
                    If Not isGLL Then
                        If girder.Height > Me.Height Then Continue For
                        If girder.Height = Me.Height Then
                            If ComponentMath.IsSamePoint(basePo, g_PoBasePt) OrElse ComponentMath.IsSamePoint(basePo, gPoBasePt) OrElse ComponentMath.IsSamePoint(basePt, g_PoBasePt) OrElse ComponentMath.IsSamePoint(basePt, gPoBasePt) Then
                                If GirderLineCptInfo.IsBigger(Me, girder, False) Then Continue For
                            Else
                                Continue For
                            End If
                        End If
                    End If
                    ' There are two mirrored branches. The first handles a crossing outline that
                    ' covers basePo and measures from basePo. The second does the same for basePt.
                    ' Both write beginPt in this loop, and the first beam that reaches an
                    ' assignment ends the loop.
                    Dim offset As Double = 0 '偏移长度
                    If LayerObjectClass.IsVisible(girder.AreaGraphics, basePo) OrElse (OverlayClass.IsOnObjPath(girder.AreaGraphics, basePo) AndAlso OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, girder.AreaGraphics)) Then
                        ' When there is a single candidate that only touches at the end, this
                        ' beam's line must run over its outline, or the candidate is ignored.
                        If blCollenG.Count = 1 AndAlso Not OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, girder.AreaGraphics) Then Continue For
                        ' With exactly two candidates, the other beam is checked: the first entry
                        ' unless it is this beam or the current one, otherwise the second entry.
                        ' If it ends exactly at this point and is at least as tall, three beams
                        ' meet there and the end stays put.
                        If blCollenG.Count = 2 Then
                            Dim baseG As BaseGirderCptInfo = blCollenG(0)
                            Dim otherG As BaseGirderCptInfo = blCollenG(1)
                            If baseG.Id <> Me.Id AndAlso baseG.Id <> girder.Id Then
                                If IsThreeGirderSameEndPoint(baseG, Me.Height, basePo) Then
                                    beginPt = basePo
                                    Exit For
                                End If
                            Else
                                If IsThreeGirderSameEndPoint(otherG, Me.Height, basePo) Then
                                    beginPt = basePo
                                    Exit For
                                End If
                            End If
                        End If
                        ' With two or more candidates, the end extends only if every candidate is
                        ' lower than this beam. The current beam must also be the tallest, and on
                        ' equal height the widest, among the others that are not parallel to this
                        ' beam. Example: candidates 500 and 400 high with this beam at 600 select
                        ' the 500 beam.
                        If blCollenG.Count >= 2 Then
                            Dim higher As Boolean = True
                            For Each girder1 As BaseGirderCptInfo In blCollenG
                                If girder1.Height >= Me.Height Then
                                    higher = False
                                    Exit For
                                End If
                            Next
                            If Not higher Then Continue For
                            If LayerObjectClass.IsParallelObj(girder.LineGraphics, Me.LineGraphics) Then Continue For
                            Dim maxWidth As Boolean = True
                            For Each girder1 As BaseGirderCptInfo In blCollenG
                                If girder1.Id = girder.Id Then Continue For
                                If LayerObjectClass.IsParallelObj(Me.LineGraphics, girder1.LineGraphics) Then Continue For
                                If girder.Height < girder1.Height Then
                                    maxWidth = False
                                    Exit For
                                ElseIf girder.Height = girder1.Height Then
                                    If girder.Width < girder1.Width Then
                                        maxWidth = False
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not maxWidth Then Continue For
                        End If
                        ' The new point lies along the line angle from basePo, at offset. offset
                        ' is the perpendicular distance from basePo to the crossing beam's side
                        ' edge that is parallel to its line and not over this beam's outline. When
                        ' several edges qualify, the last one wins. Example: a 300-wide beam
                        ' centred on basePo gives 150.
                        Dim angle As Double = ComponentMath.GetLineAngle(basePo, basePt)
                        offset = 0
                        Dim collLineGraphyG As Collection = BaseGraphy.TransAreaobjToLineObj(girder.AreaGraphics)
                        For Each edge As GraphicsBlock In collLineGraphyG
                            If OverlayClass.IsLineOverAreaGraphy(edge, Me.AreaGraphics) Then Continue For '判断是否过轮廓
                            If LayerObjectClass.IsParallelObj(edge, girder.LineGraphics) Then
                                Dim gp1 As PointDouble = New PointDouble()
                                Dim gp2 As PointDouble = New PointDouble()
                                edge.GetBegEndPoint(gp1, gp2)
                                offset = ComponentMath.GetPtToLine(gp1, gp2, basePo)
                            End If
                        Next
                        beginPt = ComponentMath.GetExtendPt(basePo, angle, offset)
                        Exit For
                    ElseIf LayerObjectClass.IsVisible(girder.AreaGraphics, basePt) OrElse (OverlayClass.IsOnObjPath(girder.AreaGraphics, basePt) AndAlso OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, girder.AreaGraphics)) Then
                        If blCollenG.Count = 1 AndAlso Not OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, girder.AreaGraphics) Then Continue For
                        If blCollenG.Count = 2 Then
                            Dim baseG As BaseGirderCptInfo = blCollenG(0)
                            Dim otherG As BaseGirderCptInfo = blCollenG(1)
                            If baseG.Id <> Me.Id AndAlso baseG.Id <> girder.Id Then
                                If IsThreeGirderSameEndPoint(baseG, Me.Height, basePt) Then
                                    beginPt = basePt
                                    Exit For
                                End If
                            Else
                                If IsThreeGirderSameEndPoint(otherG, Me.Height, basePt) Then
                                    beginPt = basePt
                                    Exit For
                                End If
                            End If
                        End If
                        If blCollenG.Count >= 2 Then
                            Dim higher As Boolean = True
                            For Each girder1 As BaseGirderCptInfo In blCollenG
                                If girder1.Height >= Me.Height Then
                                    higher = False
                                    Exit For
                                End If
                            Next
                            If Not higher Then Continue For
                            If LayerObjectClass.IsParallelObj(girder.LineGraphics, Me.LineGraphics) Then Continue For
                            Dim maxWidth As Boolean = True
                            For Each girder1 As BaseGirderCptInfo In blCollenG
                                If girder1.Id = girder.Id Then Continue For
                                If LayerObjectClass.IsParallelObj(Me.LineGraphics, girder1.LineGraphics) Then Continue For
                                If girder.Height < girder1.Height Then
                                    maxWidth = False
                                    Exit For
                                ElseIf girder.Height = girder1.Height Then
                                    If girder.Width < girder1.Width Then
                                        maxWidth = False
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not maxWidth Then Continue For
                        End If
                        Dim angle As Double = ComponentMath.GetLineAngle(basePt, basePo)
                        offset = 0
                        Dim collLineGraphyG As Collection = BaseGraphy.TransAreaobjToLineObj(girder.AreaGraphics)
                        For Each edge As GraphicsBlock In collLineGraphyG
                            If OverlayClass.IsLineOverAreaGraphy(edge, Me.AreaGraphics) Then Continue For '判断是否过轮廓
                            If LayerObjectClass.IsParallelObj(edge, girder.LineGraphics) Then
                                Dim gp1 As PointDouble = New PointDouble()
                                Dim gp2 As PointDouble = New PointDouble()
                                edge.GetBegEndPoint(gp1, gp2)
                                offset = ComponentMath.GetPtToLine(gp1, gp2, basePt)
                            End If
                        Next
                        beginPt = ComponentMath.GetExtendPt(basePt, angle, offset)
                        Exit For
                    End If
                Next
            End If
            ' When no beam qualifies, the start stays at basePo.
            If ComponentMath.IsPtDblNothing(beginPt) Then beginPt = basePo
        Else
            beginPt = basePo
        End If
        ' The end side repeats the start side, using blCollenL and writing endPt. Its branches
        ' still test both basePo and basePt, in the same order as above.
        If blCollenL.Count > 0 Then
            '----------------先判断是否在柱的交节点上
            If colKQPoleArea.Count > 0 Then
                For Each poleArea As GraphicsBlock In colKQPoleArea
                    If LayerObjectClass.IsVisible(poleArea, basePt) OrElse OverlayClass.IsOnObjPath(poleArea, basePt) Then
                        endPt = basePt
                        Exit For
                    End If
                Next
            End If
            '------------------主要判断对象是梁
            If ComponentMath.IsPtDblNothing(endPt) Then
                For Each girder As BaseGirderCptInfo In blCollenL
                    If Not girder.IsFamilyInstance Then Continue For
                    If girder.Id = Me.Id Then Continue For
                    If LayerObjectClass.IsParallelObj(girder.LineGraphics, Me.LineGraphics) Then Continue For
                    Dim g_PoBasePt As PointDouble = New PointDouble()
                    Dim gPoBasePt As PointDouble = New PointDouble()

                    girder.LineGraphics.GetBegEndPoint(g_PoBasePt, gPoBasePt)
                    Dim isGLL As Boolean = False

                    Dim IsLesGL As Boolean = judger.IsLL(girder.Type)
                    If IsLesGL Then
                        If Not IsLL Then
                            Continue For
                        End If
                    Else
                        If IsLL Then
                            isGLL = True
                        End If
                    End If
                    If Not isGLL Then
                        If girder.Height > Me.Height Then Continue For
                        If girder.Height = Me.Height Then
                            If ComponentMath.IsSamePoint(basePo, g_PoBasePt) OrElse ComponentMath.IsSamePoint(basePo, gPoBasePt) OrElse ComponentMath.IsSamePoint(basePt, g_PoBasePt) OrElse ComponentMath.IsSamePoint(basePt, gPoBasePt) Then
                                If GirderLineCptInfo.IsBigger(Me, girder, False) Then Continue For
                            Else
                                Continue For
                            End If
                        End If
                    End If
                    Dim offset As Double = 0 '偏移长度
                    If LayerObjectClass.IsVisible(girder.AreaGraphics, basePo) OrElse (OverlayClass.IsOnObjPath(girder.AreaGraphics, basePo) AndAlso OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, girder.AreaGraphics)) Then
                        If blCollenL.Count = 1 AndAlso Not OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, girder.AreaGraphics) Then Continue For
                        If blCollenL.Count = 2 Then
                            Dim baseG As BaseGirderCptInfo = blCollenL(0)
                            Dim otherG As BaseGirderCptInfo = blCollenL(1)
                            If baseG.Id <> Me.Id AndAlso baseG.Id <> girder.Id Then
                                If IsThreeGirderSameEndPoint(baseG, Me.Height, basePo) Then
                                    endPt = basePo
                                    Exit For
                                End If
                            Else
                                If IsThreeGirderSameEndPoint(otherG, Me.Height, basePo) Then
                                    endPt = basePo
                                    Exit For
                                End If
                            End If
                        End If
                        If blCollenL.Count >= 2 Then
                            Dim higher As Boolean = True
                            For Each girder1 As BaseGirderCptInfo In blCollenL
                                If girder1.Height >= Me.Height Then
                                    higher = False
                                    Exit For
                                End If
                            Next
                            If Not higher Then Continue For
                            If LayerObjectClass.IsParallelObj(girder.LineGraphics, Me.LineGraphics) Then Continue For
                            Dim maxWidth As Boolean = True
                            For Each girder1 As BaseGirderCptInfo In blCollenL
                                If girder1.Id = girder.Id Then Continue For
                                If LayerObjectClass.IsParallelObj(Me.LineGraphics, girder1.LineGraphics) Then Continue For
                                If girder.Height < girder1.Height Then
                                    maxWidth = False
                                    Exit For
                                ElseIf girder.Height = girder1.Height Then
                                    If girder.Width < girder1.Width Then
                                        maxWidth = False
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not maxWidth Then Continue For
                        End If
                        Dim angle As Double = ComponentMath.GetLineAngle(basePo, basePt)
                        offset = 0
                        Dim collLineGraphyG As Collection = BaseGraphy.TransAreaobjToLineObj(girder.AreaGraphics)
                        For Each edge As GraphicsBlock In collLineGraphyG
                            If OverlayClass.IsLineOverAreaGraphy(edge, Me.AreaGraphics) Then Continue For '判断是否过轮廓
                            If LayerObjectClass.IsParallelObj(edge, girder.LineGraphics) Then
                                Dim gp1 As PointDouble = New PointDouble()
                                Dim gp2 As PointDouble = New PointDouble()
                                edge.GetBegEndPoint(gp1, gp2)
                                offset = ComponentMath.GetPtToLine(gp1, gp2, basePo)
                            End If
                        Next
                        endPt = ComponentMath.GetExtendPt(basePo, angle, offset)
                        Exit For
                    ElseIf LayerObjectClass.IsVisible(girder.AreaGraphics, basePt) OrElse (OverlayClass.IsOnObjPath(girder.AreaGraphics, basePt) AndAlso OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, girder.AreaGraphics)) Then
                        If blCollenL.Count = 1 AndAlso Not OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, girder.AreaGraphics) Then Continue For
                        If blCollenL.Count = 2 Then
                            Dim baseG As BaseGirderCptInfo = blCollenL(0)
                            Dim otherG As BaseGirderCptInfo = blCollenL(1)
                            If baseG.Id <> Me.Id AndAlso baseG.Id <> girder.Id Then
                                If IsThreeGirderSameEndPoint(baseG, Me.Height, basePt) Then
                                    endPt = basePt
                                    Exit For
                                End If
                            Else
                                If IsThreeGirderSameEndPoint(otherG, Me.Height, basePt) Then
                                    endPt = basePt
                                    Exit For
                                End If
                            End If
                        End If
                        If blCollenL.Count >= 2 Then
                            Dim higher As Boolean = True
                            For Each girder1 As BaseGirderCptInfo In blCollenL
                                If girder1.Height >= Me.Height Then
                                    higher = False
                                    Exit For
                                End If
                            Next
                            If Not higher Then Continue For
                            If LayerObjectClass.IsParallelObj(girder.LineGraphics, Me.LineGraphics) Then Continue For
                            Dim maxWidth As Boolean = True
                            For Each girder1 As BaseGirderCptInfo In blCollenL
                                If girder1.Id = girder.Id Then Continue For
                                If LayerObjectClass.IsParallelObj(Me.LineGraphics, girder1.LineGraphics) Then Continue For
                                If girder.Height < girder1.Height Then
                                    maxWidth = False
                                    Exit For
                                ElseIf girder.Height = girder1.Height Then
                                    If girder.Width < girder1.Width Then
                                        maxWidth = False
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not maxWidth Then Continue For
                        End If
                        Dim angle As Double = ComponentMath.GetLineAngle(basePt, basePo)
                        offset = 0
                        Dim collLineGraphyG As Collection = BaseGraphy.TransAreaobjToLineObj(girder.AreaGraphics)
                        For Each edge As GraphicsBlock In collLineGraphyG
                            If OverlayClass.IsLineOverAreaGraphy(edge, Me.AreaGraphics) Then Continue For '判断是否过轮廓
                            If LayerObjectClass.IsParallelObj(edge, girder.LineGraphics) Then
                                Dim gp1 As PointDouble = New PointDouble()
                                Dim gp2 As PointDouble = New PointDouble()
                                edge.GetBegEndPoint(gp1, gp2)
                                offset = ComponentMath.GetPtToLine(gp1, gp2, basePt)
                            End If
                        Next
                        endPt = ComponentMath.GetExtendPt(basePt, angle, offset)
                        Exit For
                    End If
                Next
            End If

            If ComponentMath.IsPtDblNothing(endPt) Then endPt = basePt
        Else
            endPt = basePt
        End If

        ' After the early returns, the result is always a new straight line that ConstructGraphy
        ' builds from the two chosen points, even when neither end moved.
        Return LayerObjectClass.ConstructGraphy(beginPt, endPt)
    End Function

    Public Function ConstructExtensionGirderAreaGraphics(Of T As BaseGirderCptInfo)(ByVal CrossGirders As List(Of T), ByVal poleObjs() As GraphicsBlock) As GraphicsBlock
        ' Extends the line with the parallel rule switched on, then offsets it by half the width
        ' to form a new band outline. It returns the current outline when there are no crossing
        ' beams, when the line is an arc, or when the beam is not linear.
        If CrossGirders Is Nothing OrElse CrossGirders.Count = 0 Then Return Me.AreaGraphics
        If TypeOf LineGraphics Is ArcBlock Then Return Me.AreaGraphics
        If Not IsLineCpt Then Return Me.AreaGraphics
        Dim LineGraphy As GraphicsBlock = ConstructExtensionLineGraphics(Of T)(CrossGirders, poleObjs, True)
        Dim AreaGraphy As GraphicsBlock = CalcGeometry2D.GetAreaObj(LineGraphy, CInt(Me.Width / 2))
        Return AreaGraphy
    End Function
    Public Function ConstructExtensionGirderAreaGraphics(ByVal crossGirder As BaseGirderCptInfo, ByVal poleObjs() As GraphicsBlock) As GraphicsBlock
        ' Single-beam variant. It extends through GetExtendGirderLocation(poleObjs, crossGirder),
        ' so columns at an end and the IsLL pairing rules apply there, and it builds the band from
        ' half the width.
        If crossGirder Is Nothing Then Return Me.AreaGraphics
        If TypeOf LineGraphics Is ArcBlock Then Return Me.AreaGraphics
        If Not IsLineCpt Then Return Me.AreaGraphics
        Dim LineGraphy As GraphicsBlock = Me.GetExtendGirderLocation(poleObjs, crossGirder)
        Dim AreaGraphy As GraphicsBlock = CalcGeometry2D.GetAreaObj(LineGraphy, CInt(Me.Width / 2))
        Return AreaGraphy
    End Function

    Public Function ConstructExtensionLineGraphics(Of T As BaseGirderCptInfo)(ByVal CrossGirders As List(Of T), ByVal poleObjs() As GraphicsBlock, ByVal IsParallel As Boolean) As GraphicsBlock
        ' Extends each end of a straight beam into the widest lower or equal-height crossing beam
        ' at that end. Columns, taller crossing beams and, when IsParallel is set, parallel beams
        ' covering an end all stop that end.
        If CrossGirders Is Nothing OrElse CrossGirders.Count = 0 Then Return Me.LineGraphics    '没有交叉构件
        If TypeOf LineGraphics Is ArcBlock Then Return Me.LineGraphics
        If Not IsLineCpt Then Return Me.LineGraphics
        Dim basePo As PointDouble = New PointDouble()
        Dim basePt As PointDouble = New PointDouble()
        LineGraphics.GetBegEndPoint(basePo, basePt)
        Dim allCrossGirderHighH As List(Of BaseGirderCptInfo) = New List(Of BaseGirderCptInfo)()
        '-------------筛选构件交叉区域与自己上下高度重叠的交叉构件
        For Each g As T In CrossGirders
            ' The margin of 50 widens this beam's vertical range before IsCross. For example, top
            ' 3000 and bottom 2400 are tested as 3050 down to 2350. The XY bounding-box test then
            ' removes beams that only share elevation.
            Dim above As Integer = Me.UpHeight + 50 '每个高度都加50防止有的构件高度一样但是没交叉
            Dim down As Integer = Me.DownHeight - 50
            Dim crossed As Boolean = BaseGraphy.IsCross(above, down, g.UpHeight, g.DownHeight, 0)
            If crossed Then
                If Me.Box IsNot Nothing AndAlso g.Box IsNot Nothing Then
                    If CalcGeometry3D.IsBoundingBoxCrossXY(Me.Box, g.Box) = False Then Continue For
                End If
                allCrossGirderHighH.Add(g)
            End If
        Next
        '-----------被包括的交叉构件不进行处理
        Dim g_PoBasePoCollen As List(Of BaseGirderCptInfo) = New List(Of BaseGirderCptInfo)()
        Dim g_PtBasePtCollen As List(Of BaseGirderCptInfo) = New List(Of BaseGirderCptInfo)()
        ' startRes and endRes record whether each end may still move. Once false they stay false,
        ' and the candidates already collected for that end are discarded after the loop.
        Dim startRes As Boolean = True
        Dim endRes As Boolean = True


        For Each crossgirder As BaseGirderCptInfo In allCrossGirderHighH
            If crossgirder.Id = Me.Id Then Continue For
            ' When both ends are blocked, the unchanged line is returned without checking the
            ' remaining beams.
            If startRes = False AndAlso endRes = False Then Return LineGraphics
            Dim itypecross As Boolean = Me.IsCross(crossgirder, 0)   '判断和位置线相交的构件在平面上是否有交叉
            If Not itypecross Then Continue For
            ' Crossing beams with an arc line, or with no line, are never candidates.
            If crossgirder.LineGraphics Is Nothing OrElse TypeOf crossgirder.LineGraphics Is ArcBlock Then Continue For
            Dim g_PoBasePt As PointDouble = New PointDouble()
            Dim gPoBasePt As PointDouble = New PointDouble()
            crossgirder.LineGraphics.GetBegEndPoint(g_PoBasePt, gPoBasePt)
            ' With IsParallel set, a parallel beam covering an end blocks that end and is not
            ' considered further. With it cleared, parallel beams go through the height rules
            ' below like any other beam.
            If LayerObjectClass.IsParallelObj(LineGraphics, crossgirder.LineGraphics) Then
                If IsParallel = True Then  '判断方式为两个构件必须平行
                    If LayerObjectClass.IsVisible(crossgirder.AreaGraphics, basePo) OrElse OverlayClass.IsOnObjPath(crossgirder.AreaGraphics, basePo) Then
                        startRes = False
                    ElseIf LayerObjectClass.IsVisible(crossgirder.AreaGraphics, basePt) OrElse OverlayClass.IsOnObjPath(crossgirder.AreaGraphics, basePt) Then
                        endRes = False
                    End If
                    Continue For
                End If
            End If
            ' A taller crossing beam that covers basePo blocks the start. Otherwise, if it covers
            ' basePt, it blocks the end. basePo is checked first, so one beam blocks at most one
            ' end.
            If crossgirder.Height > Me.Height Then  '交叉构件大于该构件 将交叉构件传入父节点删除起点和终点重叠区域后在求交点
                If LayerObjectClass.IsVisible(crossgirder.AreaGraphics, basePo) OrElse OverlayClass.IsOnObjPath(crossgirder.AreaGraphics, basePo) Then
                    startRes = False
                ElseIf LayerObjectClass.IsVisible(crossgirder.AreaGraphics, basePt) OrElse OverlayClass.IsOnObjPath(crossgirder.AreaGraphics, basePt) Then
                    endRes = False
                End If
            Else '如果交叉构件小于等于该构件的话 将该构件传入父节点删除起点和终点重叠区域后在求交点
                ' Applies to lower or equal-height beams whose outline does not overlap this one
                ' by IsOverGraphy1 while one end lies on the crossing outline's boundary. The
                ' boundary edge or arc through that end is looked up. If that edge is parallel to
                ' the crossing beam's line, the beam is skipped.
                Dim ginlineGraphics() As GraphicsBlock = CalcTransform.TransAreaobjToLineObj(crossgirder.AreaGraphics)
                If Not OverlayClass.IsOverGraphy1(Me.AreaGraphics, crossgirder.AreaGraphics) Then
                    If OverlayClass.IsOnObjPath(crossgirder.AreaGraphics, basePo) OrElse OverlayClass.IsOnObjPath(crossgirder.AreaGraphics, basePt) Then
                        Dim anglcro As GraphicsBlock = Nothing
                        For Each g As GraphicsBlock In ginlineGraphics
                            If TypeOf g Is PolyLineBlock Then
                                Dim gp1 As PointDouble = New PointDouble()
                                Dim gp2 As PointDouble = New PointDouble()
                                g.GetBegEndPoint(gp1, gp2)
                                If ComponentMath.IsOnLine(basePo, gp1, gp2) OrElse ComponentMath.IsOnLine(basePt, gp1, gp2) Then
                                    anglcro = g
                                    Exit For
                                End If
                            ElseIf TypeOf g Is ArcBlock Then
                                If ComponentMath.IsOnArc(basePo, DirectCast(g, ArcBlock)) OrElse ComponentMath.IsOnArc(basePt, DirectCast(g, ArcBlock)) Then
                                    anglcro = g
                                    Exit For
                                End If
                            End If
                        Next
                        If anglcro IsNot Nothing Then
                            '出现这种情况既有一端的面压住两条交叉梁
                            If LayerObjectClass.IsParallelObj(anglcro, crossgirder.LineGraphics) Then Continue For
                        End If

                    End If '一个梁靠在另一个梁的面的情况

                End If
                ' When every edge of the crossing outline that is parallel to its line lies over
                ' this beam's outline, the crossing beam counts as enclosed and is skipped.
                Dim isAlloverAreaGraphy As Boolean = True
                For Each g As GraphicsBlock In ginlineGraphics
                    If Not LayerObjectClass.IsParallelObj(g, crossgirder.LineGraphics) Then Continue For
                    If Not OverlayClass.IsLineOverAreaGraphy(g, Me.AreaGraphics) Then isAlloverAreaGraphy = False
                Next
                If isAlloverAreaGraphy Then Continue For
                '--------------
                If OverlayClass.IsOnObjPath(crossgirder.AreaGraphics, basePo) Then
                    If startRes = True Then
                        g_PoBasePoCollen.Add(crossgirder)
                    End If
                ElseIf OverlayClass.IsOnObjPath(crossgirder.AreaGraphics, basePt) Then
                    If endRes = True Then
                        g_PtBasePtCollen.Add(crossgirder)
                    End If
                Else

                    If LayerObjectClass.IsVisible(crossgirder.AreaGraphics, basePo) Then
                        If startRes = True Then
                            g_PoBasePoCollen.Add(crossgirder)
                        End If
                    ElseIf LayerObjectClass.IsVisible(crossgirder.AreaGraphics, basePt) Then
                        If endRes = True Then
                            g_PtBasePtCollen.Add(crossgirder)
                        End If
                    End If
                End If
            End If

        Next
        '确保直交处理方式
        If startRes = False Then
            g_PoBasePoCollen.Clear()
        End If
        If endRes = False Then
            g_PtBasePtCollen.Clear()
        End If
        ' When neither end has a candidate, the original line is returned rather than a rebuilt
        ' one.
        If g_PoBasePoCollen.Count = 0 AndAlso g_PtBasePtCollen.Count = 0 Then Return LineGraphics
        Dim poBase As PointDouble = New PointDouble()
        Dim ptBase As PointDouble = New PointDouble()
        '求起点和终点的交叉点
        If g_PoBasePoCollen.Count > 0 Then
            '在柱的交点上加延长线
            If poleObjs IsNot Nothing AndAlso poleObjs.Length > 0 Then
                For Each poleObj As GraphicsBlock In poleObjs
                    If LayerObjectClass.IsVisible(poleObj, basePo) OrElse OverlayClass.IsOnObjPath(poleObj, basePo) Then
                        poBase = basePo
                        Exit For
                    End If

                Next
            End If
            ' Picks the widest candidate as maxGirder. maxWidth starts at Integer.MinValue, so the
            ' first candidate always sets it. For an equal-height candidate where IsBigger(Me, c,
            ' False) holds, a lone candidate leaves maxGirder Nothing. With other candidates, the
            ' running choice is reset only when every other entry is this beam or c itself.
            If ComponentMath.IsPtDblNothing(poBase) Then
                Dim maxGirder As BaseGirderCptInfo = Nothing
                Dim maxWidth As Integer = Integer.MinValue
                '------------------自己可能包括比自己更宽的构件 选择大的
                For Each c As BaseGirderCptInfo In g_PoBasePoCollen
                    If Me.Height = c.Height AndAlso GirderLineCptInfo.IsBigger(Me, c, False) Then
                        If g_PoBasePoCollen.Count = 1 Then
                            maxGirder = Nothing
                            maxWidth = Integer.MinValue
                            Exit For
                        End If
                        Dim weather As Boolean = False
                        For Each c1 As BaseGirderCptInfo In g_PoBasePoCollen
                            If c1.Id = Me.Id OrElse c1.Id = c.Id Then Continue For
                            Dim lineGraphy As GraphicsBlock = c1.LineGraphics
                            weather = True
                            Exit For
                        Next
                        If Not weather Then
                            maxGirder = Nothing
                            maxWidth = Integer.MinValue
                        End If
                    End If
                    If maxWidth < c.Width Then
                        ' The width is rounded with CInt for the comparison. For example, 250.5
                        ' becomes 250 under round-half-to-even.
                        maxWidth = CInt(c.Width)
                        maxGirder = c
                    End If
                Next

                If maxGirder Is Nothing Then
                    poBase = basePo
                Else
                    '延长给定位线
                    Dim angle As Double = ComponentMath.GetLineAngle(basePt, basePo)
                    Dim exBasePt As PointDouble = ComponentMath.GetExtendPt(basePt, basePo, 3000)
                    Dim offsetLength As Double = 0
                    If Not ComponentMath.IsPtDblNothing(exBasePt) Then
                        Dim exLineGraphy As GraphicsBlock = LayerObjectClass.ConstructGraphy(basePt, exBasePt)
                        If exLineGraphy IsNot Nothing Then
                            Dim OverObj1Graphy() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(PubModule.CadObj, exLineGraphy, maxGirder.AreaGraphics, OverObj1Graphy)
                            ' When clipping returns nothing, the fallback is the perpendicular
                            ' distance from basePo to the widest beam's side edge that does not
                            ' overlap this outline. That distance is applied along the line angle.
                            If OverObj1Graphy Is Nothing Then
                                offsetLength = GetGirderExtendLength(maxGirder, maxWidth, Me.AreaGraphics, basePo)
                            Else
                                Dim extendGraphy1 As GraphicsBlock = OverObj1Graphy(0) '只取一个元素
                                If extendGraphy1 Is Nothing Then
                                    offsetLength = GetGirderExtendLength(maxGirder, maxWidth, Me.AreaGraphics, basePo)
                                Else
                                    Dim pt1 As PointDouble = New PointDouble()
                                    Dim pt2 As PointDouble = New PointDouble()
                                    extendGraphy1.GetBegEndPoint(pt1, pt2)
                                    If LayerObjectClass.IsVisible(Me.AreaGraphics, pt1) OrElse ComponentMath.IsSamePoint(pt1, basePo) Then
                                        poBase = pt2
                                    Else
                                        poBase = pt1
                                    End If
                                End If
                            End If
                        Else
                            offsetLength = GetGirderExtendLength(maxGirder, maxWidth, Me.AreaGraphics, basePo)
                        End If
                    Else
                        offsetLength = GetGirderExtendLength(maxGirder, maxWidth, Me.AreaGraphics, basePo)
                    End If
                    If ComponentMath.IsPtDblNothing(poBase) Then
                        ' A fallback distance of zero keeps the start at basePo.
                        If offsetLength = 0 Then
                            poBase = basePo
                        Else
                            poBase = ComponentMath.GetExtendPt(basePo, angle, offsetLength)
                        End If
                    End If
                End If
            End If
        Else
            poBase = basePo

        End If
        ' The end side mirrors the start side. It uses the same column, widest-beam and clipping
        ' steps, with basePo and basePt swapped.
        If g_PtBasePtCollen.Count > 0 Then
            '在柱的交点上加延长线
            If poleObjs IsNot Nothing AndAlso poleObjs.Length > 0 Then
                For Each poleObj As GraphicsBlock In poleObjs
                    If LayerObjectClass.IsVisible(poleObj, basePt) OrElse OverlayClass.IsOnObjPath(poleObj, basePt) Then
                        ptBase = basePt
                        Exit For
                    End If

                Next
            End If
            If ComponentMath.IsPtDblNothing(ptBase) Then
                Dim maxGirder As BaseGirderCptInfo = Nothing
                Dim maxWidth As Integer = Integer.MinValue
                For Each c As BaseGirderCptInfo In g_PtBasePtCollen
                    If Me.Height = c.Height AndAlso GirderLineCptInfo.IsBigger(Me, c, False) Then

                        If g_PtBasePtCollen.Count = 1 Then
                            maxGirder = Nothing
                            maxWidth = Integer.MinValue
                            Exit For
                        End If
                        Dim weather As Boolean = False
                        For Each c1 As BaseGirderCptInfo In g_PtBasePtCollen
                            If c1.Id = Me.Id OrElse c1.Id = c.Id Then Continue For
                            Dim lineGraphy As GraphicsBlock = c1.LineGraphics
                            weather = True
                            Exit For
                        Next
                        If Not weather Then
                            maxGirder = Nothing
                            maxWidth = Integer.MinValue
                        End If
                    End If
                    If maxWidth < c.Width Then
                        maxWidth = CInt(c.Width)
                        maxGirder = c
                    End If
                Next
                If maxGirder Is Nothing Then
                    ptBase = basePt
                Else
                    '延长给定位线
                    Dim angle As Double = ComponentMath.GetLineAngle(basePo, basePt)
                    Dim exBasePt As PointDouble = ComponentMath.GetExtendPt(basePo, basePt, 3000)
                    Dim offsetLength As Double = 0
                    If Not ComponentMath.IsPtDblNothing(exBasePt) Then

                        Dim exLineGraphy As GraphicsBlock = LayerObjectClass.ConstructGraphy(basePo, exBasePt)
                        If exLineGraphy IsNot Nothing Then
                            Dim OverObj1Graphy() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(PubModule.CadObj, exLineGraphy, maxGirder.AreaGraphics, OverObj1Graphy)
                            If OverObj1Graphy Is Nothing Then
                                offsetLength = GetGirderExtendLength(maxGirder, maxWidth, Me.AreaGraphics, basePt)
                            Else
                                Dim extendGraphy1 As GraphicsBlock = OverObj1Graphy(0) '只取一个元素
                                If extendGraphy1 Is Nothing Then
                                    offsetLength = GetGirderExtendLength(maxGirder, maxWidth, Me.AreaGraphics, basePt)
                                Else
                                    Dim pt1 As PointDouble = New PointDouble()
                                    Dim pt2 As PointDouble = New PointDouble()
                                    extendGraphy1.GetBegEndPoint(pt1, pt2)
                                    If LayerObjectClass.IsVisible(Me.AreaGraphics, pt1) OrElse ComponentMath.IsSamePoint(pt1, basePt) Then
                                        ptBase = pt2
                                    Else
                                        ptBase = pt1
                                    End If
                                End If
                            End If
                        Else
                            offsetLength = GetGirderExtendLength(maxGirder, maxWidth, Me.AreaGraphics, basePt)
                        End If

                    Else
                        offsetLength = GetGirderExtendLength(maxGirder, maxWidth, Me.AreaGraphics, basePt)
                    End If
                    If ComponentMath.IsPtDblNothing(ptBase) Then
                        If offsetLength = 0 Then
                            ptBase = basePt
                        Else
                            ptBase = ComponentMath.GetExtendPt(basePt, angle, offsetLength)
                        End If
                    End If
                End If
            End If
        Else
            ptBase = basePt
        End If
        ' ConstructGraphy builds the straight result from the two points chosen above.
        Return LayerObjectClass.ConstructGraphy(poBase, ptBase)
    End Function

    ''' <summary>
    ''' 获取延长后的梁定位线始末点
    ''' </summary>
    ''' <param name="CrossGirders">交叉梁 可能包含自身 在计算时排除</param>
    ''' <returns>构建好的定位线</returns>
    ''' <remarks>
    ''' 使用范围：满足梁端点直交的才进行延长，延长后的长度为最长的一根交叉梁宽度的一半，且延长线要在所有交叉梁区域内（剔除墙 ）
    ''' 注意事项： 该构件必须是实际生成的实体构件，不能是外界传入的实体构件数据。原因：在求实体交叉时只调用实体构件的区域和位置线
    '''            去求得每个所需的区域.
    ''' </remarks>
    Public Function GetExtendGirderLocation(Of T As BaseGirderCptInfo)(ByVal CrossGirders As List(Of T)) As GraphicsBlock
        ' Has no arc or IsLineCpt guard. Each end is measured with the intersection-based
        ' GetGirderExtendLength and keeps the largest length over all the crossing beams. A taller
        ' beam at an end blocks that end for good.
        If LineGraphics Is Nothing OrElse CrossGirders Is Nothing OrElse CrossGirders.Count = 0 Then Return Me.LineGraphics
        Dim basePo As PointDouble = New PointDouble()
        Dim basePt As PointDouble = New PointDouble()
        Me.LineGraphics.GetBegEndPoint(basePo, basePt)
        '如果没区域 则不延长
        If Me.AreaGraphics Is Nothing Then Return Me.LineGraphics
        '保存梁的左右延长范围
        Dim PoExtendLength As Double = 0 '延长偏移量
        Dim PoExtend As Boolean = True  '是否延长
        Dim PtExtendLength As Double = 0   '延长偏移量
        Dim PtExtend As Boolean = True
        For Each other As BaseGirderCptInfo In CrossGirders
            ' A candidate must have a different Id, overlap in space and in plan, have both
            ' graphics, and not be parallel to this beam's line.
            If Me.Id = other.Id Then Continue For
            '判断梁和位置线相交的梁在平面上是否有交叉
            If Not Me.IsCross(other, 0) Then Continue For
            '偏移图形为空
            If other.AreaGraphics Is Nothing OrElse other.LineGraphics Is Nothing Then Continue For
            '判断交叉构件在平面上是否有交叉
            If Not OverlayClass.IsOverGraphy(Me.AreaGraphics, other.AreaGraphics) Then Continue For
            Dim otherBasePo As PointDouble = New PointDouble()
            Dim otherBasePt As PointDouble = New PointDouble()
            other.LineGraphics.GetBegEndPoint(otherBasePo, otherBasePt)
            '判断构件是否平行
            If ComponentMath.IsParallel(basePo, basePt, otherBasePo, otherBasePt) Then Continue For
            '判断定位线压在区域上 如果不是则 需要将定位线截短
            If OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, other.AreaGraphics) Then
                '起点再区域上
                If LayerObjectClass.IsVisible(other.AreaGraphics, basePo) AndAlso Not OverlayClass.IsOnObjPath(other.AreaGraphics, basePo) Then
                    If PoExtend Then
                        ' Once a taller beam has blocked an end, later lower beams add no length,
                        ' because PoExtend stays false.
                        If other.Height > Me.Height Then
                            '高度大的构件在自己的端头则自身不延长
                            PoExtend = False
                        Else
                            ' Argument order matters. The distance is measured from the first
                            ' point, so the start side passes (basePo, basePt) and the end side
                            ' passes (basePt, basePo).
                            Dim GetGirderExtendLengthTemp As Double = Me.GetGirderExtendLength(basePo, basePt, other)
                            If PoExtendLength < GetGirderExtendLengthTemp Then
                                '保存最大延长量
                                PoExtendLength = GetGirderExtendLengthTemp
                            End If
                        End If
                    End If

                Else
                    If ComponentMath.IsSamePoint(basePo, otherBasePo) OrElse ComponentMath.IsSamePoint(basePo, otherBasePt) Then
                        '起点在端点上
                        If PoExtend Then
                            If other.Height > Me.Height Then
                                '高度大的构件在自己的端头则自身不延长
                                PoExtend = False
                            Else
                                Dim GetGirderExtendLengthTemp As Double = Me.GetGirderExtendLength(basePo, basePt, other)
                                If PoExtendLength < GetGirderExtendLengthTemp Then
                                    '保存最大延长量
                                    PoExtendLength = GetGirderExtendLengthTemp
                                End If
                            End If
                        End If
                    End If
                End If
                '终点在区域上
                If LayerObjectClass.IsVisible(other.AreaGraphics, basePt) AndAlso Not OverlayClass.IsOnObjPath(other.AreaGraphics, basePt) Then
                    '终点在区域上
                    If PtExtend Then
                        If other.Height > Me.Height Then
                            '高度大的构件在自己的端头则自身不延长
                            PtExtend = False
                        Else
                            Dim GetGirderExtendLengthTemp As Double = Me.GetGirderExtendLength(basePt, basePo, other)
                            If PtExtendLength < GetGirderExtendLengthTemp Then
                                '保存最大延长量
                                PtExtendLength = GetGirderExtendLengthTemp
                            End If
                        End If
                    End If
                Else
                    If ComponentMath.IsSamePoint(basePt, otherBasePo) OrElse ComponentMath.IsSamePoint(basePt, otherBasePt) Then
                        '终点在端点上
                        If PtExtend Then
                            If other.Height > Me.Height Then
                                '高度大的构件在自己的端头则自身不延长
                                PtExtend = False
                            Else
                                Dim GetGirderExtendLengthTemp As Double = Me.GetGirderExtendLength(basePt, basePo, other)
                                If PtExtendLength < GetGirderExtendLengthTemp Then
                                    '保存最大延长量
                                    PtExtendLength = GetGirderExtendLengthTemp
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        '将定位线进行裁剪
        Dim tempGras As GraphicsBlock = Nothing
        Dim ipoint As PointDouble = basePo
        Dim ipoint1 As PointDouble = basePt
        ' An end that is allowed but has zero length still goes through GetExtendPt. A blocked end
        ' keeps its original point.
        If PoExtend Then
            Dim angle As Double = ComponentMath.GetLineAngle(basePo, basePt)
            ipoint = ComponentMath.GetExtendPt(basePo, angle, PoExtendLength)
        End If
        If PtExtend Then
            Dim angle As Double = ComponentMath.GetLineAngle(basePt, basePo)
            ipoint1 = ComponentMath.GetExtendPt(basePt, angle, PtExtendLength)
        End If

        ' A straight line is rebuilt from the moved points. An arc is rebuilt from the centre and
        ' radius of its bounding rectangle, with angles of 360 minus its end angle and 360 minus
        ' its start angle, so the computed lengths are not applied to arcs. Any other line type
        ' returns Nothing.
        If TypeOf Me.LineGraphics Is PolyLineBlock Then
            tempGras = LayerObjectClass.ConstructGraphy(ipoint, ipoint1)
        ElseIf TypeOf Me.LineGraphics Is ArcBlock Then
            Dim radius As Double = ComponentMath.GetRadiusByMbr(Me.LineGraphics.DblMbr)
            Dim originpt As PointDouble = ComponentMath.GetOriginPtByMbr(Me.LineGraphics.DblMbr)
            Dim qibuangle As Double = 360 - CType(Me.LineGraphics, ArcBlock).EndAng
            Dim zhongzhiangle As Double = 360 - CType(Me.LineGraphics, ArcBlock).StartAng
            tempGras = LayerObjectClass.ConstructGraphy1(originpt, radius, qibuangle, zhongzhiangle)
        End If
        Return tempGras
    End Function

    ''' <summary>
    ''' 获取延长后的梁定位线
    ''' </summary>
    ''' <param name="CrossGirder">交叉梁 可能包含自身 在计算时排除</param>
    ''' <returns>构建好的定位线</returns>
    ''' <remarks>
    ''' 使用范围：满足梁端点直交的才进行延长，延长的长度 自身和交叉构件的宽度的一半，
    '''           且延长线要在所有交叉梁区域内（剔除墙 ）
    ''' 注意事项： 该构件必须是实际生成的实体构件，不能是外界传入的实体构件数据。原因：在求实体交叉时只调用实体构件的区域和位置线
    '''            去求得每个所需的区域.
    ''' </remarks>
    Public Function GetExtendGirderLocation(ByVal poleObjs() As GraphicsBlock, ByVal CrossGirder As BaseGirderCptInfo) As GraphicsBlock
        ' Single-beam version with extra rules: the IsLL pairing of the two types, an IsBigger
        ' tie-break at equal height when the ends coincide, and columns that cancel extension at
        ' an end. For line types other than polyline or arc, it returns the original line.
        If Me.LineGraphics Is Nothing OrElse CrossGirder Is Nothing Then Return Me.LineGraphics
        Dim basePo As PointDouble = New PointDouble()
        Dim basePt As PointDouble = New PointDouble()
        Me.LineGraphics.GetBegEndPoint(basePo, basePt)
        '如果没区域 则不延长
        If Me.AreaGraphics Is Nothing Then Return Me.LineGraphics
        '保存梁的左右延长范围
        Dim PoExtendLength As Double = 0 '延长偏移量
        Dim PoExtend As Boolean = True  '是否延长
        Dim PtExtendLength As Double = 0   '延长偏移量
        Dim PtExtend As Boolean = True
        ' Every early return below gives back the unchanged line: no spatial crossing, missing
        ' graphics, no plan overlap, or parallel lines.
        Dim CrossGirderNo As Boolean = Me.IsCross(CrossGirder, 0)
        If Not CrossGirderNo Then Return LineGraphics
        If CrossGirder.AreaGraphics Is Nothing OrElse CrossGirder.LineGraphics Is Nothing Then Return LineGraphics '偏移图形为空
        '判断交叉构件在平面上是否有交叉
        If Not OverlayClass.IsOverGraphy(Me.AreaGraphics, CrossGirder.AreaGraphics) Then Return Me.LineGraphics
        Dim otherBasePo As PointDouble = New PointDouble()
        Dim otherBasePt As PointDouble = New PointDouble()
        CrossGirder.LineGraphics.GetBegEndPoint(otherBasePo, otherBasePt)
        '判断构件是否平行
        If ComponentMath.IsParallel(basePo, basePt, otherBasePo, otherBasePt) Then Return Me.LineGraphics
        Dim judger As Judgement = New Judgement()
        '该梁是连梁时为true否则是悬臂梁
        Dim IsLL As Boolean = judger.IsLL(Me.Type)
        '交叉梁是连梁时为true否则是悬臂梁
        Dim IsGirderLL As Boolean = judger.IsLL(CrossGirder.Type)
        ' isGLdL is set when this beam's type passes IsLL and the crossing beam's type does not.
        ' In that case height is ignored and the end extends. When only the crossing beam's type
        ' passes, the line is returned unchanged.
        Dim isGLdL As Boolean = False '该梁是连梁且交叉梁是悬挑梁
        If IsGirderLL Then
            '交叉梁是连梁
            If Not IsLL Then
                '该梁是悬排梁 则不延长
                Return Me.LineGraphics
            Else
                '该梁连梁 交叉梁连梁 进行延长
            End If
        Else
            '交叉梁是悬排
            If IsLL Then
                '该梁是连梁
                isGLdL = True
            End If
        End If
        '判断定位线压在区域上 如果不是则 需要将定位线截短
        If OverlayClass.IsLineOverAreaGraphy(Me.LineGraphics, CrossGirder.AreaGraphics) Then
            '起点再区域上
            If LayerObjectClass.IsVisible(CrossGirder.AreaGraphics, basePo) AndAlso Not OverlayClass.IsOnObjPath(CrossGirder.AreaGraphics, basePo) Then
                If PoExtend Then
                    If isGLdL Then
                        ' Half the crossing width only decides whether to update the length. The
                        ' stored length is then replaced by GetGirderExtendLength. For a crossing
                        ' beam centred on the end, that returns the same half width, for example
                        ' 150 for a beam 300 wide.
                        If PoExtendLength < CrossGirder.Width / 2 Then
                            PoExtendLength = CrossGirder.Width / 2
                            '保存最大延长量
                            PoExtendLength = Me.GetGirderExtendLength(basePo, basePt, CrossGirder)
                        End If
                    Else
                        ' For an end strictly inside the crossing outline, equal height already
                        ' blocks. Comparing the Boolean result with True does not change it.
                        If CrossGirder.Height >= Me.Height = True Then
                            '高度大的构件在自己的端头则自身不延长
                            PoExtend = False
                        Else
                            If PoExtendLength < CrossGirder.Width / 2 Then
                                PoExtendLength = CrossGirder.Width / 2
                                '保存最大延长量
                                PoExtendLength = Me.GetGirderExtendLength(basePo, basePt, CrossGirder)
                            End If
                        End If
                    End If
                End If

            Else
                If ComponentMath.IsSamePoint(basePo, otherBasePo) OrElse ComponentMath.IsSamePoint(basePo, otherBasePt) Then
                    '起点在端点上
                    If PoExtend Then
                        If isGLdL Then
                            If PoExtendLength < CrossGirder.Width / 2 Then
                                PoExtendLength = CrossGirder.Width / 2
                                '保存最大延长量
                                PoExtendLength = Me.GetGirderExtendLength(basePo, basePt, CrossGirder)
                            End If
                        Else
                            ' At a shared end point, equal height is settled by
                            ' IsBigger(CrossGirder, Me, False). The end extends only when that
                            ' call returns true, and a lower crossing beam always lets it extend.
                            If CrossGirder.Height > Me.Height Then
                                '高度大的构件在自己的端头则自身不延长
                                PoExtend = False

                            ElseIf CrossGirder.Height = Me.Height Then
                                If GirderLineCptInfo.IsBigger(CrossGirder, Me, False) Then
                                    If PoExtendLength < CrossGirder.Width / 2 Then
                                        PoExtendLength = CrossGirder.Width / 2
                                        '保存最大延长量
                                        PoExtendLength = Me.GetGirderExtendLength(basePo, basePt, CrossGirder)
                                    End If

                                Else
                                    PoExtend = False
                                End If
                            Else
                                If PoExtendLength < CrossGirder.Width / 2 Then
                                    PoExtendLength = CrossGirder.Width / 2
                                    '保存最大延长量
                                    PoExtendLength = Me.GetGirderExtendLength(basePo, basePt, CrossGirder)
                                End If
                            End If
                        End If

                    End If
                End If
            End If
            '终点在区域上
            If LayerObjectClass.IsVisible(CrossGirder.AreaGraphics, basePt) AndAlso Not OverlayClass.IsOnObjPath(CrossGirder.AreaGraphics, basePt) Then
                '终点在区域上
                If PtExtend Then
                    If isGLdL Then
                        If PtExtendLength < CrossGirder.Width / 2 Then
                            PtExtendLength = CrossGirder.Width / 2
                            '保存最大延长量
                            PtExtendLength = Me.GetGirderExtendLength(basePt, basePo, CrossGirder)
                        End If
                    Else
                        ' Same rule as the start: equal or greater height blocks an end that lies
                        ' inside the crossing outline.
                        If CrossGirder.Height >= Me.Height Then
                            PtExtend = False
                        Else
                            If PtExtendLength < CrossGirder.Width / 2 Then
                                PtExtendLength = CrossGirder.Width / 2
                                '保存最大延长量
                                PtExtendLength = Me.GetGirderExtendLength(basePt, basePo, CrossGirder)
                            End If
                        End If

                    End If
                End If
            Else
                If ComponentMath.IsSamePoint(basePt, otherBasePo) OrElse ComponentMath.IsSamePoint(basePt, otherBasePt) Then
                    '终点在端点上
                    If PtExtend Then
                        If isGLdL Then
                            If PtExtendLength < CrossGirder.Width / 2 Then
                                PtExtendLength = CrossGirder.Width / 2
                                '保存最大延长量
                                PtExtendLength = Me.GetGirderExtendLength(basePt, basePo, CrossGirder)
                            End If
                        Else
                            If CrossGirder.Height > Me.Height Then
                                '高度大的构件在自己的端头则自身不延长
                                PtExtend = False

                            ElseIf CrossGirder.Height = Me.Height Then
                                If GirderLineCptInfo.IsBigger(CrossGirder, Me, False) Then
                                    If PtExtendLength < CrossGirder.Width / 2 Then
                                        PtExtendLength = CrossGirder.Width / 2
                                        '保存最大延长量
                                        PtExtendLength = Me.GetGirderExtendLength(basePt, basePo, CrossGirder)
                                    End If

                                Else
                                    PtExtend = False
                                End If
                            Else
                                If PtExtendLength < CrossGirder.Width / 2 Then
                                    PtExtendLength = CrossGirder.Width / 2
                                    '保存最大延长量
                                    PtExtendLength = Me.GetGirderExtendLength(basePt, basePo, CrossGirder)
                                End If

                            End If
                        End If
                    End If
                End If
            End If
        End If
        '判断柱子
        If poleObjs IsNot Nothing Then
            ' Columns are checked last and override any extension. A column that contains or
            ' touches an end keeps it at its original point, even after a length was computed.
            For Each poleobject As GraphicsBlock In poleObjs
                If LayerObjectClass.IsVisible(poleobject, basePo) OrElse OverlayClass.IsOnObjPath(poleobject, basePo) Then
                    PoExtend = False
                End If
                If LayerObjectClass.IsVisible(poleobject, basePt) OrElse OverlayClass.IsOnObjPath(poleobject, basePt) Then
                    PtExtend = False
                End If
            Next
        End If

        '将定位线进行裁剪
        Dim ipoint As PointDouble = basePo
        Dim ipoint1 As PointDouble = basePt
        If PoExtend Then
            Dim angle As Double = ComponentMath.GetLineAngle(basePo, basePt)
            ipoint = ComponentMath.GetExtendPt(basePo, angle, PoExtendLength)
        End If
        If PtExtend Then
            Dim angle As Double = ComponentMath.GetLineAngle(basePt, basePo)
            ipoint1 = ComponentMath.GetExtendPt(basePt, angle, PtExtendLength)
        End If

        ' Same rebuild as the list version. An arc keeps its original span, and any other line
        ' type returns the original line.
        If TypeOf Me.LineGraphics Is PolyLineBlock Then
            Return LayerObjectClass.ConstructGraphy(ipoint, ipoint1)
        ElseIf TypeOf Me.LineGraphics Is ArcBlock Then
            Dim radius As Double = ComponentMath.GetRadiusByMbr(Me.LineGraphics.DblMbr)
            Dim originpt As PointDouble = ComponentMath.GetOriginPtByMbr(Me.LineGraphics.DblMbr)
            Dim qibuangle As Double = 360 - CType(Me.LineGraphics, ArcBlock).EndAng
            Dim zhongzhiangle As Double = 360 - CType(Me.LineGraphics, ArcBlock).StartAng
            Return LayerObjectClass.ConstructGraphy1(originpt, radius, qibuangle, zhongzhiangle)
        End If
        Return Me.LineGraphics

    End Function
    ''' <summary>
    ''' Returns the outline edges that are not parallel to the location line, which for a
    ''' rectangular band are the two end edges. It returns Nothing when the outline is missing, and
    ''' an empty list for outline types other than polyline or union.
    ''' </summary>
    Public Function GetNotParallelEdges1() As List(Of GraphicsBlock)
        Dim coll As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
        If Me.AreaGraphics Is Nothing Then Return Nothing
        If TypeOf Me.AreaGraphics Is PolyLineBlock Then
            '----------如果区域类型为CadLib.CurveBlock.PolyLineBlock 则取出线段和圆弧
            Dim polyLine As PolyLineBlock = DirectCast(Me.AreaGraphics, PolyLineBlock)
            Dim lineGraphy As GraphicsBlock = Nothing
            ' The last iteration closes back to ps(0) instead of running to the final point. For a
            ' rectangle stored as five points with ps(4) equal to ps(0), the edges are 0-1, 1-2,
            ' 2-3 and 3-0.
            For i As Integer = 0 To polyLine.ps.Length - 2
                If i < polyLine.ps.Length - 2 Then
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(i + 1))
                Else
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(0))

                End If
                If LayerObjectClass.IsParallelObj(lineGraphy, Me.LineGraphics) = False Then
                    coll.Add(lineGraphy)
                End If
            Next

        ElseIf TypeOf Me.AreaGraphics Is UnionBlock Then
            Dim union As UnionBlock = DirectCast(Me.AreaGraphics, UnionBlock)
            ' A union outline already holds separate edges, so each one is tested as it is.
            For Each edge As GraphicsBlock In union.data
                If LayerObjectClass.IsParallelObj(edge, Me.LineGraphics) = False Then
                    coll.Add(edge)
                End If

            Next

        End If
        Return coll
    End Function
    ''' <summary>
    ''' Same as the version without parameters, but for the given outline. Parallelism is still
    ''' judged against this beam's own location line.
    ''' </summary>
    Public Function GetNotParallelEdges1(ByVal AreaGraphics As GraphicsBlock) As List(Of GraphicsBlock)
        Dim coll As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
        If AreaGraphics Is Nothing Then Return Nothing
        If TypeOf AreaGraphics Is PolyLineBlock Then
            '----------如果区域类型为CadLib.CurveBlock.PolyLineBlock 则取出线段和圆弧
            Dim polyLine As PolyLineBlock = DirectCast(AreaGraphics, PolyLineBlock)
            Dim lineGraphy As GraphicsBlock = Nothing
            For i As Integer = 0 To polyLine.ps.Length - 2
                If i < polyLine.ps.Length - 2 Then
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(i + 1))
                Else
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(0))

                End If
                If LayerObjectClass.IsParallelObj(lineGraphy, Me.LineGraphics) = False Then
                    coll.Add(lineGraphy)
                End If
            Next

        ElseIf TypeOf AreaGraphics Is UnionBlock Then
            Dim union As UnionBlock = DirectCast(AreaGraphics, UnionBlock)
            For Each edge As GraphicsBlock In union.data
                If LayerObjectClass.IsParallelObj(edge, Me.LineGraphics) = False Then
                    coll.Add(edge)
                End If

            Next
        End If
        Return coll
    End Function

    ''' <summary>
    ''' Array form of GetNotParallelEdges1. ReDim Preserve grows the array by one for each edge
    ''' kept. Nothing is returned, rather than an empty array, when no edge qualifies.
    ''' </summary>
    Public Function GetNotParallelEdges2() As GraphicsBlock()
        Dim listedgered() As GraphicsBlock = Nothing
        If Me.AreaGraphics Is Nothing Then Return Nothing
        If TypeOf Me.AreaGraphics Is PolyLineBlock Then
            '----------如果区域类型为CadLib.CurveBlock.PolyLineBlock 则取出线段和圆弧
            Dim polyLine As PolyLineBlock = DirectCast(Me.AreaGraphics, PolyLineBlock)
            Dim lineGraphy As GraphicsBlock = Nothing
            For i As Integer = 0 To polyLine.ps.Length - 2
                If i < polyLine.ps.Length - 2 Then
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(i + 1))
                Else
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(0))

                End If
                If LayerObjectClass.IsParallelObj(lineGraphy, Me.LineGraphics) = False Then
                    If listedgered Is Nothing Then
                        ReDim Preserve listedgered(0)
                    Else
                        ReDim Preserve listedgered(listedgered.Length)
                    End If
                    listedgered(listedgered.Length - 1) = lineGraphy
                End If
            Next

        ElseIf TypeOf Me.AreaGraphics Is UnionBlock Then
            Dim union As UnionBlock = DirectCast(Me.AreaGraphics, UnionBlock)
            For Each edge As GraphicsBlock In union.data
                If LayerObjectClass.IsParallelObj(edge, Me.LineGraphics) = False Then
                    If listedgered Is Nothing Then
                        ReDim Preserve listedgered(0)
                    Else
                        ReDim Preserve listedgered(listedgered.Length)
                    End If
                    listedgered(listedgered.Length - 1) = edge
                End If

            Next

        End If
        Return listedgered
    End Function
    ''' <summary>
    ''' Same as the parameterless array form, but for the given outline, still compared with this
    ''' beam's line.
    ''' </summary>
    Public Function GetNotParallelEdges2(ByVal AreaGraphics As GraphicsBlock) As GraphicsBlock()
        Dim listedgered() As GraphicsBlock = Nothing
        If AreaGraphics Is Nothing Then Return Nothing
        If TypeOf AreaGraphics Is PolyLineBlock Then
            '----------如果区域类型为CadLib.CurveBlock.PolyLineBlock 则取出线段和圆弧
            Dim polyLine As PolyLineBlock = DirectCast(AreaGraphics, PolyLineBlock)
            Dim lineGraphy As GraphicsBlock = Nothing
            For i As Integer = 0 To polyLine.ps.Length - 2
                If i < polyLine.ps.Length - 2 Then
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(i + 1))
                Else
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(0))

                End If
                If LayerObjectClass.IsParallelObj(lineGraphy, Me.LineGraphics) = False Then
                    If listedgered Is Nothing Then
                        ReDim Preserve listedgered(0)
                    Else
                        ReDim Preserve listedgered(listedgered.Length)
                    End If
                    listedgered(listedgered.Length - 1) = lineGraphy
                End If
            Next

        ElseIf TypeOf AreaGraphics Is UnionBlock Then
            Dim union As UnionBlock = DirectCast(AreaGraphics, UnionBlock)
            For Each edge As GraphicsBlock In union.data
                If LayerObjectClass.IsParallelObj(edge, Me.LineGraphics) = False Then
                    If listedgered Is Nothing Then
                        ReDim Preserve listedgered(0)
                    Else
                        ReDim Preserve listedgered(listedgered.Length)
                    End If
                    listedgered(listedgered.Length - 1) = edge
                End If

            Next

        End If
        Return listedgered
    End Function
    ''' <summary>
    ''' Returns the outline edges parallel to the location line, which for a rectangular band are
    ''' its two long sides. GetGirderExtendLength calls it on the crossing beam. It returns Nothing
    ''' when no edge qualifies or when the outline is neither a polyline nor a union.
    ''' </summary>
    Public Function GetSideParallelMidLine() As GraphicsBlock()
        If Me.AreaGraphics Is Nothing Then Return Nothing
        Dim listedgered() As GraphicsBlock = Nothing
        If TypeOf Me.AreaGraphics Is PolyLineBlock Then
            '----------如果区域类型为CadLib.CurveBlock.PolyLineBlock 则取出线段和圆弧
            Dim polyLine As PolyLineBlock = DirectCast(Me.AreaGraphics, PolyLineBlock)
            Dim lineGraphy As GraphicsBlock = Nothing
            ' Same edge walk as GetNotParallelEdges1, keeping only the parallel edges this time.
            For i As Integer = 0 To polyLine.ps.Length - 2
                If i < polyLine.ps.Length - 2 Then
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(i + 1))
                Else
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(0))

                End If
                If LayerObjectClass.IsParallelObj(lineGraphy, Me.LineGraphics) Then
                    If listedgered Is Nothing Then
                        ReDim Preserve listedgered(0)
                    Else
                        ReDim Preserve listedgered(listedgered.Length)
                    End If
                    listedgered(listedgered.Length - 1) = lineGraphy
                End If
            Next
            Return listedgered
        ElseIf TypeOf Me.AreaGraphics Is UnionBlock Then
            Dim union As UnionBlock = DirectCast(Me.AreaGraphics, UnionBlock)
            Dim coll As Collection = New Collection()
            For Each edge As GraphicsBlock In union.data
                If LayerObjectClass.IsParallelObj(edge, Me.LineGraphics) Then
                    If listedgered Is Nothing Then
                        ReDim Preserve listedgered(0)
                    Else
                        ReDim Preserve listedgered(listedgered.Length)
                    End If
                    listedgered(listedgered.Length - 1) = edge
                End If
            Next
            Return listedgered
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same as the version without parameters for a given outline, still judged against this beam's
    ''' line.
    ''' </summary>
    Public Function GetSideParallelMidLine(ByVal AreaGraphics As GraphicsBlock) As GraphicsBlock()
        If AreaGraphics Is Nothing Then Return Nothing
        Dim listedgered() As GraphicsBlock = Nothing
        If TypeOf AreaGraphics Is PolyLineBlock Then
            '----------如果区域类型为CadLib.CurveBlock.PolyLineBlock 则取出线段和圆弧
            Dim polyLine As PolyLineBlock = DirectCast(AreaGraphics, PolyLineBlock)
            Dim lineGraphy As GraphicsBlock = Nothing
            For i As Integer = 0 To polyLine.ps.Length - 2
                If i < polyLine.ps.Length - 2 Then
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(i + 1))
                Else
                    lineGraphy = LayerObjectClass.ConstructGraphy(polyLine.ps(i), polyLine.ps(0))

                End If
                If LayerObjectClass.IsParallelObj(lineGraphy, Me.LineGraphics) Then
                    If listedgered Is Nothing Then
                        ReDim Preserve listedgered(0)
                    Else
                        ReDim Preserve listedgered(listedgered.Length)
                    End If
                    listedgered(listedgered.Length - 1) = lineGraphy
                End If
            Next
            Return listedgered
        ElseIf TypeOf AreaGraphics Is UnionBlock Then
            Dim union As UnionBlock = DirectCast(AreaGraphics, UnionBlock)
            Dim coll As Collection = New Collection()
            For Each edge As GraphicsBlock In union.data
                If LayerObjectClass.IsParallelObj(edge, Me.LineGraphics) Then
                    If listedgered Is Nothing Then
                        ReDim Preserve listedgered(0)
                    Else
                        ReDim Preserve listedgered(listedgered.Length)
                    End If
                    listedgered(listedgered.Length - 1) = edge
                End If
            Next
            Return listedgered
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取梁的延长长度
    ''' </summary>
    ''' <param name="maxWidthGirder">和本构件交叉的最宽的构件</param>
    ''' <param name="maxWidth">要延长的构件长度</param>
    ''' <param name="curAreaGraphy">本构件的区域</param>
    ''' <param name="extendPt">算延长后的梁长度的点</param>
    ''' <returns>梁延长的长度</returns>
    ''' <remarks></remarks>
    Private Function GetGirderExtendLength(ByVal maxWidthGirder As BaseGirderCptInfo, ByVal maxWidth As Double, ByVal curAreaGraphy As GraphicsBlock, ByVal extendPt As PointDouble) As Double
        ' Returns the distance from extendPt to the crossing beam's side edge that is parallel to
        ' its line and does not overlap curAreaGraphy. When several edges qualify the last one
        ' wins, and 0 is returned when none do. Example: for a 300-wide beam whose centreline
        ' passes through extendPt, the far edge is 150 away.
        Dim extendLength As Double = 0.0
        Dim coll As Collection = BaseGraphy.TransAreaobjToLineObj(maxWidthGirder.AreaGraphics)
        For Each edge As GraphicsBlock In coll
            If OverlayClass.IsLineOverAreaGraphy(edge, curAreaGraphy) Then Continue For '判断是否过轮廓
            If LayerObjectClass.IsParallelObj(edge, maxWidthGirder.LineGraphics) Then
                Dim gp1 As PointDouble = New PointDouble()
                Dim gp2 As PointDouble = New PointDouble()
                edge.GetBegEndPoint(gp1, gp2)
                extendLength = ComponentMath.GetPtToLine(gp1, gp2, extendPt)
            End If
        Next
        Return extendLength
    End Function
    ''' <summary>
    ''' 获取梁的延长长度
    ''' </summary>
    '''<param name="beginPt">梁最短长度延长的起点</param>
    '''<param name="endPt">梁最短长度延长的止点</param>
    ''' <param name="crossGirder">交叉梁</param>
    ''' <returns>梁延长的长度</returns>
    ''' <remarks>获取与横梁边平行的中线，中线与梁起止点延长线交点的最大距离即为梁延长长度（以横梁的宽度为基准）</remarks>
    Private Function GetGirderExtendLength(ByVal beginPt As PointDouble, ByVal endPt As PointDouble, ByVal crossGirder As BaseGirderCptInfo) As Double
        ' Returns 0 when the crossing beam has no side edges parallel to its line, so the caller's
        ' end does not move.
        Dim parallelMidLine() As GraphicsBlock = crossGirder.GetSideParallelMidLine()
        If parallelMidLine Is Nothing OrElse parallelMidLine.Length = 0 Then Return 0
        ' This beam's line is written as a*x + b*y + c = 0, with a = end.Y - begin.Y, b = begin.X
        ' - end.X and c = end.X*begin.Y - begin.X*end.Y. Each side edge gets the same form, and
        ' Cramer's rule gives each intersection.
        Dim vectorX As Double = endPt.Y - beginPt.Y
        Dim vectorY As Double = beginPt.X - endPt.X
        Dim constant As Double = endPt.X * beginPt.Y - beginPt.X * endPt.Y
        Dim resultG As PointDouble = New PointDouble()
        Dim maxLength As Double = 0.0

        For Each p_Graphy As GraphicsBlock In parallelMidLine
            Dim p_bPt As PointDouble = New PointDouble()
            Dim p_ePt As PointDouble = New PointDouble()
            p_Graphy.GetBegEndPoint(p_bPt, p_ePt)
            Dim p_vectorX As Double = p_ePt.Y - p_bPt.Y
            Dim p_vectorY As Double = p_bPt.X - p_ePt.X
            Dim p_constant As Double = p_ePt.X * p_bPt.Y - p_bPt.X * p_ePt.Y
            Dim denominator As Double = vectorX * p_vectorY - p_vectorX * vectorY
            Dim result As PointDouble = New PointDouble()
            result.X = (vectorY * p_constant - p_vectorY * constant) / denominator
            result.Y = (constant * p_vectorX - p_constant * vectorX) / denominator
            ' The intersection farthest from endPt is kept, and its distance from beginPt is
            ' returned. Example: begin (0,0), end (1000,0) and side edges x = -150 and x = 150
            ' give distances of 1150 and 850 from the end. (-150,0) is kept and the result is 150.
            Dim p_Length As Double = Math.Sqrt(Math.Pow(result.X - endPt.X, 2) + Math.Pow(result.Y - endPt.Y, 2))
            If p_Length > maxLength Then
                resultG = result
                maxLength = p_Length
            End If
        Next
        Dim girderExtendLength As Double = Math.Sqrt(Math.Pow(resultG.X - beginPt.X, 2) + Math.Pow(resultG.Y - beginPt.Y, 2))
        Return girderExtendLength
    End Function

    ''' <summary>
    ''' Returns True when curPt coincides with either end of the crossing beam's line and that beam
    ''' is at least girderHeight tall. ConstructBigGirderLocationGraphy uses it to keep an end where
    ''' three beams meet.
    ''' </summary>
    Protected Function IsThreeGirderSameEndPoint(ByVal crossGirder As BaseGirderCptInfo, ByVal girderHeight As Integer, ByVal curPt As PointDouble) As Boolean
        Dim crossGirder_bPt As PointDouble = New PointDouble()
        Dim crossGirder_ePt As PointDouble = New PointDouble()
        crossGirder.LineGraphics.GetBegEndPoint(crossGirder_bPt, crossGirder_ePt)
        If ComponentMath.IsSamePoint(curPt, crossGirder_bPt) OrElse ComponentMath.IsSamePoint(curPt, crossGirder_ePt) Then
            If crossGirder.Height >= girderHeight Then Return True
        End If
        Return False
    End Function

#Region "定制类"

    ''' <summary>
    ''' Section parameters read from the Con_Struct_Section JSON for positive codes. Every value is
    ''' a string that the constructor converts with CDbl, and which letters are read depends on the
    ''' section code.
    ''' </summary>
    <DataContract()> _
    Protected Class GirderSectionInfo
        <DataMember()> _
        Public Property K As String

        <DataMember()> _
        Public Property B As String

        <DataMember()> _
        Public Property B1 As String

        <DataMember()> _
        Public Property B2 As String

        <DataMember()> _
        Public Property B3 As String

        <DataMember()> _
        Public Property F As String

        <DataMember()> _
        Public Property T As String

        <DataMember()> _
        Public Property T1 As String

        <DataMember()> _
        Public Property T2 As String

        <DataMember()> _
        Public Property T3 As String

        <DataMember()> _
        Public Property T4 As String

        <DataMember()> _
        Public Property T5 As String

        <DataMember()> _
        Public Property T6 As String

        <DataMember()> _
        Public Property H As String

        <DataMember()> _
        Public Property H1 As String

        <DataMember()> _
        Public Property H2 As String

        <DataMember()> _
        Public Property H3 As String

        <DataMember()> _
        Public Property D As String

        <DataMember()> _
        Public Property U As String

        <DataMember()> _
        Public Property L As String

        <DataMember()> _
        Public Property M As String

        <DataMember()> _
        Public Property RI As String

        <DataMember()> _
        Public Property RJ As String

        <DataMember()> _
        Public Property UA As String

    End Class

    ''' <summary>
    ''' Alternative section format, read for non-positive codes on classes other than architectural
    ''' and structural beams. The constructor converts the width, height and thickness values it
    ''' reads with CDbl.
    ''' </summary>
    <DataContract()> _
    Protected Class GirderArchiSectionInfo

        <DataMember()> _
        Public Property colWidth As System.String

        <DataMember()> _
        Public Property colHeight As System.String

        <DataMember()> _
        Public Property colBottomWidth As System.String

        <DataMember()> _
        Public Property colTopWidth As System.String

        <DataMember()> _
        Public Property colThickness As System.String

        <DataMember()> _
        Public Property colBottomThickness As System.String

        <DataMember()> _
        Public Property colTopThickness As System.String

    End Class
#End Region
End Class
