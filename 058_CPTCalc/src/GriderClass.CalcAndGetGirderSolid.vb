' Computes formwork data for one framing girder and builds the solid that stands for it. Calc
' validates the element, gathers nearby components and filled regions, and works out the girder's
' size, elevations, support heights and length. It also sets the shape flags IsRect, IsNotLineCpt
' and IsNotMidLineCpt, then hands off to the calculation for the girder's class. GetGirderSolid
' reads those flags and the width that Calc sets, so Calc must run first for the same element. For
' plain rectangular girders it swaps the element's own solid for a clean extrusion; otherwise it
' returns the extracted solid unchanged.
Imports CadLib.ElevationNs
Imports CadLib.CADOperate
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports CPTCalc.CommandUtils
Imports System.IO
Imports Autodesk.Revit.UI.Events
Imports CPTCalc.CadData.CadDataTemp
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Button
Imports CPTCalc.EleSort
Imports CadLib
Imports GraphicsMathLib.ComponentMath
Imports CadLib.Triangulate
Imports CPTCalc.ComponentLocation
Imports System.Windows.Documents
Imports RevitAPI.BaseFamilyReader
Imports ElevationLib.MemoryProperDataClass

'基础类版本 2012.11.22 


'''<summary>
''' 框架梁层扣件的信息
''' </summary>
''' <remarks></remarks>
Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Calc fills these: zcDownHeight is the support point elevation, the Up values come from the
    ''' floor, and the two Height fields are their differences from the support point; they keep
    ''' their values between calls.
    ''' </summary>
    Dim zcDownHeight As Integer, zcUpHeight As Integer, zcHeight As Integer, zcUpHeightQD As Integer,
        zcHeightQD As Integer '侧板所在楼层的高度（开孔）

    ''' <summary>
    ''' Steps run in this order because later ones read earlier results, and any early exit skips
    ''' the class-specific calculation at the end.
    ''' </summary>
    Public Overrides Sub Calc()
        '检查是否合法----------------------------
        If ClassifyError(curEle, curValue.cptClass) Then Exit Sub
        '-----------------------------------------
        InitIntersectComponent()
        '得到附近的填充区
        GetFilledRegionHJD(colHJD, False)
        '--------------梁的规格和标高的初始化--------------------
        '支撑点  zcDownHeight是F3面的位置不是楼层的标高
        zcDownHeight = ELevation.GetGirderSupportingPointElevation(m_doc, m_app, curEle, listProjectLevel)


        '梁的规格  高度和宽度
        GetGriderHeight(m_doc, curEle, height, width, Nothing)

        '初始化  是不是矩形(外部) 梁中心线是不是圆弧 线条是不是曲线（内部）
        SetPosValue(True)

        '标高    
        '梁的上下标高（不随工作面改变，按照包络点取值）
        GetQFAbsoluteUDHeight(m_doc, m_app, curEle, downheight, UpHeight)

        ' YZL girders skip the floor heights, so zcHeight and zcHeightQD keep whatever values the
        ' fields already held.
        If Not curValue.cptClass = CptClass.YZL Then
            '所在楼层的标高 开孔的 (只有上洞口开先用)
            zcUpHeight = GetZcUpHeight(curEle, colFloor, listProjectLevel)
            zcUpHeightQD = GetZcUpHeightQD(curEle, colFloor, listProjectLevel)

            '长高
            zcHeight = zcUpHeight - zcDownHeight  '支撑高
            ' Heights are measured from the support point, e.g. a floor height of 3000 over a
            ' support at 2400 gives 600.
            zcHeightQD = zcUpHeightQD - zcDownHeight  '支撑高

        End If


        ' Rounds to four decimal places, with halves rounded away from zero.
        width = Math.Round(width, 4, MidpointRounding.AwayFromZero)
        height = Math.Round(height, 4, MidpointRounding.AwayFromZero)

        zcHeight = Math.Round(zcHeight, 4, MidpointRounding.AwayFromZero)
        zcHeightQD = Math.Round(zcHeightQD, 4, MidpointRounding.AwayFromZero)

        GriderMidLine = curGraphy   '需要初始化构件的类型，是直梁还是斜梁（花瓶截面的算法不一样）

        '--------------------------

        '必须验证中心线  可能为空
        If GriderMidLine Is Nothing Then
            ' Without a centre line no length or shape can be derived, so nothing further is
            ' computed.
            Exit Sub
        End If

        '长度(初始化  圆弧长度 直线长度)
        length = CInt(GriderMidLine.CalcLen)
        '2022.1.20增加工程实际中梁中心线会调整的情况
        If curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            ' Only curve-located elements get the rectangular check; any other element is marked
            ' IsNotLineCpt, which makes GetGirderSolid keep the element's own solid.
            IsNotLineCpt = False
            '是不是矩形外部梁（工程中使用的大部分的梁）  需要计算是不是悬挂梁(都是矩形梁)
            IsRect = IsRectGirder(m_doc, curEle, IsCantilevelred, IsSlopeArc, leftPf, rightPf)
            If TypeOf curEle Is FamilyInstance Then
                Dim para As Parameter = curEle.Parameter(CType(-1152362, BuiltInParameter))
                If para IsNot Nothing Then
                    ' Values 1 or 2 clear IsNotMidLineCpt and any other value sets it; if the
                    ' parameter is missing, the flag keeps its previous value.
                    If para.AsInteger = 1 OrElse para.AsInteger = 2 Then
                        IsNotMidLineCpt = False
                    Else
                        IsNotMidLineCpt = True
                    End If
                End If
            End If
        Else
            IsNotLineCpt = True
        End If

        ' A length that converts to zero ends the calculation before the class-specific step.
        If length = 0 Then Exit Sub

        isGirderAmountByHeight = IsMajorComponentMouldAmountByBraceHeight(curEle.Document, curEle)
        InitOutWallLineData(m_doc, curEle)
        ' Class values not listed here get no further calculation.
        Select Case curValue.cptClass
            Case CptClass.KJL, CptClass.JBkJL  '反梁 顶撑 模板
                CalcKJL()
            Case CptClass.DLL, CptClass.JBDLL   '吊模梁 侧板
                CalcDLL()
            Case CptClass.LL   '梁模类
                CalcLL()
            Case CptClass.YZL '粘板梁
                CalcYZL()

        End Select
    End Sub
    ''' <summary>
    ''' Returns the extracted solid, or for a plain rectangular girder, an extrusion of the centre
    ''' line widened to the girder width, running from the solid's bottom to its top.
    ''' </summary>
    Private Function GetGirderSolid(elem As Element) As Solid
        Dim solid As Solid = CalcGeometry3D.ExtraSolid(elem)
        Dim top As Double
        Dim bottom As Double
        Dim begPoint As PointDouble, endPoint As PointDouble
        ' Non-rectangular, sloped, non-curve-located or non-mid-line girders keep the extracted
        ' solid as it is.
        If IsRect = False OrElse isCalcSlope OrElse IsSlopeArc OrElse
                IsNotLineCpt OrElse IsNotMidLineCpt Then

        ElseIf IsRect Then  '弧形梁 矩形外部梁    建筑构件45°做法的建筑梁

            Try
                ' Bounding box values are local to its transform, so the origin's Z is added to
                ' get model elevations.
                top = solid.GetBoundingBox().Max.Z + solid.GetBoundingBox().Transform.Origin.Z
                bottom = solid.GetBoundingBox().Min.Z + solid.GetBoundingBox().Transform.Origin.Z
                Dim Z = top - bottom

                CurGraphy.GetBegEndPoint(begPoint, endPoint)
                '梁立面的宽度（C）
                Dim C As Double = width / 304.8
                Dim curveloopList As New List(Of CurveLoop)
                If TypeOf CurGraphy Is PolyLineBlock Then
                    Dim ptStart As New XYZ(begPoint.X / 304.8, begPoint.Y / 304.8, bottom)
                    Dim ptEnd As New XYZ(endPoint.X / 304.8, endPoint.Y / 304.8, bottom)
                    ' Unit vector perpendicular to the centre line in plan. For (0,0) to (1000,0)
                    ' mm with width 300, start minus end is (-3.281,0,0), and crossing it with Z
                    ' gives +Y, so the corners sit 0.492 ft either side.
                    Dim vecRightBottom As XYZ = (ptStart - ptEnd).CrossProduct(XYZ.BasisZ).Normalize()
                    '开始放点
                    Dim pts(4) As XYZ
                    pts(0) = ptStart + vecRightBottom * C / 2
                    pts(1) = ptEnd + vecRightBottom * C / 2

                    pts(2) = ptEnd - vecRightBottom * C / 2
                    pts(3) = ptStart - vecRightBottom * C / 2
                    ' Repeating the first corner closes the rectangle, so the loop builds four
                    ' edges.
                    pts(4) = pts(0)

                    Dim curveLoop As New CurveLoop
                    For i As Integer = 0 To pts.Length - 2
                        Dim edgeLine As Line = Line.CreateBound(pts(i), pts(i + 1))
                        curveLoop.Append(edgeLine)
                    Next
                    curveloopList.Add(curveLoop)
                Else
                    ' Arc girder: the centre comes from the graphic's bounding rectangle, and the
                    ' ends and midpoint are pushed radially by half the width to form the outer
                    ' and inner arcs.
                    Dim ptCenter As PointDouble = GetOriginPtByMbr(CurGraphy.DblMbr)
                    Dim center As New XYZ(ptCenter.X / 304.8, ptCenter.Y / 304.8, bottom)
                    Dim SPt As New XYZ(begPoint.X / 304.8, begPoint.Y / 304.8, bottom)
                    Dim Ept As New XYZ(endPoint.X / 304.8, endPoint.Y / 304.8, bottom)

                    '得到圆弧的中点
                    Dim pt As PointDouble = GetLineArcMiddlePoint(CurGraphy)
                    Dim middlePt As New XYZ(pt.X / 304.8, pt.Y / 304.8, bottom)

                    Dim Ls As XYZ = (SPt - center).Normalize, Le As XYZ = (Ept - center).Normalize, Lm As XYZ = (middlePt - center).Normalize
                    Dim pts(3) As XYZ
                    pts(0) = SPt + Ls * C / 2
                    pts(1) = Ept + Le * C / 2

                    pts(2) = Ept - Le * C / 2
                    pts(3) = SPt - Ls * C / 2
                    Dim curveLoop As New CurveLoop
                    ' Arc.Create takes two ends and a point on the arc; the order outer arc, end
                    ' line, inner arc, start line keeps the loop closed and continuous.
                    curveLoop.Append(Arc.Create(pts(0), pts(1), middlePt + Lm * C / 2))
                    curveLoop.Append(Line.CreateBound(pts(1), pts(2)))
                    curveLoop.Append(Arc.Create(pts(2), pts(3), middlePt - Lm * C / 2))
                    curveLoop.Append(Line.CreateBound(pts(3), pts(0)))
                    curveloopList.Add(curveLoop)

                End If
                ' Extrudes the plan outline upward from the bottom elevation by the solid's full
                ' height.
                Dim newsolid As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(curveloopList, XYZ.BasisZ, Z)

                ' If creation returns nothing or throws, the originally extracted solid is
                ' returned.
                If newsolid IsNot Nothing Then
                    solid = newsolid
                End If
            Catch ex As Exception

            End Try

        End If

        GetGirderSolid = solid
    End Function
End Class
