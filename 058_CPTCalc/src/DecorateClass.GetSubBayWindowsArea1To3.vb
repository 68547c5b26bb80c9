' Computes the side-sash area of a bay window against one wall element, in three variants that
' differ in which window-type parameters they read and what they pass to test1. Each method reads
' the window type's parameters, converts them from Revit internal feet to millimetres, and gets
' the wall's absolute lower and upper heights from MemoryProperDataClass. It then builds up to
' three elevation bands from the window's base point. For each band where IsCross reports an
' overlap with the wall's height range, it builds an outline with test1 and intersects it with
' Me.CurGraphy through OverlayClass.GetOverObj1Graphy. Each intersected length, times the height
' IsCross returned, is added to the total.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 凸窗侧面窗扇面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="bayWindow"></param>
    ''' <returns></returns>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetSubBayWindowsArea1(ByVal elem As Element, ByVal bayWindow As FamilyInstance) As Double

        ' Running total of all bands; it stays 0 when no band overlaps the wall or no intersection
        ' is returned.
        Dim res As Double = 0

        Dim AbsoluteDHeight As Integer = 0
        Dim AbsoluteUHeight As Integer = 0
        ' Fills both Integer heights ByRef for elem; the same pair bounds every IsCross test in
        ' this method, so all three bands are measured against one wall range.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, AbsoluteDHeight, AbsoluteUHeight)

        ' Assigning Location to LocationPoint is an implicit narrowing conversion that throws
        ' InvalidCastException when the instance is not point-based, so the window must have a
        ' point location.
        Dim basePoint As LocationPoint = bayWindow.Location '窗的插入基点
        Dim DZHeight As Double = 0
        Dim sillHeight As Double = 0          '窗台高
        Dim windowHeight As Double = 0    '窗高
        Dim LeftWidth As Double = 0 '插入点到窗左边的长度
        Dim RightWidth As Double = 0 '插入点到窗右边的长度
        Dim LeftFanHeight As Double = 0 '左侧窗扇高
        Dim RightFanHeight As Double = 0  '右侧窗扇高
        Dim FanHeight As Double = 0 '顶部窗扇高
        Dim IsHaveLeftFan As Boolean = False  '是否有左窗扇
        Dim IsHaveRightFan As Boolean = False  '是否有右窗扇
        Dim IsHaveTopFan As Boolean = False  '是否有上窗扇

        '取台阶的相关属性
        Dim paramDZHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "台阶高度")
        ' Every lookup goes to the window's type element rather than the instance, so all
        ' instances of one type give the same dimensions; a lookup that yields Nothing leaves the
        ' matching value at its default of 0.
        Dim paramSillHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗台高度")
        Dim paramwindowHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗高度")
        Dim paramLeftWidth As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "左侧宽度")
        Dim paramRightWidth As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "右侧宽度")
        Dim paramLeftFanHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "左窗扇高度")
        Dim paramRightFanHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "右窗扇高度")
        Dim ParamIsHaveDZ As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "是否有台阶")
        Dim ParamIsHaveTopFan As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "是否有顶窗扇")
        Dim paramIsHaveLeftFan As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "是否有左窗扇")
        Dim ParamIsHaveRightFan As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "是否有右窗扇")

        If paramDZHeight IsNot Nothing Then
            ' 304.8 turns Revit internal feet into millimetres and CInt rounds to a whole
            ' millimetre, e.g. 0.5 ft gives 152.4 and is stored as 152.
            DZHeight = CInt(paramDZHeight.AsDouble() * 304.8)
        End If
        If paramSillHeight IsNot Nothing Then
            sillHeight = CInt(paramSillHeight.AsDouble() * 304.8)
        End If
        If paramwindowHeight IsNot Nothing Then
            windowHeight = CInt(paramwindowHeight.AsDouble() * 304.8)
        End If
        If paramLeftWidth IsNot Nothing Then
            LeftWidth = CInt(paramLeftWidth.AsDouble() * 304.8)
        End If
        If paramRightWidth IsNot Nothing Then
            RightWidth = CInt(paramRightWidth.AsDouble() * 304.8)
        End If

        Dim Fan313Width As Double = 0
        Dim Fan312Height As Double = 0
        Dim paramFan312 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "顶部窗扇高度")
        Dim paramFan313 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "顶部窗扇宽度")
        If paramFan312 IsNot Nothing Then
            Fan312Height = CInt(paramFan312.AsDouble() * 304.8)
        End If
        If paramFan313 IsNot Nothing Then
            Fan313Width = CInt(paramFan313.AsDouble() * 304.8)
        End If
        ' The top sash counts only when both its height and width are non-zero; otherwise both are
        ' cleared, e.g. height 600 with width 0 gives Fan312Height 0, so FanHeight reduces to
        ' sillHeight alone.
        If Fan313Width = 0 OrElse Fan312Height = 0 Then
            Fan313Width = 0
            Fan312Height = 0
        End If
        ' FanHeight is the offset of the first band's top above the base point, e.g. sill 900 plus
        ' top sash 600 gives 1500.
        FanHeight = Fan312Height + sillHeight

        If paramIsHaveLeftFan IsNot Nothing Then
            ' Yes/No parameters are stored as integers, so any non-zero value counts as true; the
            ' height is read only when the flag is set, so LeftFanHeight stays 0 for a window
            ' without a left sash even if its height parameter holds a value.
            IsHaveLeftFan = (paramIsHaveLeftFan.AsInteger <> 0)
            If IsHaveLeftFan Then
                If paramLeftFanHeight IsNot Nothing Then
                    LeftFanHeight = CInt(paramLeftFanHeight.AsDouble() * 304.8)
                End If
            End If
        End If

        If ParamIsHaveRightFan IsNot Nothing Then
            ' Same rule as the left sash: RightFanHeight stays 0 unless the flag is non-zero and
            ' the height parameter exists.
            IsHaveRightFan = (ParamIsHaveRightFan.AsInteger <> 0)
            If IsHaveRightFan Then
                If paramRightFanHeight IsNot Nothing Then
                    RightFanHeight = CInt(paramRightFanHeight.AsDouble() * 304.8)
                End If
            End If
        End If

        ''顶部窗扇
        If ParamIsHaveTopFan IsNot Nothing Then
            ' Decides below whether the second band, above L2, is measured at all.
            IsHaveTopFan = (ParamIsHaveTopFan.AsInteger <> 0)
        End If

        Dim WallWidth As Double = 0
        Dim BayWindowHost As Element = bayWindow.Host  ''取凸窗的主体墙，如果有厚度属性，将内外墙厚度加进去。
        ' WallWidth stays 0 when the window has no host or the host is not a Wall; otherwise it is
        ' the wall thickness in millimetres, not rounded.
        If BayWindowHost IsNot Nothing Then
            If TypeOf BayWindowHost Is Wall Then
                WallWidth = DirectCast(BayWindowHost, Wall).Width * 304.8
            End If
        End If

        '上口
        Dim Z上洞口 As Double = 0
        Dim Z上悬挑 As Double = 0
        Dim Z上窗板 As Double = 0
        Dim Z顶部 As Double = 0

        '上口
        Dim Param上洞口高度 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "上洞口高度")
        If Param上洞口高度 IsNot Nothing Then
            ' These four heights skip CInt and keep fractional millimetres; they are used only as
            ' substitutes in the test1 calls of the second and third bands when a side sash is
            ' absent.
            Z上洞口 = Param上洞口高度.AsDouble() * 304.8
        End If
        Dim Param上悬挑高度 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "上悬挑高度")
        If Param上悬挑高度 IsNot Nothing Then
            Z上悬挑 = Param上悬挑高度.AsDouble() * 304.8
        End If
        Dim Param上窗板高度 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "上窗板高度")
        If Param上窗板高度 IsNot Nothing Then
            Z上窗板 = Param上窗板高度.AsDouble() * 304.8
        End If
        Dim Param顶部高度 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "顶部高度")
        If Param顶部高度 IsNot Nothing Then
            Z顶部 = Param顶部高度.AsDouble() * 304.8
        End If

        ' L1 is the base point's elevation in millimetres, e.g. Z = 3 ft gives 914.4; with
        ' FanHeight 1500, L2 becomes 2414.4, and the first band spans L1 to L2.
        Dim L1 As Double = basePoint.Point.Z * 304.8
        Dim L2 As Double = L1 + FanHeight
        ' The first band's outline takes the side sash heights directly, which are 0 for any side
        ' whose flag is off.
        Dim ModelAreaLine As GraphicsBlock = test1(basePoint, DZHeight, WallWidth, LeftFanHeight, RightFanHeight)

        '侧面窗扇面积
        Dim FanObjHeight As Double = 0
        ' IsCross gets the band's upper bound before its lower bound and, when it reports an
        ' overlap, fills FanObjHeight, which then scales every intersected length of this band.
        If IsCross(AbsoluteDHeight, AbsoluteUHeight, L2, L1, FanObjHeight) Then
            Dim intersect_Objlst As GraphicsBlock() = Nothing
            ' The intersection result comes back through the ByRef array; Nothing means this band
            ' adds nothing.
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ModelAreaLine, intersect_Objlst)
            If intersect_Objlst IsNot Nothing Then
                For Each objInter In intersect_Objlst
                    Dim ObjLen As Double = objInter.CalcLen
                    ' Each intersected piece adds its length times the overlap height, e.g. length
                    ' 1200 and height 500 add 600000.
                    res += ObjLen * FanObjHeight
                Next
            End If
        End If

        Dim L3 As Double
        Dim L4 As Double
        Dim ModelAreaLine1 As GraphicsBlock

        ' The second band exists only when the top-sash flag is set; it starts at L2 and extends
        ' upward by LeftWidth.
        If IsHaveTopFan Then
            L3 = L2
            L4 = L2 + LeftWidth
            ' IIf evaluates both branches and returns Object, which reaches test1 by late-bound
            ' conversion; without a left sash Z上窗板 replaces the left height, and without a right
            ' sash Z顶部 replaces the right height.
            ModelAreaLine1 = test1(basePoint, DZHeight, WallWidth, IIf(Not IsHaveLeftFan, Z上窗板, LeftFanHeight), IIf(Not IsHaveRightFan, Z顶部, RightFanHeight))
            Dim FanObjHeight1 As Double = 0
            If IsCross(AbsoluteDHeight, AbsoluteUHeight, L4, L3, FanObjHeight1) Then
                Dim intersect_Objlst As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ModelAreaLine1, intersect_Objlst)
                If intersect_Objlst IsNot Nothing Then
                    For Each objInter In intersect_Objlst
                        Dim ObjLen As Double = objInter.CalcLen
                        res += ObjLen * FanObjHeight1
                    Next
                End If
            End If
        End If

        ' The third band is always evaluated and lies below the base point, e.g. L1 914.4 and
        ' RightWidth 300 give a band from 614.4 to 914.4.
        Dim L5 As Double = L1 - RightWidth
        Dim L6 As Double = L1
        ' Here the substitutes for absent side sashes are Z上洞口 on the left and Z上悬挑 on the right.
        Dim ModelAreaLine2 As GraphicsBlock = test1(basePoint, DZHeight, WallWidth, IIf(Not IsHaveLeftFan, Z上洞口, LeftFanHeight), IIf(Not IsHaveRightFan, Z上悬挑, RightFanHeight))
        Dim FanObjHeight2 As Double = 0
        If IsCross(AbsoluteDHeight, AbsoluteUHeight, L6, L5, FanObjHeight2) Then
            Dim intersect_Objlst As GraphicsBlock() = Nothing
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ModelAreaLine2, intersect_Objlst)
            If intersect_Objlst IsNot Nothing Then
                For Each objInter In intersect_Objlst
                    Dim ObjLen As Double = objInter.CalcLen
                    res += ObjLen * FanObjHeight2
                Next
            End If
        End If

        ' Sum of the contributions of all bands that overlapped the wall.
        Return res
    End Function

    ''' <summary>
    ''' 凸窗侧面窗扇面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="bayWindow"></param>
    ''' <returns></returns>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetSubBayWindowsArea2(ByVal elem As Element, ByVal bayWindow As FamilyInstance) As Double

        ' Same three-band accumulation as the first method, but the window-board height takes the
        ' place of the step height in every test1 call.
        Dim res As Double = 0

        Dim AbsoluteDHeight As Integer = 0
        Dim AbsoluteUHeight As Integer = 0
        ' Wall bounds shared by all three IsCross tests below.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, AbsoluteDHeight, AbsoluteUHeight)

        Dim basePoint As LocationPoint = bayWindow.Location '窗的插入基点
        Dim ZWindowTopHight As Double = 0
        Dim sillHeight As Double = 0          '窗台高
        Dim windowHeight As Double = 0    '窗高
        Dim LeftWidth As Double = 0 '插入点到窗左边的长度
        Dim RightWidth As Double = 0 '插入点到窗右边的长度
        Dim FanHeight As Double = 0 '顶部窗扇高
        Dim IsHaveTopFan As Boolean = False  '是否有上窗扇

        ' 窗板高度 is read in place of the step height and becomes the second argument of every test1
        ' call in this method.
        Dim ParamWindowTopHight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗板高度")
        Dim paramSillHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗台高度")
        Dim paramwindowHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗高度")
        Dim paramLeftWidth As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "左侧宽度")
        Dim paramRightWidth As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "右侧宽度")
        Dim paramLeftFanHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "西侧窗扇高度")
        Dim ParamIsHaveTopFan As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "是否有顶窗扇")

        If ParamWindowTopHight IsNot Nothing Then
            ' Rounded to whole millimetres with CInt, like the other type dimensions read here.
            ZWindowTopHight = CInt(ParamWindowTopHight.AsDouble() * 304.8)
        End If
        If paramSillHeight IsNot Nothing Then
            sillHeight = CInt(paramSillHeight.AsDouble() * 304.8)
        End If
        If paramwindowHeight IsNot Nothing Then
            windowHeight = CInt(paramwindowHeight.AsDouble() * 304.8)
        End If
        If paramLeftWidth IsNot Nothing Then
            LeftWidth = CInt(paramLeftWidth.AsDouble() * 304.8)
        End If
        If paramRightWidth IsNot Nothing Then
            RightWidth = CInt(paramRightWidth.AsDouble() * 304.8)
        End If

        Dim Fan313Width As Double = 0
        Dim Fan312Height As Double = 0
        Dim paramFan312 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "顶部窗扇高度")
        Dim paramFan313 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "顶部窗扇宽度")
        If paramFan312 IsNot Nothing Then
            Fan312Height = CInt(paramFan312.AsDouble() * 304.8)
        End If
        If paramFan313 IsNot Nothing Then
            Fan313Width = CInt(paramFan313.AsDouble() * 304.8)
        End If
        ' Same clearing rule as in the first method: a zero top-sash height or width removes the
        ' top sash, so FanHeight becomes sillHeight.
        If Fan313Width = 0 OrElse Fan312Height = 0 Then
            Fan313Width = 0
            Fan312Height = 0
        End If
        FanHeight = Fan312Height + sillHeight

        If ParamIsHaveTopFan IsNot Nothing Then
            ' Any non-zero stored value enables the band above L2.
            IsHaveTopFan = (ParamIsHaveTopFan.AsInteger <> 0)
        End If

        Dim WallWidth As Double = 0
        Dim BayWindowHost As Element = bayWindow.Host  ''取凸窗的主体墙，如果有厚度属性，将内外墙厚度加进去。
        ' WallWidth stays 0 when there is no host or the host is not a Wall.
        If BayWindowHost IsNot Nothing Then
            If TypeOf BayWindowHost Is Wall Then
                WallWidth = DirectCast(BayWindowHost, Wall).Width * 304.8
            End If
        End If

        Dim ZWideth As Double = 0
        Dim ZMiddleHight As Double = 0

        Dim ParamZWideth As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "Z形宽度")
        If ParamZWideth IsNot Nothing Then
            ' The Z-shape width and middle height keep fractional millimetres; they replace the
            ' side sash heights in the second and third test1 calls.
            ZWideth = ParamZWideth.AsDouble() * 304.8
        End If

        Dim ParamZMiddleHight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "Z形中部高度")
        If ParamZMiddleHight IsNot Nothing Then
            ZMiddleHight = ParamZMiddleHight.AsDouble() * 304.8
        End If

        ' Base elevation in millimetres; L2 adds the sill plus any top sash, e.g. 914.4 + 900 =
        ' 1814.4 when no top sash is set.
        Dim L1 As Double = basePoint.Point.Z * 304.8
        Dim L2 As Double = L1 + FanHeight

        ' The first band passes 0 for both trailing test1 values, where the first method passes
        ' the side sash heights.
        Dim ModelAreaLine As GraphicsBlock = test1(basePoint, ZWindowTopHight, WallWidth, 0, 0)
        '侧面窗扇面积
        Dim FanObjHeigth As Double = 0
        ' FanObjHeigth is filled only when IsCross reports an overlap and then scales every length
        ' intersected in this band.
        If IsCross(AbsoluteDHeight, AbsoluteUHeight, L2, L1, FanObjHeigth) Then
            Dim insert_objlst As GraphicsBlock() = Nothing
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ModelAreaLine, insert_objlst)
            If insert_objlst IsNot Nothing Then
                For Each objInter In insert_objlst
                    Dim ObjLen As Double = objInter.CalcLen
                    res += ObjLen * FanObjHeigth
                Next
            End If
        End If

        Dim L5 As Double
        Dim L6 As Double
        Dim ModelAreaLine1 As GraphicsBlock
        ' The band above L2 is measured only with the top-sash flag set; it spans LeftWidth upward
        ' and passes ZWideth for both trailing values.
        If IsHaveTopFan Then
            L5 = L2
            L6 = L2 + LeftWidth
            ModelAreaLine1 = test1(basePoint, ZWindowTopHight, WallWidth, ZWideth, ZWideth)
            Dim FanObjHeigth1 As Double = 0
            If IsCross(AbsoluteDHeight, AbsoluteUHeight, L6, L5, FanObjHeigth1) Then
                Dim insert_objlst As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ModelAreaLine1, insert_objlst)
                If insert_objlst IsNot Nothing Then
                    For Each objInter In insert_objlst
                        Dim ObjLen As Double = objInter.CalcLen
                        res += ObjLen * FanObjHeigth1
                    Next
                End If
            End If
        End If

        Dim L7 As Double = L1 - RightWidth
        Dim L8 As Double = L1
        ' The band below L1, RightWidth deep, is always evaluated and passes ZMiddleHight for both
        ' trailing values.
        Dim ModelAreaLine2 As GraphicsBlock = test1(basePoint, ZWindowTopHight, WallWidth, ZMiddleHight, ZMiddleHight)
        Dim FanObjHeigth2 As Double = 0
        If IsCross(AbsoluteDHeight, AbsoluteUHeight, L8, L7, FanObjHeigth2) Then
            Dim intersect_Objlst As GraphicsBlock() = Nothing
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ModelAreaLine2, intersect_Objlst)
            If intersect_Objlst IsNot Nothing Then
                For Each objInter In intersect_Objlst
                    Dim ObjLen As Double = objInter.CalcLen
                    res += ObjLen * FanObjHeigth2
                Next
            End If
        End If

        ' Zero when no band overlapped the wall range or no intersection was returned.
        Return res
    End Function

    ''' <summary>
    ''' 凸窗侧面窗扇面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="bayWindow"></param>
    ''' <returns></returns>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetSubBayWindowsArea3(ByVal elem As Element, ByVal bayWindow As FamilyInstance) As Double

        ' Same three-band scheme as the second method, but the widths for the second and third
        ' bands come from window-board parameters.
        Dim res As Double = 0

        Dim AbsoluteDHeight As Integer = 0
        Dim AbsoluteUHeight As Integer = 0
        ' Wall bounds used for every IsCross test in this method.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, AbsoluteDHeight, AbsoluteUHeight)

        Dim basePoint As LocationPoint = bayWindow.Location '窗的插入基点
        Dim ZWindowTopHight As Double = 0
        Dim sillHeight As Double = 0          '窗台高
        Dim windowHeight As Double = 0    '窗高
        Dim LeftWidth As Double = 0 '插入点到窗左边的长度
        Dim RightWidth As Double = 0 '插入点到窗右边的长度
        Dim FanHeight As Double = 0 '顶部窗扇高
        Dim IsHaveTopFan As Boolean = False  '是否有上窗扇

        ' As in the second method, the window-board height is the second argument to every test1
        ' call here.
        Dim ParamWindowTopHight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗板高度")
        Dim paramSillHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗台高度")
        Dim paramwindowHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗高度")
        Dim paramLeftWidth As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "左侧宽度")
        Dim paramRightWidth As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "右侧宽度")
        Dim parmFanHeight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "顶窗扇高度")
        Dim ParamIsHaveTopFan As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "是否有顶窗扇")

        If ParamWindowTopHight IsNot Nothing Then
            ZWindowTopHight = CInt(ParamWindowTopHight.AsDouble() * 304.8)
        End If
        If paramSillHeight IsNot Nothing Then
            sillHeight = CInt(paramSillHeight.AsDouble() * 304.8)
        End If
        If paramwindowHeight IsNot Nothing Then
            windowHeight = CInt(paramwindowHeight.AsDouble() * 304.8)
        End If
        If paramLeftWidth IsNot Nothing Then
            LeftWidth = CInt(paramLeftWidth.AsDouble() * 304.8)
        End If
        If paramRightWidth IsNot Nothing Then
            RightWidth = CInt(paramRightWidth.AsDouble() * 304.8)
        End If

        Dim Fan313Width As Double = 0
        Dim Fan312Height As Double = 0
        Dim paramFan312 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "顶部窗扇高度")
        Dim paramFan313 As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "顶部窗扇宽度")
        If paramFan312 IsNot Nothing Then
            Fan312Height = CInt(paramFan312.AsDouble() * 304.8)
        End If
        If paramFan313 IsNot Nothing Then
            Fan313Width = CInt(paramFan313.AsDouble() * 304.8)
        End If
        ' A top sash with zero height or zero width is dropped entirely, so FanHeight falls back
        ' to sillHeight.
        If Fan313Width = 0 OrElse Fan312Height = 0 Then
            Fan313Width = 0
            Fan312Height = 0
        End If
        FanHeight = Fan312Height + sillHeight

        '窗扇
        If ParamIsHaveTopFan IsNot Nothing Then
            ' Non-zero enables the band between L2 and L2 plus LeftWidth.
            IsHaveTopFan = (ParamIsHaveTopFan.AsInteger <> 0)
        End If

        Dim WallWidth As Double = 0
        Dim BayWindowHost As Element = bayWindow.Host  ''取凸窗的主体墙，如果有厚度属性，将内外墙厚度加进去。
        ' WallWidth is the host wall thickness in millimetres, or 0 when there is no Wall host.
        If BayWindowHost IsNot Nothing Then
            If TypeOf BayWindowHost Is Wall Then
                WallWidth = DirectCast(BayWindowHost, Wall).Width * 304.8
            End If
        End If

        Dim ZWideth As Double = 0
        Dim ZMiddleHight As Double = 0

        ' ZWideth comes from 窗板宽度, unrounded, and feeds the second band's test1 call.
        Dim ParamZWideth As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗板宽度")
        If ParamZWideth IsNot Nothing Then
            ZWideth = ParamZWideth.AsDouble() * 304.8
        End If

        ' This reads the same 窗板宽度 parameter as ZWideth with the same conversion, so ZMiddleHight
        ' equals ZWideth, and the second and third bands pass identical trailing values to test1,
        ' differing only in their elevation ranges.
        Dim ParamZMiddleHight As Parameter = RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(bayWindow.GetTypeId), "窗板宽度")
        If ParamZMiddleHight IsNot Nothing Then
            ZMiddleHight = ParamZMiddleHight.AsDouble() * 304.8
        End If

        Dim L1 As Double = basePoint.Point.Z * 304.8
        Dim L2 As Double = L1 + FanHeight

        ' The first band runs from the base elevation up by sill plus top sash, with 0 for both
        ' trailing test1 values.
        Dim ModelAreaLine As GraphicsBlock = test1(basePoint, ZWindowTopHight, WallWidth, 0, 0)
        '侧面窗扇面积
        Dim FanObjHeigth As Double = 0
        If IsCross(AbsoluteDHeight, AbsoluteUHeight, L2, L1, FanObjHeigth) Then
            Dim insert_objlst As GraphicsBlock() = Nothing
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ModelAreaLine, insert_objlst)
            If insert_objlst IsNot Nothing Then
                For Each objInter In insert_objlst
                    Dim ObjLen As Double = objInter.CalcLen
                    res += ObjLen * FanObjHeigth
                Next
            End If
        End If

        ' Measured only when the top-sash flag is set; the band starts where the first band ends.
        If IsHaveTopFan Then
            Dim L3 As Double = L2
            Dim L4 As Double = L2 + LeftWidth
            Dim ModelAreaLine1 As GraphicsBlock = test1(basePoint, ZWindowTopHight, WallWidth, ZWideth, ZWideth)
            Dim FanObjHeigth1 As Double = 0
            If IsCross(AbsoluteDHeight, AbsoluteUHeight, L4, L3, FanObjHeigth1) Then
                Dim insert_objlst As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ModelAreaLine1, insert_objlst)
                If insert_objlst IsNot Nothing Then
                    For Each objInter In insert_objlst
                        Dim ObjLen As Double = objInter.CalcLen
                        res += ObjLen * FanObjHeigth1
                    Next
                End If
            End If
        End If

        ' Always evaluated: RightWidth below the base point, e.g. L1 1200 and RightWidth 400 give
        ' 800 to 1200.
        Dim L5 As Double = L1 - RightWidth
        Dim L6 As Double = L1
        Dim ModelAreaLine2 As GraphicsBlock = test1(basePoint, ZWindowTopHight, WallWidth, ZMiddleHight, ZMiddleHight)
        Dim FanObjHeigth2 As Double = 0
        If IsCross(AbsoluteDHeight, AbsoluteUHeight, L6, L5, FanObjHeigth2) Then
            Dim intersect_Objlst As GraphicsBlock() = Nothing
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, ModelAreaLine2, intersect_Objlst)
            If intersect_Objlst IsNot Nothing Then
                For Each objInter In intersect_Objlst
                    Dim ObjLen As Double = objInter.CalcLen
                    res += ObjLen * FanObjHeigth2
                Next
            End If
        End If

        ' Accumulated length-times-height over every overlapping band.
        Return res
    End Function

End Class
