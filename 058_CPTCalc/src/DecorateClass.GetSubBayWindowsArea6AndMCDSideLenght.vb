' Computes wall-decoration areas for bay windows and measures MCD faces. GetSubBayWindowsArea6
' reads the window's size parameters in millimetres and uses test1 to build plan rectangles around
' the window's location point. For three horizontal bands (the sill top, the sill side and the
' underside), it overlays the rectangle on CurGraphy. Each resulting piece's CalcLen is multiplied
' by the height returned from IsCross for that band and the wall's elevation range. test2 builds a
' six-vertex outline in the same way. GetMCDSideLenght splits a solid against colMCD and converts
' a planar face into area graphics.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Math
Imports ELBERIOGraphy
Imports ELBERIOClass
Imports GraphicsMathLib
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports CptLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


#Region "未调用的函数"
    ''' <summary>
    ''' 获取相关飘窗的扣减面积6(按转折角度，有窗台板忽略，无窗台板减去最大宽度处)
    ''' 有窗帘按窗帘宽度，无窗帘按窗台板宽度
    ''' 台面取参数台面水平长度12
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="bayWindow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function GetSubBayWindowsArea6(ByVal elem As Element, ByVal bayWindow As FamilyInstance) As Double
        ' Running sum of length × height over the three bands. It stays 0 when no band intersects
        ' the wall's z1..z2 range.
        Dim totalArea As Double = 0
        ' Filled by GetWallAbsoluteUDHeight as the wall's lower and upper elevations, in the
        ' integer millimetre units that IsCross compares against.
        Dim z1, z2 As Integer
        z1 = 0
        z2 = 0

        '获取墙体准确的上下标高
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, z1, z2)

        '2.获取飘窗所在墙体的上下标高,并得到墙体的厚度，并与窗台高度比较。
        Dim ptBay As LocationPoint = bayWindow.Location
        Dim lpPanel As Double = 0 '总长
        Dim ppWall2 As Double = 0 '侧墙宽
        Dim lrPanel As Double = 0
        Dim wpPanel As Double = 0
        Dim wpwidth As Double = 0
        Dim wpSucaiB As Double = 0
        Dim xxa As Boolean = False
        Dim curt As Boolean = False
        Dim zpa As Double = 0 '窗台厚

        Dim colHeight As Double = 0


        ' Each dimension is read from the window's type, not the instance, except the total
        ' length, which is read from the instance when the length flag is 1. Values are
        ' converted from Revit's internal feet to millimetres (×304.8) and rounded by CInt to
        ' whole millimetres. For example, 0.5 ft becomes 152.4 and then 152. A missing
        ' parameter leaves its value at 0.
        Dim pLenght As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7072)) '总长
        Dim pCLWidth As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7080)) '侧宽
        Dim pCLWidth2 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7088))  '侧宽2
        Dim pCWidth As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7096)) '窗台板深度
        Dim pCThick As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7106)) '窗台厚
        Dim pCFormW As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7116)) '窗台材料宽度
        Dim pCFormB As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7128)) '窗台材料厚度
        ' When the length flag equals 1, the total length is read from the instance instead of the
        ' type.
        Dim pLenType As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7280))  '长在类型中还是在实例中，1是在实例，0是在类型
        Dim pQKHW As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7156)) '有窗台板
        Dim pQKZD As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7166)) '有窗帘
        Dim pQKZDHD As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7176)) '有挂点
        If Not pLenType Is Nothing AndAlso pLenType.AsInteger = 1 Then
            pLenght = RevitLib.RevitVersionClass.GetElemParameter(bayWindow, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7072)) '总长
        End If
        If Not pLenght Is Nothing Then
            lpPanel = CInt(pLenght.AsDouble * 304.8)
        End If
        If Not pCLWidth Is Nothing Then
            ppWall2 = CInt(pCLWidth.AsDouble * 304.8)
        End If
        If Not pCLWidth2 Is Nothing Then
            Dim lrApanel As Double = CInt(pCLWidth2.AsDouble * 304.8)
        End If
        If Not pCWidth Is Nothing Then
            wpwidth = CInt(pCWidth.AsDouble * 304.8)
        End If
        If Not pCThick Is Nothing Then
            zpa = CInt(pCThick.AsDouble * 304.8)
        End If

        Dim pppBE As Double = 0
        Dim qqqBE As Double = 0
        Dim pQ1 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7186)) 'A1
        Dim pQ2 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7196)) 'B2
        If Not pQ1 Is Nothing Then
            qqqBE = CInt(pQ1.AsDouble * 304.8)
        End If
        If Not pQ2 Is Nothing Then
            pppBE = CInt(pQ2.AsDouble * 304.8)
        End If
        ' A1 and B2 count only as a pair: if either is zero, both become 0. For example, A1 = 100
        ' and B2 = 0 gives 0 for both, so lrPanel is then just the side width ppWall2.
        If pppBE = 0 Or qqqBE = 0 Then
            pppBE = 0
            qqqBE = 0
        End If
        '从窗外皮到窗台板的距离 A1
        lrPanel = qqqBE + ppWall2

        If Not pQKZD Is Nothing Then
            Dim iQKZD As Integer = pQKZD.AsInteger()
            ' CBool maps any nonzero integer to True. The curtain width wpSucaiB is read only when
            ' the curtain flag is set. Otherwise it stays 0, and the top-surface rectangle gets no
            ' left extension.
            curt = CBool(iQKZD)
            If curt Then
                If Not pCFormW Is Nothing Then
                    wpSucaiB = CInt(pCFormW.AsDouble * 304.8)
                End If
            End If
        End If
        ' The material thickness wpPanel, used as the right extension of the top-surface
        ' rectangle, is read only when the hanging-point flag is nonzero.
        If Not pQKZDHD Is Nothing Then
            If pQKZDHD.AsInteger <> 0 Then
                If Not pCFormB Is Nothing Then
                    wpPanel = CInt(pCFormB.AsDouble * 304.8)
                End If
            End If

        End If

        ' xxa gates the side-area band below. Without the sill-board parameter it stays False and
        ' that band is skipped.
        If Not pQKHW Is Nothing Then
            xxa = CBool(pQKHW.AsInteger())
        End If

        Dim hostId = bayWindow.Host
        ' The host wall's thickness in millimetres, not rounded, becomes the depth of every
        ' rectangle. If the host is not a wall, it stays 0 and the rectangles have no depth.
        If Not hostId Is Nothing AndAlso TypeOf (hostId) Is Wall Then
            Dim hostWall = TryCast(hostId, Wall)
            colHeight = CDbl(hostWall.Width * 304.8)
        End If

        '窗台离窗外皮
        Dim lxProjectionD As Double = 0
        Dim tmProjectionD As Double = 0

        Dim pliQKZDCFDZJ As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7206))
        If Not pliQKZDCFDZJ Is Nothing Then
            ' Unlike the type dimensions above, the two projection distances are converted without
            ' CInt rounding.
            lxProjectionD = pliQKZDCFDZJ.AsDouble * 304.8

        End If
        Dim pliQKZDCFDZJ1 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7382))
        If Not pliQKZDCFDZJ1 Is Nothing Then
            tmProjectionD = pliQKZDCFDZJ1.AsDouble * 304.8

        End If

        '窗台面的高度和厚度
        Dim ptY As Double = ptBay.Point.Z * 304.8
        ' Top of the upper band. For example, ptY = 900 and lrPanel = 250 give a band from 900 to
        ' 1150.
        Dim ptY1 As Double = ptY + lrPanel


        '跟着墙体的端线
        '第一步，获取飘窗尺寸
        Dim sa As GraphicsBlock = test1(ptBay, lpPanel, colHeight, wpSucaiB, wpPanel)
        '1.窗台上表面
        Dim Z_wpPanel1 As Double = 0
        ' IsCross receives the wall's range plus the band's upper and lower edges, rounded to
        ' integers. Its output value Z_wpPanel1 is the height that multiplies each piece's length.
        If IsCross(z1, z2, CInt(ptY1), CInt(ptY), Z_wpPanel1) Then
            Dim ResultGraphyGroup As GraphicsBlock() = Nothing
            ' Overlays the window rectangle sa on CurGraphy. When no overlap group is returned,
            ' this band adds nothing.
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, sa, ResultGraphyGroup)
            If (Not ResultGraphyGroup Is Nothing) Then
                For Each subGraphy As GraphicsBlock In ResultGraphyGroup
                    Dim lenght As Double = subGraphy.CalcLen
                    totalArea += (lenght * Z_wpPanel1)
                Next
            End If
        End If

        '2.侧面积
        If xxa Then
            ' The side band runs from the top of the upper band up by the sill depth wpwidth.
            Dim ptY1y As Double = ptY1
            Dim ptY1z As Double = ptY1 + wpwidth
            ' The left extension is the projection tmProjectionD when there is no curtain, and the
            ' curtain width otherwise. The right extension is 0.
            Dim sa1 As GraphicsBlock = test1(ptBay, lpPanel, colHeight, IIf(curt = False, tmProjectionD, wpSucaiB), 0)
            Dim Z_wpPanel2 As Double = 0
            If IsCross(z1, z2, CInt(ptY1z), CInt(ptY1y), Z_wpPanel2) Then
                Dim ResultGraphyGroup2 As GraphicsBlock() = Nothing
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, sa1, ResultGraphyGroup2)
                If (Not ResultGraphyGroup2 Is Nothing) Then
                    For Each subGraphy As GraphicsBlock In ResultGraphyGroup2
                        Dim lenght As Double = subGraphy.CalcLen
                        totalArea += (lenght * Z_wpPanel2)
                    Next
                End If

            End If
        End If

        '3.窗台下平面
        Dim ptY2 As Double = ptY - zpa
        ' The underside band spans the sill thickness below the window point. For example, ptY =
        ' 900 and zpa = 100 give 800 to 900.
        Dim ptY2a As Double = ptY
        ' Same rectangle as the side band, but without a curtain it uses the other projection,
        ' lxProjectionD.
        Dim sb As GraphicsBlock = test1(ptBay, lpPanel, colHeight, IIf(curt = False, lxProjectionD, wpSucaiB), 0)
        Dim Z_wpPanel As Double = 0
        If IsCross(z1, z2, CInt(ptY2a), CInt(ptY2), Z_wpPanel) Then
            Dim ResultGraphyGroup3 As GraphicsBlock() = Nothing
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, sb, ResultGraphyGroup3)
            If (Not ResultGraphyGroup3 Is Nothing) Then
                For Each subGraphy As GraphicsBlock In ResultGraphyGroup3
                    Dim lenght As Double = subGraphy.CalcLen
                    totalArea += (lenght * Z_wpPanel)
                Next
            End If
        End If
        ' Sum of the three bands. A band contributes only when IsCross succeeds and the overlay
        ' yields pieces.
        Return totalArea

    End Function


    ''' <summary>
    ''' Builds a closed rectangle centred on the point in millimetres, then rotates it by the
    ''' point's rotation converted from radians to degrees. For example, length 1800, left 100,
    ''' right 0, depth 200 at the origin give corners (-1000,-100), (900,-100), (900,100),
    ''' (-1000,100) before rotation.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function test1(ByVal point As LocationPoint, ByVal lenght As Double, ByVal wallply As Double, ByVal leftwidth As Double, ByVal rightwidth As Double) As GraphicsBlock
        Dim pointt As New PointDouble(point.Point.X * 304.8, point.Point.Y * 304.8)
        Dim angel As Double = (point.Rotation) / PI * 180
        Dim step1 As Double = lenght / 2
        Dim step2 As Double = wallply / 2
        ' Five slots hold four corners; the last repeats the first so the ring is closed.
        Dim points(4) As PointDouble
        points(0) = New PointDouble(pointt.X - (step1 + leftwidth), pointt.Y - step2)
        points(1) = New PointDouble(points(0).X + (lenght + leftwidth + rightwidth), points(0).Y)
        points(2) = New PointDouble(points(1).X, points(1).Y + wallply)
        points(3) = New PointDouble(points(0).X, points(2).Y)
        points(4) = points(0)
        ' Every vertex is rotated about the same centre pointt, so the shape turns rigidly with
        ' the window.
        For i = 0 To points.Length - 1
            ComponentMath.RotatePoint(points(i), angel, pointt)
        Next
        Return LayerObjectClass.ConstructGraphy(points)
    End Function

    ''' <summary>
    ''' Builds a closed six-vertex outline: one leg of length lenght1 and depth wallply1, plus a
    ''' perpendicular leg of length lenght2 and width wallply2. The mirrored case flips the Y
    ''' directions.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function test2(ByVal point As LocationPoint, ByVal isMirrored As Boolean, ByVal lenght1 As Double, ByVal lenght2 As Double, ByVal holelenght1 As Double, ByVal wallply1 As Double, ByVal wallply2 As Double, ByVal leftwidth As Double, ByVal rightwidth As Double)
        Dim pointt As New PointDouble(point.Point.X * 304.8, point.Point.Y * 304.8)
        Dim angel As Double = (point.Rotation) / PI * 180
        ' For example, lenght1 = 1200 and holelenght1 = 1000 give step1 = 700. Point 2 then lands
        ' at x − 500, which is half the hole length left of the centre, whatever rightwidth is.
        Dim step1 As Double = lenght1 - holelenght1 / 2
        Dim step2 As Double = wallply1 / 2
        Dim points(6) As PointDouble
        ' Mirrored outlines start above the centre line and extend the second leg upward.
        ' Otherwise they start below it and extend the second leg downward.
        If isMirrored Then
            points(0) = New PointDouble(pointt.X + (step1 + rightwidth), pointt.Y + step2)
            points(1) = New PointDouble(points(0).X, points(0).Y - wallply1)
            points(2) = New PointDouble(points(1).X - (lenght1 + rightwidth), points(1).Y)
            points(3) = New PointDouble(points(2).X, points(2).Y + (lenght2 + leftwidth))
            points(4) = New PointDouble(points(3).X + wallply2, points(3).Y)
            ' Returns to the starting Y at the second leg's inner edge, so points 5 and 0 close
            ' the outline along one edge.
            points(5) = New PointDouble(points(4).X, points(0).Y)
            points(6) = points(0)
        Else
            points(0) = New PointDouble(pointt.X + (step1 + rightwidth), pointt.Y - step2)
            points(1) = New PointDouble(points(0).X, points(0).Y + wallply1)
            points(2) = New PointDouble(points(1).X - (lenght1 + rightwidth), points(1).Y)
            points(3) = New PointDouble(points(2).X, points(2).Y - (lenght2 + leftwidth))
            points(4) = New PointDouble(points(3).X + wallply2, points(3).Y)
            points(5) = New PointDouble(points(4).X, points(0).Y)
            points(6) = points(0)
        End If
        For i = 0 To points.Length - 1
            ComponentMath.RotatePoint(points(i), angel, pointt)
        Next
        Return LayerObjectClass.ConstructGraphy(points)
    End Function

#End Region
    ''' <summary>
    ''' 获取MCD和结构的边长和面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="curSolid"></param>
    ''' <param name="curFace"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <param name="countItem"></param>
    ''' <param name="mcdSideFormula"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Sub GetMCDSideLenght(ByVal elem As Element, ByVal curSolid As Solid, ByVal curFace As Face, ByVal col3DCheckId As Collection, ByVal countItem As String, ByRef mcdSideFormula As String)
        Dim tempSolid = curSolid
        Dim mcdCol As Collection = New Collection
        Dim relLine1, relLine2 As Line
        relLine1 = Nothing
        relLine2 = Nothing
        Dim relOrigin As XYZ = Nothing
        Dim relVectorX As XYZ = Nothing
        Dim relVectorY As XYZ = Nothing
        Dim relY As Double = 0
        Dim relX As Double = 0
        Dim xyzRef As String = "MAX" 'MIN/MAX
        Dim axisInfo As New AxisInformation

        Dim soleWithHole As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim addSolidInfo As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim minSolidInfo As List(Of SolidInfo) = New List(Of SolidInfo)


        ' Fills the three SolidInfo lists and mcdCol by intersecting and differencing the solid
        ' with this object's colMCD collection.
        GetInterAndDiffSolidMCD(tempSolid, Me.colMCD, minSolidInfo, soleWithHole, addSolidInfo, mcdCol, False)

        '获取加墙面积，实际上就是FACE的面积
        If TypeOf curFace Is PlanarFace Then
            Dim IsCurrentFaceHorizon = False
            ' A planar face has one normal, so sampling it at UV (0.5, 0.5) stands for the whole
            ' face.
            Dim curNormal = curFace.ComputeNormal(New UV(0.5, 0.5))
            ' The face counts as horizontal when its normal's Z is within PRECISION of +1 or −1,
            ' whether it faces up or down.
            If Math.Abs(curNormal.Z - 1) < PRECISION OrElse Math.Abs(curNormal.Z + 1) < PRECISION Then
                IsCurrentFaceHorizon = True
            End If
            ' The frame is built only when GetRelativeCoordinate succeeds. relX and relY remain 0
            ' when copied into axisInfo.
            If CalcGeometry3D.GetRelativeCoordinate(curFace, relLine1, relLine2, relOrigin, relVectorX, relVectorY, xyzRef) Then
                axisInfo.axisX = relLine1
                axisInfo.axisY = relLine2
                axisInfo.originPt = relOrigin
                axisInfo.vectorX = relVectorX
                axisInfo.vectorY = relVectorY
                axisInfo.yRef = relY
                axisInfo.xRef = relX
                axisInfo.xyzRef = xyzRef


                Dim outGraphies2 As GraphicsWithHole() = Nothing
                ' Horizontal faces are converted directly in plan. Other faces are converted
                ' through the axisInfo frame.
                If IsCurrentFaceHorizon Then
                    CalcTransform.TransformFaceToAreaGraphy(curFace, outGraphies2)
                Else
                    CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, outGraphies2)
                End If

            End If
        End If

    End Sub


End Class
