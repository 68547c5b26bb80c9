' Computes wall areas around a bay window for two window variants. It splits the host wall's
' elevation into up to three horizontal bands: a main band from the window's insertion height
' upward, an optional band on top of it, and a band below the insertion height. Each function
' reads the window type's parameters, converts them from Revit's internal feet to millimetres,
' takes the thickness of the host wall, and gets the current floor's height range from
' GetWallAbsoluteUDHeight. For each band it builds a GraphicsBlock with test1 or test2 and passes
' it with CadObj and CurGraphy to GetOverObj1Graphy. When BaseGraphy.IsCross finds an overlap, it
' adds each returned block's CalcLen times the overlap height. Both functions rely on the shared
' fields m_doc, CadObj and CurGraphy.
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports CadLib
Imports CommonLib
Imports ComponentLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PubModule
Imports RevitLib
Imports RevitLib.RevitVersionClass
Imports btFy13pd5uf4WC4h18

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Sums the three bands for the variant whose blocks come from test1, which takes the sill
    ''' height, the wall thickness and two further values.
    ''' </summary>
    Private Function GetSubBayWindowsArea4(ByVal elem As Element, ByVal bayWindow As FamilyInstance) As Double
        ' The result starts at 0, and only bands that cross the floor range add to it. If no band
        ' crosses, or every GetOverObj1Graphy call returns Nothing, the function returns 0.
        GetSubBayWindowsArea4 = 0
        Dim floorHostHei As Integer = 0
        Dim curFloorHostHei As Integer = 0  '本层楼板相对基线高度
        ' Fills floorHostHei and curFloorHostHei by reference. These two heights bound every
        ' IsCross test below, so this call must come before any band is checked.
        GetWallAbsoluteUDHeight(m_doc, elem, floorHostHei, curFloorHostHei)

        ' The window is expected to have a point location, because its Z becomes the working
        ' elevation for all bands.
        Dim locPt As LocationPoint = CType(bayWindow.Location, LocationPoint)
        Dim winSillH As Double = 0
        Dim windowHeight As Double = 0
        Dim frameWidth As Double = 0
        Dim subWindowHeight As Double = 0
        Dim underWindowHeight As Double = 0
        Dim total_hei As Double = 0

        Dim bDoubleLayer As Boolean = False

        ' Every value in this block is looked up on the window's type element, not on the
        ' instance. A parameter that is missing leaves its value at 0, which shrinks or removes
        ' the band it controls.
        Dim sillheightparam As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7238))
        Dim heightparam As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7080))
        Dim widthparam As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7088))
        Dim param05 As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7096))
        Dim height_xx_param As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7106))
        Dim sillHeight06 As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7280))
        Dim atbayside As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7156))

        ' 304.8 turns Revit's internal feet into millimetres, and CInt rounds to whole
        ' millimetres. For example, 2.5 ft gives 762, and 0.1 ft gives 30.48, which rounds to 30.
        If sillheightparam IsNot Nothing Then winSillH = CInt(sillheightparam.AsDouble * 304.8)
        If heightparam IsNot Nothing Then windowHeight = CInt(heightparam.AsDouble * 304.8)
        If widthparam IsNot Nothing Then frameWidth = CInt(widthparam.AsDouble * 304.8)
        If param05 IsNot Nothing Then subWindowHeight = CInt(param05.AsDouble * 304.8)
        If height_xx_param IsNot Nothing Then underWindowHeight = CInt(height_xx_param.AsDouble * 304.8)

        Dim bayInnerWidth As Double = 0
        Dim bayInnerArea As Double = 0
        Dim bayWidth As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7186))
        Dim bayDepth As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7196))
        ' The bayWidth value lands in bayInnerArea and the bayDepth value in bayInnerWidth. Only
        ' bayInnerArea is used later, in the band height.
        If bayWidth IsNot Nothing Then bayInnerArea = CInt(bayWidth.AsDouble * 304.8)
        If bayDepth IsNot Nothing Then bayInnerWidth = CInt(bayDepth.AsDouble * 304.8)

        ' 如果宽度或者深度有一个为0则都设置为0
        If bayInnerWidth = 0 OrElse bayInnerArea = 0 Then
            bayInnerWidth = 0
            bayInnerArea = 0
        End If

        ' Height of the main band. With a bay value of 600 and a window height of 1500 it is 2100.
        ' If either bay value was 0, the check above clears both, so only the window height
        ' counts.
        total_hei = bayInnerArea + windowHeight

        If atbayside IsNot Nothing Then
            ' The Integer converts implicitly to Boolean: any nonzero value turns on the upper
            ' band, and 0 leaves it off.
            bDoubleLayer = atbayside.AsInteger()
        End If

        Dim wallWidth As Double = 0
        ' Wall thickness is taken only when the host is a Wall. With no host, or any other host
        ' type, 0 is passed to test1.
        Dim windowHost As Element = bayWindow.Host
        If windowHost IsNot Nothing Then
            If TypeOf windowHost Is Wall = True Then
                Dim wallOne As Wall = windowHost
                wallWidth = wallOne.Width * 304.8
            End If
        End If
        Dim dFrameThickness As Double = 0
        Dim dFrameProjectionDepth As Double = 0
        Dim difthick As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7274))
        ' Unlike the values above, these two are not rounded with CInt, so they keep fractional
        ' millimetres.
        If difthick IsNot Nothing Then dFrameThickness = CDbl(difthick.AsDouble) * 304.8
        Dim diffproj As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7304))
        If diffproj IsNot Nothing Then dFrameProjectionDepth = CDbl(diffproj.AsDouble) * 304.8

        ' Window insertion height in millimetres; all three bands are measured from this point.
        Dim workElevation As Double = locPt.Point.Z * 304.8
        Dim hostTopElevation As Double = workElevation + total_hei ' 需要计算距离顶板以下的窗洞口
        ' The main band's block passes 0 in both trailing slots. The upper band passes the frame
        ' thickness there and the lower band the projection depth.
        Dim exceptGraphy As GraphicsBlock = test1(locPt, winSillH, wallWidth, 0, 0)

        Dim dIntersectY As Double = 0
        ' The main band runs from workElevation up to hostTopElevation. IsCross reports whether
        ' this band meets the floor's height range and, by reference, supplies the height that
        ' multiplies every length.
        If BaseGraphy.IsCross(floorHostHei, curFloorHostHei, hostTopElevation, workElevation, dIntersectY) = True Then
            ' 默认有相交区域提取
            Dim crossGraphyArray() As GraphicsBlock = Nothing
            GetOverObj1Graphy(CadObj, CurGraphy, exceptGraphy, crossGraphyArray)
            If crossGraphyArray IsNot Nothing Then
                For Each crossGraphy In crossGraphyArray
                    ' Each block adds its length times the overlap height. Two blocks of 1200 and
                    ' 800 with an overlap of 500 add 1,000,000.
                    Dim dGraphyLen As Double = crossGraphy.CalcLen
                    GetSubBayWindowsArea4 += dGraphyLen * dIntersectY
                Next
            End If
        End If
        ' The upper band is only checked when the double-layer flag is on; the lower band below is
        ' always checked.
        If bDoubleLayer = True Then ' 双层造型的情况只需要向上方获取面积即可
            Dim wallHostTopElevation As Double = hostTopElevation
            ' The upper band sits directly on the main band and is subWindowHeight tall. A top of
            ' 2100 with 300 gives a band from 2100 to 2400.
            Dim wallFloorElevation As Double = hostTopElevation + subWindowHeight
            Dim exceptGraphy2 As GraphicsBlock = test1(locPt, winSillH, wallWidth, dFrameThickness, dFrameThickness)
            Dim dIntersectY2 As Double = 0
            If BaseGraphy.IsCross(floorHostHei, curFloorHostHei, wallFloorElevation,
                                  wallHostTopElevation, dIntersectY2) = True Then
                ' 默认有相交区域提取
                Dim crossGraphyArray2() As GraphicsBlock = Nothing
                GetOverObj1Graphy(CadObj, CurGraphy, exceptGraphy2, crossGraphyArray2)
                If crossGraphyArray2 IsNot Nothing Then
                    For Each crossGraphy2 In crossGraphyArray2
                        Dim dGraphyLen2 As Double = crossGraphy2.CalcLen
                        GetSubBayWindowsArea4 += dGraphyLen2 * dIntersectY2
                    Next
                End If
            End If
        End If

        '向下位置
        Dim wallHostUnderTopElevation As Double = workElevation - underWindowHeight
        ' The lower band runs from underWindowHeight below the insertion point up to it. An
        ' insertion height of 3000 with 450 gives 2550 to 3000; when underWindowHeight is 0 the
        ' band has no height.
        Dim wallUnderFloorElevation As Double = workElevation
        Dim exceptGraphy3 As GraphicsBlock = test1(locPt, winSillH, wallWidth, dFrameProjectionDepth,
                                                   dFrameProjectionDepth)
        Dim dIntersectY3 As Double = 0
        If BaseGraphy.IsCross(floorHostHei, curFloorHostHei, wallUnderFloorElevation,
                              wallHostUnderTopElevation, dIntersectY3) = True Then
            ' 默认有相交区域提取
            Dim crossGraphyArray3() As GraphicsBlock = Nothing
            GetOverObj1Graphy(CadObj, CurGraphy, exceptGraphy3, crossGraphyArray3)
            If crossGraphyArray3 IsNot Nothing Then
                For Each crossGraphy3 In crossGraphyArray3
                    Dim dGraphyLen3 As Double = crossGraphy3.CalcLen
                    GetSubBayWindowsArea4 += dGraphyLen3 * dIntersectY3
                Next
            End If
        End If

    End Function

    ''' <summary>
    ''' Same three-band sum as GetSubBayWindowsArea4, for a variant whose blocks come from test2.
    ''' Its inputs depend on mirroring, on side widths and on optional per-side heights.
    ''' </summary>
    Private Function GetSubBayWindowsArea5(ByVal elem As Element, ByVal bayWindow As FamilyInstance) As Double
        GetSubBayWindowsArea5 = 0

        Dim doc As Document = m_doc
        Dim floorHostHei As Integer = 0
        Dim curFloorHostHei As Integer = 0  '本层楼板相对基线高度
        GetWallAbsoluteUDHeight(doc, elem, floorHostHei, curFloorHostHei)

        Dim locPt As LocationPoint = CType(bayWindow.Location, LocationPoint)
        ' Mirrored is handed to every test2 call together with the left and right values.
        Dim bIsMirrored As Boolean = bayWindow.Mirrored
        Dim leftWidth As Double = 0
        Dim rightWidth As Double = 0
        Dim frameDistanceUnder As Double = 0
        Dim frameDistanceUpper As Double = 0
        Dim height_left_param As Double = 0
        Dim height_right_param As Double = 0
        Dim upper_height As Double = 0  ' 高度

        ' 获取左右边宽度
        Dim height_left As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7310)) ' 获取左边长度
        Dim height_right As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7320)) ' 获取右边长度
        Dim height_under As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7330)) ' 底部高度
        Dim height_upper As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7340)) ' 上部离顶部高度
        Dim height_left_n As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7080)) ' 梯形窗上部高
        Dim height_left_near As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7116)) ' 近高
        Dim height_left_far As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7128)) ' 远高
        Dim color_left As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7166)) ' 是否显示左竖框颜色
        Dim color_right As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7176)) ' 是否显示右竖框颜色
        Dim sillHeight06 As Double = 0
        Dim extra_buttom As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7350)) ' 底下外延
        ' Same conversion to whole millimetres as above; any parameter that is missing stays 0.
        If extra_buttom IsNot Nothing Then sillHeight06 = CInt(extra_buttom.AsDouble * 304.8)
        If height_left IsNot Nothing Then leftWidth = CInt(height_left.AsDouble * 304.8)
        If height_right IsNot Nothing Then rightWidth = CInt(height_right.AsDouble * 304.8)
        If height_under IsNot Nothing Then frameDistanceUnder = CInt(height_under.AsDouble * 304.8)
        If height_upper IsNot Nothing Then frameDistanceUpper = CInt(height_upper.AsDouble * 304.8)
        If height_left_n IsNot Nothing Then upper_height = CInt(height_left_n.AsDouble * 304.8)
        ' The per-side heights are read only when the matching flag parameter exists and is
        ' nonzero. Otherwise they stay 0, and the fallbacks further down are used instead.
        If color_left IsNot Nothing AndAlso color_left.AsInteger <> 0 Then
            If height_left_near IsNot Nothing Then  ' 左竖向大边
                height_left_param = CInt(height_left_near.AsDouble * 304.8)
            End If
        End If
        If color_right IsNot Nothing AndAlso color_right.AsInteger <> 0 Then
            If height_left_far IsNot Nothing Then  ' 右竖向小边
                height_right_param = CInt(height_left_far.AsDouble * 304.8)
            End If
        End If
        ' Both values are adjusted after reading. Left 900 with upper 100 gives 800, and under 400
        ' with right 600 gives -200; a negative result is passed to test2 unchanged.
        leftWidth = leftWidth - frameDistanceUpper
        frameDistanceUnder = frameDistanceUnder - rightWidth


        Dim total_hei As Double = 0
        Dim dFrameThickness As Double = 0
        Dim dFrameProjectionDepth As Double = 0

        Dim bDoubleLayer As Boolean = False

        Dim frameThickness As Parameter = GetElemParameter(
            m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7096))
        Dim frameProjectionDepth As Parameter = GetElemParameter(
            m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7106))
        Dim sillHeight06_1 As Parameter = GetElemParameter(
            m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7280))
        Dim atbayside As Parameter = GetElemParameter(
            m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7156))

        ' The frame thickness sets the height of the upper band and the projection depth sets the
        ' height of the lower band. Both are rounded to whole millimetres.
        If frameThickness IsNot Nothing Then dFrameThickness = CInt(frameThickness.AsDouble * 304.8)
        If frameProjectionDepth IsNot Nothing Then dFrameProjectionDepth = CInt(frameProjectionDepth.AsDouble * 304.8)

        Dim bayInnerWidth As Double = 0
        Dim bayInnerArea As Double = 0
        Dim bayWidth As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7186))
        Dim bayDepth As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7196))
        If bayWidth IsNot Nothing Then bayInnerArea = CInt(bayWidth.AsDouble * 304.8)
        If bayDepth IsNot Nothing Then bayInnerWidth = CInt(bayDepth.AsDouble * 304.8)

        ' 如果宽度或者深度有一个为0则都设置为0
        If bayInnerWidth = 0 OrElse bayInnerArea = 0 Then
            bayInnerWidth = 0
            bayInnerArea = 0
        End If

        ' Here the main band height adds upper_height, not a window height. Bay 600 with
        ' upper_height 1200 gives 1800.
        total_hei = bayInnerArea + upper_height

        If atbayside IsNot Nothing Then     ' 要加上这个控制，要不有时候没有双侧出边，没有这个控制效果是不对的
            ' As above, any nonzero integer enables the upper band.
            bDoubleLayer = atbayside.AsInteger
        End If

        Dim wallWidth As Double = 0
        Dim windowHost As Element = bayWindow.Host

        If windowHost IsNot Nothing Then
            If TypeOf windowHost Is Wall = True Then
                Dim wallOne As Wall = windowHost
                wallWidth = wallOne.Width * 304.8
            End If
        End If

        Dim frameWidth As Double = 0
        ' This lookup, unlike the others, reads the instance itself through RevitVersionClass and
        ' is not rounded.
        Dim dframewidth As Parameter = RevitVersionClass.GetElemParameter(bayWindow, kgbOBx7BanbFa22Hp9.ol99ukmDA(7366))
        If dframewidth IsNot Nothing Then frameWidth = dframewidth.AsDouble * 304.8

        Dim innerLeftWidth As Double = 0
        Dim innerRightWidth As Double = 0
        Dim innerTopHeight As Double = 0
        Dim innerDownHeight As Double = 0
        Dim transparentLeftWidth As Double = 0
        Dim transparentRightWidth As Double
        Dim frameL As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7374))
        Dim frameR As Parameter = GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), kgbOBx7BanbFa22Hp9.ol99ukmDA(7206))
        If frameL IsNot Nothing Then innerLeftWidth = CDbl(frameL.AsDouble) * 304.8
        If frameR IsNot Nothing Then innerRightWidth = CDbl(frameR.AsDouble) * 304.8
        ' Each of these four values takes a per-side height when it is positive, otherwise a frame
        ' width. The right height feeds transparentRightWidth and innerTopHeight; the left height
        ' feeds innerDownHeight and transparentLeftWidth. With height_left_param 0 and
        ' innerRightWidth 50, transparentLeftWidth is 50.
        transparentRightWidth = IIf(height_right_param > 0, height_right_param, innerLeftWidth)
        innerTopHeight = IIf(height_right_param > 0, height_right_param, innerRightWidth)
        innerDownHeight = IIf(height_left_param > 0, height_left_param, innerLeftWidth)
        transparentLeftWidth = IIf(height_left_param > 0, height_left_param, innerRightWidth)

        Dim workElevation As Double = locPt.Point.Z * 304.8
        Dim hostTopElevation As Double = workElevation + total_hei ' 需要计算距离顶板以下的窗洞口
        ' The main band passes the raw per-side heights, so when both flags are off it sends 0 for
        ' each.
        Dim exceptGraphy As GraphicsBlock = test2(locPt, bIsMirrored, leftWidth, frameDistanceUnder, sillHeight06,
                                                  wallWidth, frameWidth, height_left_param, height_right_param)

        Dim dIntersectY As Double = 0
        ' The main band runs from the insertion height to hostTopElevation and is checked the same
        ' way as in GetSubBayWindowsArea4.
        If BaseGraphy.IsCross(floorHostHei, curFloorHostHei, hostTopElevation, workElevation, dIntersectY) = True Then
            ' 默认有相交区域提取
            Dim crossGraphyArray() As GraphicsBlock = Nothing
            GetOverObj1Graphy(CadObj, CurGraphy, exceptGraphy, crossGraphyArray)
            If crossGraphyArray IsNot Nothing Then
                For Each crossGraphy In crossGraphyArray
                    Dim dGraphyLen As Double = crossGraphy.CalcLen
                    GetSubBayWindowsArea5 += dGraphyLen * dIntersectY
                Next
            End If
        End If

        If bDoubleLayer = True Then     ' 双层造型的情况只需要向上方获取面积即可
            Dim wallHostTopElevation As Double = hostTopElevation
            ' The upper band is dFrameThickness tall, placed on top of the main band. Its test2
            ' call replaces the side heights with transparentLeftWidth and innerTopHeight.
            Dim wallFloorElevation As Double = hostTopElevation + dFrameThickness
            ' 将处理之后的提取面积加上
            Dim exceptGraphy2 As GraphicsBlock = test2(locPt, bIsMirrored, leftWidth, frameDistanceUnder, sillHeight06,
                                                       wallWidth, frameWidth, transparentLeftWidth,
                                                       innerTopHeight)
            Dim dIntersectY2 As Double = 0
            If BaseGraphy.IsCross(floorHostHei, curFloorHostHei, wallFloorElevation,
                                  wallHostTopElevation, dIntersectY2) = True Then
                ' 默认有相交区域提取
                Dim crossGraphyArray2() As GraphicsBlock = Nothing
                GetOverObj1Graphy(CadObj, CurGraphy, exceptGraphy2, crossGraphyArray2)
                If crossGraphyArray2 IsNot Nothing Then
                    For Each crossGraphy2 In crossGraphyArray2
                        Dim dGraphyLen2 As Double = crossGraphy2.CalcLen
                        GetSubBayWindowsArea5 += dGraphyLen2 * dIntersectY2
                    Next
                End If
            End If
        End If

        ' The lower band spans dFrameProjectionDepth below the insertion point. Its test2 call
        ' passes innerDownHeight and transparentRightWidth in the side-height slots.
        Dim wallHostUnderTopElevation As Double = workElevation - dFrameProjectionDepth
        Dim wallUnderFloorElevation As Double = workElevation
        ' 将处理之后的提取面积加上
        Dim exceptGraphy3 As GraphicsBlock = test2(locPt, bIsMirrored, leftWidth, frameDistanceUnder, sillHeight06,
                                                   wallWidth, frameWidth,
                                                   innerDownHeight, transparentRightWidth)
        Dim dIntersectY3 As Double = 0
        If BaseGraphy.IsCross(floorHostHei, curFloorHostHei, wallUnderFloorElevation,
                              wallHostUnderTopElevation, dIntersectY3) = True Then
            ' 默认有相交区域提取
            Dim crossGraphyArray3() As GraphicsBlock = Nothing
            GetOverObj1Graphy(CadObj, CurGraphy, exceptGraphy3, crossGraphyArray3)
            If crossGraphyArray3 IsNot Nothing Then
                For Each crossGraphy3 In crossGraphyArray3
                    Dim dGraphyLen3 As Double = crossGraphy3.CalcLen
                    ' Lengths from the lower band are added last; the function returns the sum of
                    ' all bands that crossed the floor range.
                    GetSubBayWindowsArea5 += dGraphyLen3 * dIntersectY3
                Next
            End If
        End If
    End Function

End Class
