' Turns a selected masonry-wall element and the pole it starts from into reserved tie-bar layouts
' that are passed to CalcNewRebar. On the base instance, Calc calls InitialCalcInfo to read the
' start element, build a RecoWallInfo and a WallPoleInfo, and fill the insertion point, rotation,
' mirror flag and pole outline. It then picks a QTWall class by shape name, copies that state onto
' it with CalcQtWallTieRebarClass and runs its Calc. The protected Create* methods need
' crossEdgeBeamDic and wallDic, which only InitMyBaseClass fills, so InitMyBaseClass must run
' before them. Each Create* method works out layout height, bar count and clipped bar points in a
' local frame, then rotates them back to model coordinates.
Imports Autodesk.Revit.DB
Imports CADLib
Imports CxGeometryLib
Imports Func
Imports GraphicsMathLib
Imports RebarEngine
Imports RebarEngine.Calculate
Imports RebarFunc
Imports RebarUseControl
Imports RevitGeometryLib
Imports ElevationLib
Imports RevitCXConversionLib
Imports RevitLib
Imports Graphics2DLib

Public Class WallBaseGraphy
    Inherits BaseGraphy
    Public Const TOP_OFFSET As Integer = 0 ''顶部误差系数
    Public Const Floor_OFFSET As Integer = 0 ''底部误差系数
    ''' <summary>
    ''' Starts at 40 but InitialCalcInfo overwrites it with GetBrickWallBhc. It serves as the
    ''' outline growth in InitMyBaseClass, the edge extension in SetSideBhc, the inset from hole
    ''' edges in JudgementTheMasonryTieBarsAboutDoorAdWindowHoles and a leg length in the L-shaped
    ''' methods.
    ''' </summary>
    Protected mBhcLen As Integer = 40
    ''' <summary>
    ''' Filled by InitialCalcInfo on the base instance and copied onto the chosen QTWall class;
    ''' WallPoleShape, ShapeName, WallIds and extentCol are read from it.
    ''' </summary>
    Public mInfo As WallPoleInfo = Nothing
    ''' <summary>
    ''' Holds the top outline grown by mBhcLen and turned into the local frame, later replaced by
    ''' the edge-extended shape from GetExtendGraphy.
    ''' </summary>
    Protected mObj As GraphicsBlock = Nothing
    ''' <summary>
    ''' Ordered outline points of mObj, always rewritten together with mObj by GetExtendGraphy.
    ''' </summary>
    Protected mObjPs As PointDouble() = Nothing ''拉筋的形状
    ''' <summary>
    ''' Stored in feet (divided by 304.8 in InitMyBaseClass); every height routine multiplies by
    ''' 304.8 again before comparing with millimetre values.
    ''' </summary>
    Protected mBottomH As Double = 0
    Protected mTopH As Double = 0
    ''' <summary>
    ''' Radians, taken from LocationPoint.Rotation and reduced by π for mirrored instances; every
    ''' user converts it to degrees with *180/π.
    ''' </summary>
    Protected roateAng As Double = 0        ''选中构件的旋转角
    ''' <summary>
    ''' Only GetElemPointAngle sets it to True, and nothing resets it, so it relies on the False
    ''' default of a fresh instance.
    ''' </summary>
    Protected IsMirror As Boolean = False   ''是否镜像
    ''' <summary>
    ''' Centre for all rotate and mirror transforms; it stays Nothing when GetElemPointAngle cannot
    ''' read a point location.
    ''' </summary>
    Protected mInsertPt As XYZ = Nothing    ''选中构件的插入点

    ''构件，未旋转到x正
    Protected mPoleObj As GraphicsBlock = Nothing
    ''' <summary>
    ''' Keys are fresh arrays, so the dictionary is never looked up by key;
    ''' JudgementTheMasonryTieBarsAboutDoorAdWindowHoles only iterates it to pair each wall axis
    ''' with its solid.
    ''' </summary>
    Private wallDic As Dictionary(Of PointDouble(), Solid) ''wall方向线上的点
    Private listWallSolid As List(Of Solid) = Nothing ''所有墙的solid

    Private zhujie As String = ""
    ''' <summary>
    ''' Precision setting passed to SetNumericalValueByPrecision when the bar count is rounded in
    ''' AnalyRebarInfo.
    ''' </summary>
    Private JSJDValue As String = "JSJD" ''计算精度

    ''' <summary>
    ''' Keys 0..3 are the four slots produced by CarrierSplittingOfTieBarsInMasonryWall. A value is
    ''' Nothing when that slot has no piece; otherwise it is a Collection whose "GIRDER" and "SLAB"
    ''' entries are element-id lists, or Nothing when empty.
    ''' </summary>
    Private crossEdgeBeamDic As Dictionary(Of Integer, Collection) = Nothing ''存储四边圈梁或板的单体:1 粱，2 板

    ''' <summary>
    ''' Runs only on the base instance: it gathers pole and wall data, hands them to the
    ''' shape-specific class and then builds display data. A failed InitialCalcInfo or an unknown
    ''' shape name ends it with no rebars.
    ''' </summary>
    Public Overrides Sub Calc()
        If (InitialCalcInfo(mInfo) = False) Then
            Exit Sub
        End If
        ' JSJDValue is read here so that CalcQtWallTieRebarClass can copy it onto the chosen class
        ' for bar-count rounding.
        JSJDValue = GetValueByName("JSJD")
        kzdj = "柱定位"

        ' Returns Nothing for any shape name outside the 25 listed cases, and Calc then stops
        ' silently.
        Dim reClass As WallBaseGraphy = GetTheCalcClass(mInfo.ShapeName)
        If reClass Is Nothing Then
            Exit Sub
        End If

        ' The chosen class does the actual rebar creation; the display data below is built on this
        ' instance after it returns.
        CalcQtWallTieRebarClass(reClass) ''根据基础类生成具体类

        ''生成用显示所需数据
        CalcOtherSteelResult(curEle, eleFloor, "柱定位", "", "钢筋为层", "预留插筋超高")
    End Sub
    '构件编号调用相应计算类
    Private Function GetTheCalcClass(ByVal shapeName As String) As WallBaseGraphy
        ' Matching is exact and case-sensitive on ShapeName, so for example "QTWallL.1" gives
        ' QTWallClassL_1 while "qtwallL.1" gives Nothing.
        Dim reClass As WallBaseGraphy = Nothing

        Select Case shapeName
            Case "QTWall1.1"
                reClass = New QTWallClass1_1
            Case "QTWall1.2"
                reClass = New QTWallClass1_2
            Case "QTWall1.3"
                reClass = New QTWallClass1_3
            Case "QTWall1.4"
                reClass = New QTWallClass1_4
            Case "QTWall1.5"
                reClass = New QTWallClass1_5
            Case "QTWall1.6"
                reClass = New QTWallClass1_6
            Case "QTWall1.7"
                reClass = New QTWallClass1_7
            Case "QTWallL.1"
                reClass = New QTWallClassL_1
            Case "QTWallL.2"
                reClass = New QTWallClassL_2
            Case "QTWallL.3"
                reClass = New QTWallClassL_3
            Case "QTWallL.4"
                reClass = New QTWallClassL_4
            Case "QTWallL.5"
                reClass = New QTWallClassL_5
            Case "QTWallL.6"
                reClass = New QTWallClassL_6
            Case "QTWallL.7"
                reClass = New QTWallClassL_7
            Case "QTWallL.8"
                reClass = New QTWallClassL_8
            Case "QTWallT.1"
                reClass = New QTWallClassT_1
            Case "QTWallT.2"
                reClass = New QTWallClassT_2
            Case "QTWallT.3"
                reClass = New QTWallClassT_3
            Case "QTWallT.4"
                reClass = New QTWallClassT_4
            Case "QTWallT.5"
                reClass = New QTWallClassT_5
            Case "QTWallT.6"
                reClass = New QTWallClassT_6
            Case "QTWall10.1"
                reClass = New QTWallClass10_1
            Case "QTWall10.2"
                reClass = New QTWallClass10_2
            Case "QTWall10.3"
                reClass = New QTWallClass10_3
            Case "QTWall10.4"
                reClass = New QTWallClass10_4
        End Select

        Return reClass
    End Function
    ''根据基础类生成具体类
    Private Sub CalcQtWallTieRebarClass(ByVal baseWallClass As WallBaseGraphy)
        ' InitData runs first and the state computed by InitialCalcInfo is copied afterwards. Any
        ' field a shape class needs must be copied in this block, or that class sees only its
        ' default value.
        baseWallClass.InitData(Me) ''初始化 钢筋层，钢筋矩形,选中构件等
        baseWallClass.mBhcLen = mBhcLen
        baseWallClass.mTopH = mTopH
        baseWallClass.mBottomH = mBottomH
        baseWallClass.roateAng = roateAng
        baseWallClass.mInsertPt = mInsertPt
        baseWallClass.IsMirror = IsMirror
        baseWallClass.mObj = mObj
        baseWallClass.mObjPs = mObjPs
        baseWallClass.mInfo = mInfo
        baseWallClass.mPoleObj = mPoleObj
        baseWallClass.JSJDValue = JSJDValue
        ' Runs Calc on the freshly created instance, which now carries the same rotation, mirror
        ' flag, insertion point, outlines and precision as this one.
        baseWallClass.Calc()
    End Sub
    ''' <summary>
    ''' 初始化计算信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InitialCalcInfo(ByRef wpInfo As WallPoleInfo) As Boolean
        ' The "起始编号" property holds the pole element id as text; CInt below throws if that text is
        ' not numeric.
        Dim id As String = RevitLib.RevitDBOClass.GetPropertyValue(curEle, "起始编号", m_doc)
        If String.IsNullOrWhiteSpace(id) Then
            Return False
        End If
        ' Looks the pole up through Func.PubModule.doc, while the rest of the class uses m_doc.
        Dim poleEle As Element = Func.PubModule.doc.GetElement(New ElementId(CInt(id)))
        If poleEle Is Nothing Then
            Return False
        End If
        Dim shapeName As String = RevitLib.RevitDBOClass.GetPropertyValue(poleEle, "构件编号", m_doc)
        ' With the "上层柱宽向墙布筋" arrangement, a QTColumn0 pole gets no tie bars at all.
        Dim set1 As String = GetCalcSetValueByName("还原筋布置方式")
        If set1 = "上层柱宽向墙布筋" Then
            If shapeName = "QTColumn0" Then Return False
        End If

        ' Fills mInsertPt, roateAng and IsMirror; its Boolean result is ignored, so for a
        ' non-FamilyInstance or non-point location they keep their previous values.
        GetElemPointAngle(curEle, mInsertPt, roateAng, IsMirror)
        ' The wall thickness setting replaces the default 40, and it must be set before
        ' GetTheAdjustedGraphics and later steps use mBhcLen.
        mBhcLen = GetBrickWallBhc() ''获取当前选中墙体厚度

        ' Resolves the walls listed on the selected element against the pole; Nothing here means
        ' the pole does not match the wall selection.
        Dim wallInfo As RecoWallInfo = GetRecoWallInfo(curEle, poleEle)

        If wallInfo Is Nothing Then
            RebarEngine.PubModule.CalDoc.JudgeBox("墙体起始选中柱体出错，" & vbCrLf & "请检查选中柱体是否为柱定位所选柱体", CBase)
            Return False
        End If

        ''构件，未旋转到x正
        mPoleObj = GetTheAdjustedGraphics(shapeName, wallInfo)
        ' Stores the adjusted outline back on wallInfo so that RecoWallPoleParams below works on
        ' the corrected shape.
        wallInfo.PoleObj = mPoleObj
        Dim floorLayerList As List(Of Level) = RevitFloorClass.GetFloorLevels(m_doc)
        Dim poleParams(3) As RecoWallInfo.WallPoleParam
        ' Fills the four-entry poleParams array; an entry may stay Nothing, which becomes an empty
        ' length below.
        wallInfo.RecoWallPoleParams(curEle, roateAng, IsMirror, poleParams, Nothing, floorLayerList, 2)
        ' Keyed by the same four d1..d4 names that SetSideBhc looks up later. Each value is the
        ' rounded ExpendLen as text, e.g. 36.5 rounds (banker's rounding) to "36", and an entry is
        ' "" when its param is Nothing.
        Dim lens As New Collection
        Dim names() As String = {"拉筋长出砖前面d1", "拉筋长出砖后面d2", "拉筋长出砖侧面d3", "拉筋长出砖侧面d4"}
        For i As Integer = 0 To poleParams.Length - 1
            Dim poleParam As RecoWallInfo.WallPoleParam = poleParams(i)
            Dim tempStr As String = ""
            If poleParam Is Nothing = False Then
                tempStr = Math.Round(poleParam.ExpendLen)
            End If
            Dim tempStr2 As String = names(i)
            lens.Add(tempStr, tempStr2)
        Next


        Dim jsjd As String = GetValueByName("JSJD")
        ' A Nothing result is reported with the same message as a missing wallInfo.
        wpInfo = WallPoleInfo.NewWallPoleInfo(wallInfo, True, poleEle, jsjd, lens)

        If wpInfo Is Nothing Then
            RebarEngine.PubModule.CalDoc.JudgeBox("墙体起始选中柱体出错，请检查选中柱体" & vbCrLf & "是否为柱定位所选柱体", CBase)
            Return False
        End If

        Return True
    End Function
    ''' <param name="poleClassName">属于哪个表格类型</param>
    ''' <param name="wallInfo"></param>
    ''' <returns></returns>
    ''' <remarks>获取调整为x正的Pole图形</remarks>
    Private Function GetTheAdjustedGraphics(ByVal poleClassName As String, ByVal wallInfo As RecoWallInfo) As GraphicsBlock
        ' Takes the pole outline into the local frame and, for QTWall shapes, may swap it for a
        ' split piece or for a rectangle built along the first wall.
        Dim poleObj As GraphicsBlock
        Dim insertPt As PointDouble = wallInfo.InsertPt
        ' roateAng is in radians while the 2D helpers take degrees, e.g. π/2 becomes 90.
        Dim rAng As Double = Me.roateAng * 180 / Math.PI
        ' Same transform as GetRotateMirrorObj uses everywhere: rotate by 360 - rAng about the
        ' insertion point, then mirror if needed.
        poleObj = GetRotateMirrorObj(wallInfo.PoleObj, insertPt, rAng, Me.IsMirror)

        ' 砖墙里的柱子的正确形状分解后，不分解墙体
        If poleClassName.Contains("QTWall") Then
            ' The condition is true exactly for Shape10, ShapeT and ShapeL; Shape1,
            ' ShapeSingleWall and any other shape fall into the Else branch.
            If Not (wallInfo.WallPoleShape <> EnumWallPoleShape.Shape10 AndAlso wallInfo.WallPoleShape <> EnumWallPoleShape.ShapeT) OrElse wallInfo.WallPoleShape = EnumWallPoleShape.ShapeL Then
                Dim splitCopy() As GraphicsBlock = Nothing
                '' u型相交试验分解
                OverlayClass.FGMinGraphy(GraphicsMathLib.PubModule.CadObj, wallInfo.WallPoleObj, wallInfo.WallPoleObj, splitCopy)
                If splitCopy IsNot Nothing Then
                    If splitCopy.Length > 0 Then
                        For Each graphic As GraphicsBlock In splitCopy
                            ' Keeps only pieces for which IsVisible reports the pole insertion
                            ' point; all others are ignored.
                            If LayerObjectClass.IsVisible(graphic, wallInfo.InsertPt) Then ' 判断构件是有效图形
                                ' Each kept piece gets the same rotate/mirror as the pole so that
                                ' the containment test compares shapes in one frame.
                                graphic = GetRotateMirrorObj(graphic, insertPt, rAng, Me.IsMirror) ' 逆时针旋转和镜像图形
                                ' The comparison is against the current poleObj, which changes
                                ' inside the loop, so a later piece can replace an earlier one.
                                If Not LayerObjectClass.IsFullContain(poleObj, graphic) Then
                                    poleObj = graphic
                                End If
                            End If
                        Next
                    End If
                End If

            Else
                ''先将转角柱分解图形，在形成矩形边界，筛选出其中一个图形，一边为原柱的宽度，一边为原柱子的宽度加液为以插入点切线为垂线，再偏移原柱子宽度的一半的长度
                Dim poleBorderPts() As PointDouble = Nothing
                ' Builds the pole boundary without duplicate points.
                LayerObjectClass.UnionTransPsNoSame(CType(poleObj, UnionBlock), poleBorderPts) ' 用无相同点的方式写
                ' With two or fewer points no outline can be built, so the corners of the bounding
                ' rectangle are used instead.
                If poleBorderPts Is Nothing OrElse poleBorderPts.Length <= 2 Then
                    poleBorderPts = GraphicOperation.GetMbrPts(GraphicOperation.GetObjMbr(poleObj)) ' 有时形成的图形只有2个点
                End If

                ' Only the first wall id is used; its axis points and width drive the rectangle
                ' built below.
                Dim maxLenEle As Element = Me.m_doc.GetElement(wallInfo.GetWallsId()(0))
                Dim wall1 As New RecoWallInfo.Wall(maxLenEle)
                Dim reWallPt1 As PointDouble = wall1.pt1
                Dim reWallPt2 As PointDouble = wall1.pt2
                Dim width1 As Double = wall1.width

                ' 旋转此直线
                GetRotaLine(reWallPt1, reWallPt2)

                ' Both the wall angle and the per-point angles below are rounded to whole degrees,
                ' so the equality test in the loop tolerates small drift.
                Dim wAng As Double = Math.Round(ComponentMath.GetLineAngle(reWallPt1, reWallPt2)) ' 墙的角度
                ' 获取图形的插入点
                Dim insertOriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(poleObj.DblMbr)
                ' Projects the centre of the pole's bounding rectangle onto the wall axis, giving
                ' the reference point for all distances below.
                insertOriginPt = GraphicsMathLib.ComponentMath.NormalLineInterSect(insertOriginPt, reWallPt1, reWallPt2)

                Dim pt1 As New PointDouble
                Dim dis1 As Double = 0
                Dim dis2, dis_1, dis_2 As Double
                Dim pt_1, pt_2 As New PointDouble
                Dim shortPts() As PointDouble
                ' Each border point is projected onto the wall axis. Projections lying in the
                ' wall's own direction compete for pt1 by distance; all others compete for pt_1.
                ' The two farthest projections span the pole along the wall. dis2 holds an angle,
                ' not a distance.
                For Each pt As PointDouble In poleBorderPts
                    pt_2 = ComponentMath.NormalLineInterSect(pt, reWallPt1, reWallPt2)
                    dis2 = Math.Round(ComponentMath.GetLineAngle(pt_2, insertOriginPt))
                    dis_2 = Math.Round(GraphicsMathLib.ComponentMath.CalcDistance(pt_2, insertOriginPt))
                    ' 相同角度找最远的点
                    If dis2 = wAng Then
                        If dis_2 > dis1 Then
                            dis1 = dis_2
                            pt1 = pt_2
                        End If
                    Else ' 不相同角度的另一个墙的法线的最远的一个点
                        If dis_2 > dis_1 Then
                            dis_1 = dis_2
                            pt_1 = pt_2
                        End If
                    End If
                Next
                ' Reset so GetGirderPs starts with no output; only shortPts is used afterwards.
                shortPts = Nothing
                ' 获取图形
                Dim pt3 As PointDouble = pt1
                Dim pt4 As PointDouble = pt_1
                ' Integer assignment rounds half the wall width, e.g. 245 / 2 = 122.5 becomes 122
                ' (banker's rounding).
                Dim halfW As Integer = width1 / 2
                Dim tempPts() As PointDouble = Nothing
                ' Builds a band of half-width halfW around the pt3-pt4 segment; its outline points
                ' come back in shortPts.
                GraphySizeClass.GetGirderPs(pt3, pt4, halfW, tempPts, shortPts)

                ' One polyline per consecutive pair of outline points, so n points give n - 1
                ' segments.
                Dim gAllPlines(shortPts.Length - 2) As PolyLineBlock
                For ii As Integer = 0 To shortPts.Length - 2
                    gAllPlines(ii) = LayerObjectClass.ConstructGraphy(shortPts(ii), shortPts(ii + 1)) ''组成随意图形
                Next

                Dim newPolyGraphyObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(gAllPlines, Nothing)

                If (newPolyGraphyObj Is Nothing = False) Then
                    ' The new shape is taken only when the current pole outline does not already
                    ' fully contain it.
                    If (Not LayerObjectClass.IsFullContain(poleObj, newPolyGraphyObj)) Then
                        poleObj = newPolyGraphyObj ''以矩形为边线的图形
                    End If
                End If
            End If
        End If

        Return poleObj
    End Function
    ''获取旋转和镜像后的图形
    Private Function GetRotateMirrorObj(ByVal reObj As GraphicsBlock, ByVal insertPt As PointDouble, _
                                        ByVal rAng As Double, ByVal isMirror As Boolean) As GraphicsBlock
        ' A Nothing input passes straight through, so callers must handle Nothing themselves.
        If reObj Is Nothing Then
            Return Nothing
        End If

        ' Rotating by 360 - rAng undoes the instance rotation, e.g. an instance turned 30° is
        ' rotated by 330°.
        Dim tempObj As GraphicsBlock = LayerObjectClass.GetRotateObj(reObj, 360 - rAng, insertPt)

        If isMirror Then
            ' The mirror axis is the vertical line through insertPt, set by a second point 100
            ' units away at 90°.
            Dim mirrorPt As PointDouble = ComponentMath.GetExtendPt(insertPt, 90, 100)
            Return GeometryUtility.GetMirrorObj(tempObj, mirrorPt, insertPt)
        Else
            Return tempObj
        End If
    End Function
    Private Function GetRecoWallInfo(ByVal curEle As Element, ByVal poleEle As Element) As RecoWallInfo
        ' "墙两侧" holds comma-separated wall ids; CInt throws on any non-numeric item, and an empty
        ' property gives Nothing.
        Dim wallIds As String = RevitLib.RevitDBOClass.GetPropertyValue(curEle, "墙两侧", m_doc)
        If String.IsNullOrEmpty(wallIds) Then
            Return Nothing
        End If
        Dim wallIdstrs() As String = wallIds.Split(","c)
        Dim walls As New List(Of Element)
        Dim wallEIds As New List(Of ElementId)
        For Each tempId As String In wallIdstrs
            ' Ids whose element is missing are still added to wallEIds, while the Nothing element
            ' is skipped when the Wall list is built.
            Dim wallEId As New ElementId(CInt(tempId))
            Dim wallEle As Element = m_doc.GetElement(wallEId)
            wallEIds.Add(wallEId)
            walls.Add(wallEle)
        Next

        Dim poleObj As GraphicsBlock = Nothing ''构件旋转
        ' Draws the pole's 2D outline; without it no carrier can be matched.
        Graphics2D.GetGraphy(m_doc, m_app, poleEle, poleObj)
        If poleObj Is Nothing Then
            Return Nothing
        End If
        Dim shapeName As String = RevitLib.RevitDBOClass.GetPropertyValue(poleEle, "构件编号", m_doc)
        ''获取所有的Wall
        Dim allWalls As New List(Of RecoWallInfo.Wall)
        For Each ele As Element In walls
            If ele Is Nothing Then
                Continue For
            End If
            Dim wallItem As New RecoWallInfo.Wall(ele)
            allWalls.Add(wallItem)
        Next
        Dim recoWallInfo1 As New RecoWallInfo
        recoWallInfo1.PoleId = poleEle.Id
        recoWallInfo1.PoleObj = poleObj
        recoWallInfo1.SetListWall(allWalls)

        ''计算墙所对应的柱子
        Dim recoWallInfos As List(Of RecoWallInfo) = Nothing
        ' A pole whose type is not a QTWall is itself wrapped as a carrier wall; QTWall poles are
        ' matched through their outline.
        If Not shapeName.Contains("QTWall") Then
            Dim carrierInCWall As New RecoWallInfo.Wall(poleEle)
            recoWallInfo1.RecordCarrierInCWall(poleEle.Id, carrierInCWall, allWalls, recoWallInfos)
        Else
            ' 异形柱是只能一边布筋的
            recoWallInfo1.RecordCarrierInPole(poleEle.Id, poleObj, allWalls, recoWallInfos)
        End If

        ' No match yields Nothing, which InitialCalcInfo reports to the user.
        If recoWallInfos Is Nothing OrElse recoWallInfos.Count = 0 Then
            Return Nothing
        End If

        ' Only the first match is used even when several are recorded.
        Return recoWallInfos(0)
    End Function
    ''' <summary>
    ''' Keeps walls on the same level as eleFloor by comparing integer ids; ordering of the input is
    ''' kept.
    ''' </summary>
    Private Function GetSameFloorWall(ByVal wallList As List(Of Element)) As List(Of ElementId)
        Dim reWallEIdList As New List(Of ElementId)
        For Each wallItem As Element In wallList
            Dim wallLayer As Element = RevitFloorClass.GetElemFloorLevel(m_doc, wallItem)
            ' GetElemFloorLevel must return an element; a wall without a level would fail here.
            If eleFloor.Id.IntegerValue <> wallLayer.Id.IntegerValue Then
                Continue For
            End If
            reWallEIdList.Add(wallItem.Id)
        Next
        Return reWallEIdList
    End Function
    ''' <summary>
    ''' 图形与圈梁或板相交也算相交
    ''' </summary>
    ''' <param name="poleObj"></param>
    ''' <param name="incol"></param>
    ''' <param name="rangeSupportsList"></param>
    ''' <remarks></remarks>
    Public Sub RangeGetInsectSupportsIncludeTangent(ByVal poleObj As GraphicsBlock, ByVal incol As List(Of Element), ByVal curve As Curve,
                                                    ByRef rangeSupportsList As List(Of RecoWallInfo.Wall))

        ' Grows the pole outline by 2 so that walls only touching it still count as overlapping.
        Dim extendPlineObj As GraphicsBlock = Nothing
        ''获取构件的范围轮廓
        LayerObjectClass.GetExtenGraphy(poleObj, 2, extendPlineObj, False)

        Dim lineSPt As PointDouble = Nothing
        Dim lineEPt As PointDouble = Nothing
        Dim curveObj As GraphicsBlock = Nothing

        ' With no curve, the parallel-wall filter below is skipped and only the overlap test
        ' applies.
        If curve IsNot Nothing Then
            lineSPt = TransformGraphy.XYToPointDouble(curve.GetEndPoint(0))
            lineEPt = TransformGraphy.XYToPointDouble(curve.GetEndPoint(1))
            Dim lineAng As Double = ComponentMath.GetLineAngle(lineEPt, lineSPt)
            ' Both ends are pushed 10000 out along the line so that the intersection test acts on
            ' an effectively unbounded line.
            lineSPt = ComponentMath.GetExtendPt(lineSPt, lineAng + 180, 10000) ''线延长成无限长的
            lineEPt = ComponentMath.GetExtendPt(lineEPt, lineAng, 10000)

            curveObj = LayerObjectClass.ConstructGraphy(lineSPt, lineEPt)
        End If

        ' Tracks ids already accepted so the same element is never added twice.
        Dim reSupEIdList As New List(Of ElementId)

        For Each ele As Element In incol
            ''墙位置线与梁位置线平行时，墙位置线不与圈梁相交，可以继续运行
            Dim supEid As ElementId = ele.Id
            Dim wallItem As New RecoWallInfo.Wall(ele)
            ' Duplicate ids in incol are skipped.
            If wallItem Is Nothing OrElse reSupEIdList.Contains(supEid) Then
                Continue For
            End If

            ' A wall parallel to the curve is only considered when its outline actually crosses
            ' the extended line; non-parallel walls go straight to the overlap test.
            If curve IsNot Nothing AndAlso ComponentMath.IsParallel(lineSPt, lineEPt, wallItem.pt1, wallItem.pt2) Then
                If (Not LayerObjectClass.IsIntersection(curveObj, wallItem.originWallObj)) Then
                    Continue For
                End If
            End If

            ' rangeSupportsList must already be a list, because this only appends to it.
            If OverlayClass.IsOverGraphy(extendPlineObj, wallItem.originWallObj) Then
                rangeSupportsList.Add(wallItem)
                reSupEIdList.Add(supEid)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes walls no thicker than twice mBhcLen plus 25, e.g. with mBhcLen 20 the limit is 65,
    ''' so a width of 60 is removed and 70 stays.
    ''' </summary>
    Private Sub RemoveWall(ByRef list As List(Of RecoWallInfo.Wall))
        Dim wallwidth As Double = mBhcLen
        Dim i As Integer = 0
        While i < list.Count
            Dim wallItem As RecoWallInfo.Wall = list(i)
            If wallwidth * 2 + 25 >= wallItem.width Then
                ' The index only advances when nothing is removed, because Remove shifts later
                ' items down one slot.
                list.Remove(wallItem)
            Else
                i += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' 初始化子类所有的共有属性
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function InitMyBaseClass() As Boolean
        ' Type name of the selected element.
        zhujie = curEle.Parameter(BuiltInParameter.ELEM_TYPE_PARAM).AsValueString()

        Dim topH As Double = 0              ''获取到选中构件的底层图形
        Dim bottomH As Double = 0
        Dim bhc As Double = 0
        Dim sTGraphyObj As GraphicsBlock = Nothing
        Dim sDGraphyObj As GraphicsBlock = Nothing

        ' Gets the top and bottom outlines of the selected element together with its top and
        ' bottom heights.
        GraphicOperation.GetElemTopAndDownGraphy(curEle, sTGraphyObj, sDGraphyObj, topH, bottomH)

        ' The rounded element height, later used to size the search box downward from topH.
        bhc = Math.Round(topH - bottomH)
        Dim extenObj As GraphicsBlock = Nothing
        ' Grows the top outline by mBhcLen before it is taken into the local frame.
        LayerObjectClass.GetExtenGraphy(sTGraphyObj, mBhcLen, extenObj, True)

        ''旋转插入镜像获取图形
        Dim insPt As PointDouble = TransformGraphy.XYToPointDouble(mInsertPt)

        ' Same rotate/mirror as GetTheAdjustedGraphics, so mObj and mPoleObj share one local
        ' frame.
        mObj = GetRotateMirrorObj(extenObj, insPt, Me.roateAng * 180 / Math.PI, IsMirror)

        ' Heights are kept in feet here; consumers multiply by 304.8 again.
        mTopH = topH / 304.8
        mBottomH = bottomH / 304.8

        ' mObjPs is both input and output of GetExtendGraphy, which replaces the array and mObj
        ' when mBhcLen is not 0.
        mObjPs = GraphicOperation.GraphyTransOrderPs(mObj)
        GetExtendGraphy(mInfo.ShapeName, mObjPs, mObjPs, mObj) ''获取扩展的图形

        ' The extended shape must keep the same type as the raw top outline, otherwise calculation
        ' stops with a message.
        Dim sTtype As String = SameGraphyClass.GetJMType(sTGraphyObj)
        Dim mtype As String = SameGraphyClass.GetJMType(mObj)
        ''构件与选中构件判断
        If mtype <> sTtype Then
            RebarEngine.PubModule.CalDoc.JudgeBox("构件" & mInfo.ShapeName & "与当前选中的构件类型不一致！", CBase)
            Return False
        End If

        ' Built from the top outline, rotated into the local frame and used as the outline to
        ' split.
        Dim baseBottomGObj As GraphicsBlock = GetRotateMirrorObj(sTGraphyObj, insPt, Me.roateAng * 180 / Math.PI, IsMirror) ''获取墙体大图形
        Dim bottomGraphyPs() As PointDouble = GraphicOperation.GraphyTransOrderPs(baseBottomGObj)

        ' Always four slots, or Nothing for a shape the splitter does not handle.
        Dim dWallRebarInfo As Collection = CarrierSplittingOfTieBarsInMasonryWall(bottomGraphyPs, mPoleObj)

        ' Candidate ring beams and slabs intersecting the selected element; the later box searches
        ' are limited to these ids.
        Dim reC1 As List(Of Element) = RebarFunc.FilterElementClass.GetIntersectElements(m_doc, curEle, "圈梁$板", 0)
        Dim reEIdList As New List(Of ElementId)
        For Each ele As Element In reC1
            reEIdList.Add(ele.Id)
        Next

        ' Rebuilt on each call, so results from an earlier element never leak in.
        crossEdgeBeamDic = New Dictionary(Of Integer, Collection)
        ''在搭实图形中循环遍历图形，多边形时循环体内用不到
        For index As Integer = 1 To dWallRebarInfo.Count
            Dim tempObjStand As GraphicsBlock = dWallRebarInfo(index)
            If (tempObjStand Is Nothing) Then
                ' Empty slots still get a key, so GetlayeroutTopAndBottomHeight can index keys
                ' 0..3 without a missing-key error.
                crossEdgeBeamDic.Add(index - 1, Nothing)
                Continue For
            End If
            Dim tempAngle As Double = 0
            ' Odd slots (1, 3) accept beams at 90° and even slots (2, 4) at 180°; e.g. slot 2 (key
            ' 1) only keeps beams whose location line reads as 180°.
            If index Mod 2 = 1 Then
                tempAngle = 90
            ElseIf index Mod 2 = 0 Then
                tempAngle = 180
            End If
            Dim reD1Objs() As PointDouble = Nothing
            ' The piece's points are taken back to model coordinates so that the bounding box
            ' lines up with Revit elements.
            GraphicOperation.GraphyTransOrderPs(tempObjStand, reD1Objs)
            GetMirrorRotatePs(reD1Objs)
            Dim reListEle As List(Of Element) = Nothing

            ' The box spans topH down to topH - bhc, the full height of the selected element.
            Dim bBox As BoundingBoxXYZ = BoxRelate.ConstructBoundingBox(reD1Objs, topH, topH - bhc)
            If (reEIdList Is Nothing) Then
                reListEle = RevitIntersectClass.GetElementByBox(m_doc, bBox).ToList
            Else
                ' Restricts box hits to the beams and slabs found intersecting the element.
                reListEle = RevitIntersectClass.GetElementByBox(m_doc, bBox, reEIdList).ToList ''筛选出的与构件相交的圈梁$板
            End If

            Dim girderPt As New List(Of ElementId)
            Dim slabPt As New List(Of ElementId)

            If ((reListEle IsNot Nothing) AndAlso (reListEle.Count > 0)) Then
                Dim tempE As Element = Nothing
                For Each tempE In reListEle
                    ' The type is read from the element's type, not the instance; elements without
                    ' "构件编号" are skipped.
                    Dim type1 As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(tempE.GetTypeId), "构件编号", m_doc)
                    If String.IsNullOrWhiteSpace(type1) Then Continue For
                    ''获取梁的语句的数值
                    If "Girder$Girder0$Girder1$Girder2".Contains(type1) AndAlso type1.Equals("Girder0") = False Then
                        Dim lineCurve As Curve = GeometryGraphy.GetLocationCurve(tempE)
                        ' Only straight-line beams are used, since their direction is compared
                        ' below.
                        If lineCurve Is Nothing OrElse TypeOf (lineCurve) Is Autodesk.Revit.DB.Line = False Then
                            Continue For
                        End If
                        Dim eleSPt As PointDouble = TransformGraphy.XYToPointDouble(lineCurve.GetEndPoint(0))
                        Dim eleEPt As PointDouble = TransformGraphy.XYToPointDouble(lineCurve.GetEndPoint(1))
                        Dim lineAng1 As Double = ComponentMath.GetLineAngle(eleSPt, eleEPt)
                        ' Beams running at another angle than the slot's edge are ignored.
                        If ComponentMath.IsSameAngle(lineAng1, tempAngle) = False Then
                            Continue For
                        End If
                        girderPt.Add(tempE.Id)
                    ElseIf type1.Equals("Floor0") Then
                        ''获取板的语句的数值
                        slabPt.Add(tempE.Id)
                    End If
                Next

            End If
            ' Empty lists become Nothing so consumers can simply test IsNot Nothing.
            If girderPt.Count = 0 Then
                girderPt = Nothing
            End If

            If slabPt.Count = 0 Then
                slabPt = Nothing
            End If

            ' Both keys are always present, even when their value is Nothing.
            Dim intersectCol As New Collection
            intersectCol.Add(girderPt, "GIRDER")
            intersectCol.Add(slabPt, "SLAB")
            crossEdgeBeamDic.Add(index - 1, intersectCol)
        Next

        ' Solids are rebuilt for each wall id of mInfo; they are later used to trim bars at
        ' openings.
        listWallSolid = New List(Of Solid)
        wallDic = New Dictionary(Of PointDouble(), Solid)
        If mInfo.WallIds IsNot Nothing AndAlso mInfo.WallIds.Count > 0 Then
            For Each eId As ElementId In mInfo.WallIds
                Dim wallEle As Element = m_doc.GetElement(eId)
                Dim soild As Solid = GraphicOperation.ConstructSolid(wallEle)
                Dim WallInfo As New RecoWallInfo.Wall(wallEle)
                listWallSolid.Add(soild)
                ' Pairs the wall's axis end points with its solid; the hole check uses the axis to
                ' pick walls parallel to a bar.
                wallDic.Add(New PointDouble() {WallInfo.pt1, WallInfo.pt2}, soild)
            Next

        End If
        Return True

    End Function
    ''' <summary>
    ''' 判断顶圈梁或板$后板，把他们的位置找到一段就可以
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetlayeroutTopAndBottomHeight(ByVal indexArr As Integer(), ByRef topHeight As Double, ByRef lowHeight As Double)

        ' Heights come in millimetres. The top is lowered by the thickness of the upper crossing
        ' beam or slab and the bottom raised by the lower one. indexArr values must be keys 0..3
        ' of crossEdgeBeamDic, otherwise the indexer throws.
        Dim crossEleList As New List(Of ElementId)() ''记录的是单元墙的最高的一个圈梁
        Dim crossBoardList As New List(Of ElementId)()

        ' Beam and slab ids are merged over all requested slots without duplicates.
        For Each index As Integer In indexArr
            Dim tempcollection As Collection = Me.crossEdgeBeamDic(index)
            If tempcollection Is Nothing Then ''单体图形不相交
                Continue For
            End If
            Dim cross As List(Of ElementId) = CType(tempcollection("GIRDER"), List(Of ElementId))
            Dim board As List(Of ElementId) = CType(tempcollection("SLAB"), List(Of ElementId))
            If cross IsNot Nothing Then
                For Each groupEle As ElementId In cross
                    If crossEleList.Contains(groupEle) Then
                        Continue For
                    End If
                    crossEleList.Add(groupEle)
                Next
            End If

            If board IsNot Nothing Then
                For Each groupEleBoard As ElementId In board
                    If crossBoardList.Contains(groupEleBoard) Then
                        Continue For
                    End If
                    crossBoardList.Add(groupEleBoard)
                Next
            End If
        Next

        ''把所有的梁或板的的高度加进去
        Dim girderBaseInfo As List(Of NewElementBaseInfo) = GetAllLinkInfo(crossEleList, True)
        ' Either list may be Nothing when no ids were collected.
        Dim boardBaseInfo As List(Of NewElementBaseInfo) = GetAllLinkInfo(crossBoardList, False)

        ''墙高度
        Dim thisWallTopH As Double = mTopH * 304.8
        ' Converts the stored feet back to millimetres.
        Dim thisWallBottomH As Double = mBottomH * 304.8

        ''获取顶圈梁Info
        Dim upGirderParam As CrossInfoClass = IntersectionFilteringClass.GetUpperCrossInformation(girderBaseInfo, thisWallTopH, thisWallBottomH, ParamMgr)
        ' A slab is used only when no beam qualifies above.
        If upGirderParam Is Nothing Then
            upGirderParam = IntersectionFilteringClass.GetUpperCrossInformation(boardBaseInfo, thisWallTopH, thisWallBottomH, ParamMgr)
        End If

        ''获取底圈梁Info
        Dim downGirderParam As CrossInfoClass = IntersectionFilteringClass.GetLowerCrossInformation(girderBaseInfo, thisWallTopH, thisWallBottomH, ParamMgr)
        ' The same fallback from beam to slab applies below the wall.
        If downGirderParam Is Nothing Then
            downGirderParam = IntersectionFilteringClass.GetLowerCrossInformation(boardBaseInfo, thisWallTopH, thisWallBottomH, ParamMgr)
        End If

        ' Defaults to the full wall height when no beam or slab is found.
        topHeight = mTopH * 304.8
        lowHeight = mBottomH * 304.8

        ' E.g. a wall top of 3000 with a crossHeight of 240 gives a top of 2760.
        If upGirderParam IsNot Nothing Then
            topHeight = topHeight - upGirderParam.crossHeight ''获取圈梁的上表面
        End If

        ' The bottom is raised by the lower crossing's crossHeight.
        If downGirderParam IsNot Nothing Then
            lowHeight = lowHeight + downGirderParam.crossHeight
        End If
    End Sub

    ''' <summary>
    ''' 拉筋布在了梁上，梁的算法直接使用过来
    ''' </summary>
    ''' <param name="listEid"></param>
    ''' <param name="isGirder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAllLinkInfo(ByVal listEid As List(Of ElementId), ByVal isGirder As Boolean) As List(Of NewElementBaseInfo)

        ' An empty or Nothing list gives Nothing rather than an empty list.
        If listEid Is Nothing OrElse listEid.Count = 0 Then
            Return Nothing
        End If
        ''墙高度
        Dim thisWallTopH As Double = mTopH * 304.8
        Dim thisWallBottomH As Double = mBottomH * 304.8

        Dim relist As New List(Of NewElementBaseInfo)

        For Each tempEid As ElementId In listEid
            Dim tempE As Element = m_doc.GetElement(tempEid)
            If tempE Is Nothing Then
                Continue For
            End If

            Dim topAbsoluteH As Double = 0
            Dim downAbsoluteH As Double = 0
            Dim baseinfo As NewElementBaseInfo
            ''获取梁或板的上下标高
            If isGirder Then
                Dim lineCurve As Curve = GeometryGraphy.GetLocationCurve(tempE)
                If lineCurve Is Nothing Then
                    Continue For
                End If

                ' Sloped beams, whose end points differ by more than 0.001 in Z, are skipped.
                If Math.Abs((lineCurve.GetEndPoint(0) - lineCurve.GetEndPoint(1)).Z) > 0.001 Then ''高度不同跳过
                    Continue For
                End If
                ' For beams the out parameters are passed bottom first, then top.
                UpDownHeightClass.GetQFAbsoluteUDHeight(m_doc, m_app, tempE, downAbsoluteH, topAbsoluteH)
            Else
                Dim planFace As PlanarFace = GeometryGraphy.GetFloorTopPlanarFace(m_doc.Application, tempE)
                If (planFace Is Nothing) Then
                    Continue For
                End If
                ' Only slabs with a horizontal top face (normal Z within 0.001 of 1) are used.
                If (Math.Abs(planFace.FaceNormal.Z - 1) < 0.001) = False Then
                    Continue For
                End If

                ' For slabs the out parameters are passed top first, then bottom.
                UpDownHeightClass.GetBoardAbsoluteUDHeight(m_doc, m_doc.Application, tempE, topAbsoluteH, downAbsoluteH)

            End If
            ' Keeps elements that overlap the wall's height band with a tolerance of 1, e.g. for a
            ' wall at 0..3000 a beam with bottom 3000.5 is kept and one with bottom 3002 is
            ' dropped.
            If downAbsoluteH - 1 > thisWallTopH OrElse topAbsoluteH + 1 < thisWallBottomH Then ''只筛选这堵墙中的梁
                Continue For
            End If

            ' Wraps the element with its absolute top and bottom heights for
            ' IntersectionFilteringClass.
            baseinfo = New NewElementBaseInfo(tempE, "", topAbsoluteH, downAbsoluteH, Nothing, Nothing)
            relist.Add(baseinfo)

        Next
        Return relist

    End Function
    ''获取梁底标高
    ''相交图形
    Private Function GetGirderBottomH(ByVal indexArr As Integer()) As Double
        ' Returns, in millimetres, the height that caps bars under a beam or slab at the wall top,
        ' defaulting to the wall top itself.
        Dim castBeamList As New List(Of ElementId)
        Dim castBoardList As New List(Of ElementId) ''获取板
        For Each index As Integer In indexArr
            Dim tempcollection As Collection = Me.crossEdgeBeamDic(index)
            If tempcollection Is Nothing Then ''单体图形不相交
                Continue For
            End If

            Dim cross As List(Of ElementId) = CType(tempcollection("GIRDER"), List(Of ElementId))
            Dim board As List(Of ElementId) = CType(tempcollection("SLAB"), List(Of ElementId)) ''获取板
            If cross IsNot Nothing Then
                For Each tempEid As ElementId In cross
                    If castBeamList.Contains(tempEid) Then
                        Continue For
                    End If
                    castBeamList.Add(tempEid)
                Next
            End If


            If board IsNot Nothing Then
                For Each tempEid1 As ElementId In board
                    If castBoardList.Contains(tempEid1) Then
                        Continue For
                    End If
                    castBoardList.Add(tempEid1)
                Next
            End If
        Next

        Dim thisWallTopH As Double = mTopH * 304.8
        Dim thisWallBottomH As Double = mBottomH * 304.8

        ''第一步筛选开向梁和板的顶部在门窗顶部的插筋:板或梁的顶部高于洞口顶部，且在插筋上部，最接近此插筋的；
        Dim tempbottomH As Double = thisWallTopH
        ' The beam whose bottom sets tempbottomH.
        Dim girderInfo As Element = Nothing
        For Each tempEid As ElementId In castBeamList ''此时castBeamList只剩下梁
            Dim tempE As Element = m_doc.GetElement(tempEid)
            Dim topAbsoluteH As Double = 0
            Dim downAbsoluteH As Double = 0
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tempE, downAbsoluteH, topAbsoluteH)
            ' The beam must reach the wall top: its bottom at least 20 below the top, its top no
            ' more than 20 below the top, and its bottom above the wall bottom. E.g. with top
            ' 3000, a beam at 2760..3000 passes and the lowest passing bottom wins.
            If downAbsoluteH + 20 <= thisWallTopH AndAlso topAbsoluteH + 20 >= thisWallTopH AndAlso downAbsoluteH > thisWallBottomH Then
                If downAbsoluteH <= tempbottomH Then
                    tempbottomH = downAbsoluteH
                    girderInfo = tempE
                End If
            End If
        Next
        Dim bbox1 As BoundingBoxXYZ
        '' 应该要找出距离的这个插筋最近的圈梁上表面
        If girderInfo IsNot Nothing AndAlso castBeamList.Count > 1 Then
            castBeamList.Remove(girderInfo.Id)
            ' The box of the chosen beam, grown by 10 mm (converted to feet) on every side, finds
            ' beams touching it.
            bbox1 = girderInfo.BoundingBox(m_doc.GetElement(girderInfo.OwnerViewId))
            bbox1.Max = bbox1.Max + New XYZ(10 / 304.8, 10 / 304.8, 10 / 304.8)
            bbox1.Min = bbox1.Min - New XYZ(10 / 304.8, 10 / 304.8, 10 / 304.8)

            Dim grider1List As List(Of Element) = RevitIntersectClass.GetElementByBox(m_doc, bbox1, castBeamList).ToList

            For Each tempE As Element In grider1List
                Dim topAbsoluteH As Double = 0
                Dim downAbsoluteH As Double = 0
                ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tempE, topAbsoluteH, downAbsoluteH) ''获取构件的标高

                ' A touching beam whose height lies between the wall bottom and the current value
                ' lowers the cap further.
                If topAbsoluteH < tempbottomH AndAlso topAbsoluteH > thisWallBottomH Then
                    tempbottomH = topAbsoluteH
                End If
            Next
        End If

        ' Slabs are used only when no beam was chosen.
        If girderInfo Is Nothing AndAlso castBoardList.Count > 0 Then
            For Each bordEid As ElementId In castBoardList

                Dim tempE As Element = m_doc.GetElement(bordEid)
                Dim topB As Double = Double.MaxValue
                ' topB stays Double.MaxValue when the helper sets nothing, so such a slab never
                ' lowers the cap.
                Graphics2D.GetLowestTopestAreaGraphy(m_doc, m_app, tempE, Nothing, Nothing, Nothing, Nothing, topB)

                If topB < tempbottomH AndAlso topB > thisWallBottomH Then
                    tempbottomH = topB
                End If
            Next
        End If
        ' Without any qualifying beam or slab this is the wall top in millimetres.
        Return tempbottomH
    End Function

    ''砌体墙中拉结筋的切割，将砌体墙循环遍历，被构件相交的构件切开。
    Private Function CarrierSplittingOfTieBarsInMasonryWall(ByVal mObjPs() As PointDouble, ByVal poleObj As GraphicsBlock) As Collection
        ' Builds four slot outlines from the wall outline points, subtracts the pole from each and
        ' returns exactly four entries in fixed order. Slot positions are what crossEdgeBeamDic
        ' keys follow. The parameter shadows the mObjPs field; InitMyBaseClass passes the rotated
        ' top-outline points.
        Dim DDScallect As New Collection
        ' A single wall has no pole, so only slot 4 is filled, with the whole outline.
        If (mInfo.WallPoleShape = EnumWallPoleShape.ShapeSingleWall) Then '该种类型为一堵墙体，没有柱子信息
            DDScallect.Add(Nothing)
            DDScallect.Add(Nothing)
            DDScallect.Add(Nothing)
            DDScallect.Add(mObjPs)
        ElseIf mInfo.WallPoleShape = EnumWallPoleShape.Shape1 Then
            ' Shape1 is cut by lines through the pole centre perpendicular to edges 0-3 and 1-2,
            ' filling slots 2 and 4; its outline must have at least four points.
            Dim insertPt As PointDouble = ComponentMath.GetOriginPtByMbr(poleObj.DblMbr)
            Dim reP1 As PointDouble = ComponentMath.NormalLineInterSect(insertPt, mObjPs(0), mObjPs(3))
            Dim reP2 As PointDouble = ComponentMath.NormalLineInterSect(insertPt, mObjPs(1), mObjPs(2))
            DDScallect.Add(Nothing)
            DDScallect.Add(New PointDouble() {reP1, reP2, mObjPs(2), mObjPs(3), reP1})
            DDScallect.Add(Nothing)
            DDScallect.Add(New PointDouble() {mObjPs(0), mObjPs(1), reP2, reP1, mObjPs(0)})
        ElseIf mInfo.WallPoleShape = EnumWallPoleShape.ShapeL Then
            ' For L shapes, perpendiculars from point 3 onto edges 0-1 and 0-5 close the two arms
            ' in slots 1 and 2; at least six points are needed.
            Dim reP1 As PointDouble = ComponentMath.NormalLineInterSect(mObjPs(3), mObjPs(0), mObjPs(1))
            Dim reP2 As PointDouble = ComponentMath.NormalLineInterSect(mObjPs(3), mObjPs(0), mObjPs(5))
            DDScallect.Add(New PointDouble() {reP1, mObjPs(1), mObjPs(2), mObjPs(3), reP1})
            DDScallect.Add(New PointDouble() {reP2, mObjPs(3), mObjPs(4), mObjPs(5), reP2})
            DDScallect.Add(Nothing)
            DDScallect.Add(Nothing)
        ElseIf mInfo.WallPoleShape = EnumWallPoleShape.ShapeT Then
            ' For T shapes, perpendiculars from points 5 and 2 onto edge 0-7 close the arms in
            ' slots 1, 2 and 4; at least eight points are needed.
            Dim reP1 As PointDouble = ComponentMath.NormalLineInterSect(mObjPs(5), mObjPs(0), mObjPs(7))
            Dim reP2 As PointDouble = ComponentMath.NormalLineInterSect(mObjPs(2), mObjPs(0), mObjPs(7))
            DDScallect.Add(New PointDouble() {mObjPs(2), mObjPs(3), mObjPs(4), mObjPs(5), mObjPs(2)})
            DDScallect.Add(New PointDouble() {mObjPs(5), mObjPs(6), mObjPs(7), reP1, mObjPs(5)})
            DDScallect.Add(Nothing)
            DDScallect.Add(New PointDouble() {mObjPs(0), mObjPs(1), mObjPs(2), reP2, mObjPs(0)})
        ElseIf mInfo.WallPoleShape = EnumWallPoleShape.Shape10 Then
            ' A cross-shaped outline of twelve points fills all four slots directly from its
            ' corners.
            DDScallect.Add(New PointDouble() {mObjPs(2), mObjPs(3), mObjPs(4), mObjPs(5), mObjPs(2)})
            DDScallect.Add(New PointDouble() {mObjPs(5), mObjPs(6), mObjPs(7), mObjPs(8), mObjPs(5)})
            DDScallect.Add(New PointDouble() {mObjPs(10), mObjPs(11), mObjPs(8), mObjPs(9), mObjPs(10)})
            DDScallect.Add(New PointDouble() {mObjPs(0), mObjPs(1), mObjPs(2), mObjPs(11), mObjPs(0)})
        End If
        ''由算法分割的多段线在作差集,获取处于空隙中的图形
        If DDScallect Is Nothing OrElse DDScallect.Count <> 4 Then Return Nothing

        ' Each slot ring repeats its first point at the end, so k entries give k - 1 segments.
        Dim beBreakGObj As New Collection
        ' Empty slots stay as Nothing so the slot order survives.
        For Each dArr As PointDouble() In DDScallect
            If (dArr Is Nothing) Then
                beBreakGObj.Add(Nothing)
            Else
                Dim aGraphy(dArr.Length - 2) As PolyLineBlock
                For i As Integer = 0 To dArr.Length - 2
                    aGraphy(i) = LayerObjectClass.ConstructGraphy(dArr(i), dArr(i + 1))
                Next
                ''处于插入点的图形
                Dim reGraphyBol As GraphicsBlock = LayerObjectClass.ConstructGraphy(aGraphy, Nothing)

                ''用切割的图形与砌体墙作差
                Dim sbobjs() As UnionBlock = Nothing
                ' Subtracts the pole from the slot outline; only the first resulting piece is
                ' kept.
                OverlayClass.GetNotOverGraphy2(GraphicsMathLib.PubModule.CadObj, reGraphyBol, poleObj, sbobjs)

                ' When the subtraction leaves nothing, the slot becomes Nothing.
                If (sbobjs Is Nothing = False) Then
                    beBreakGObj.Add(sbobjs(0))
                Else
                    beBreakGObj.Add(Nothing)
                End If
            End If
        Next

        Return beBreakGObj
    End Function

    ''' <summary>
    ''' Intersects the line pt1-pt2 with each piece of a UnionBlock outline and keeps the nearest
    ''' and farthest crossing from pt1. poleObj must be a UnionBlock, otherwise DirectCast throws.
    ''' minPt and maxPt stay untouched when nothing crosses.
    ''' </summary>
    Private Function GetMinAndMaxDistSecPt(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal poleObj As GraphicsBlock,
                                           ByRef minPt As PointDouble, ByRef maxPt As PointDouble) As Boolean
        Dim tempStartPt As New PointDouble
        Dim tempEndPt As New PointDouble

        Dim minDis As Double = Double.MaxValue
        Dim maxDis As Double = Double.MinValue
        Dim findCross As Boolean = False
        ' Each part of the union is treated as one segment through its begin and end points.
        For Each tempObj As GraphicsBlock In DirectCast(poleObj, UnionBlock).data
            tempObj.GetBegEndPoint(tempStartPt, tempEndPt)
            ''获取墙体范围线与构件的交点
            Dim crossPt As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, tempStartPt, tempEndPt)
            ' Parts that do not cross the line are skipped.
            If ComponentMath.IsPtDblNothing(crossPt) Then
                Continue For
            End If
            findCross = True
            ' Distances are rounded, and strict comparisons keep the first crossing on ties.
            Dim crossDis As Double = Math.Round(ComponentMath.CalcDistance(pt1, crossPt))
            If crossDis < minDis Then
                minDis = crossDis
                minPt = crossPt
            End If
            If crossDis > maxDis Then
                maxDis = crossDis
                maxPt = crossPt
            End If
        Next
        Return findCross ''返回是否找到墙体范围线


    End Function
    ''' <summary>
    ''' 设置拉结筋的长度
    ''' </summary>
    ''' <param name="shapeName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetSideBhc(ByVal shapeName As String) As Dictionary(Of Integer, Double)
        ''先赋值，在选中柱子中获取赋值
        Dim sideBhcs As New Collection
        ' Without extentCol every side extends by mBhcLen. With it, a side whose stored length
        ' matches the element's parameter gets 0, e.g. stored "120" against 120.4 mm differs by
        ' 0.4 < 1, so that side gets 0.
        If mInfo.extentCol IsNot Nothing Then
            Dim BoundColNames() As String = {"拉筋长出砖前面d1", "拉筋长出砖后面d2", "拉筋长出砖侧面d3", "拉筋长出砖侧面d4"}
            For Each sideCol As String In BoundColNames
                ' Non-numeric text becomes NaN, the comparison below is then False, and the side
                ' extends by mBhcLen.
                Dim poleAbleOut As Double = If(IsNumeric(mInfo.extentCol(sideCol)), CDbl(mInfo.extentCol(sideCol)), Double.NaN)
                ' A missing parameter is swallowed and leaves Double.MaxValue, which also leads to
                ' mBhcLen.
                Dim poleSideLen As Double = Double.MaxValue
                Try
                    poleSideLen = RevitVersionClass.GetElemParameter(curEle, sideCol).AsDouble * 304.8
                Catch ex As Exception

                End Try
                ' The parameter is converted from feet by 304.8 before comparing against the
                ' stored millimetre value.
                If Math.Abs(poleAbleOut - poleSideLen) < 1 Then
                    sideBhcs.Add(0, sideCol)
                Else
                    sideBhcs.Add(mBhcLen, sideCol)
                End If
            Next
        Else
            ' Same four keys as above, so the lookups below always find their entry.
            sideBhcs.Add(mBhcLen, "拉筋长出砖前面d1")
            sideBhcs.Add(mBhcLen, "拉筋长出砖后面d2")
            sideBhcs.Add(mBhcLen, "拉筋长出砖侧面d3")
            sideBhcs.Add(mBhcLen, "拉筋长出砖侧面d4")
        End If


        ' Keys are 1-based edge numbers matched against i + 1 in GetExtendGraphy; edges without a
        ' key are not extended.
        Dim re As New Dictionary(Of Integer, Double)

        ' Names are matched by substring, so their order in this chain matters when one name
        ' contains another.
        If shapeName.Contains("QTWall1.2") Then  '' 有些名称相同，但是每个线伸长的值不同
            ''转角墙的第一个点应该是第四个拉筋长度d4
            re.Add(1, sideBhcs("拉筋长出砖侧面d4"))
            ' For QTWall1.2 edges 1, 4, 7 and 10 get d4, d1, d2 and d3.
            re.Add(4, sideBhcs("拉筋长出砖前面d1"))
            re.Add(7, sideBhcs("拉筋长出砖后面d2"))
            re.Add(10, sideBhcs("拉筋长出砖侧面d3"))
        ElseIf shapeName.Contains("QTWall1.3") Then
            re.Add(1, sideBhcs("拉筋长出砖侧面d4"))
            re.Add(4, sideBhcs("拉筋长出砖前面d1"))
            re.Add(7, sideBhcs("拉筋长出砖后面d2"))
        ElseIf shapeName.Contains("QTWall1.4") Then
            re.Add(2, sideBhcs("拉筋长出砖前面d1"))
            re.Add(5, sideBhcs("拉筋长出砖后面d2"))

        ElseIf shapeName.Contains("QTWall1.5") Then
            re.Add(1, sideBhcs("拉筋长出砖侧面d4"))
            re.Add(3, sideBhcs("拉筋长出砖后面d2"))
        Else
            ' Every other shape extends edge 1 by d4 and edge 3 by mBhcLen.
            re.Add(1, sideBhcs("拉筋长出砖侧面d4"))
            re.Add(3, mBhcLen)
        End If
        Return re
    End Function

    ''' <summary>
    ''' 有数量的不能加长，如L型的拉筋等
    ''' </summary>
    ''' <param name="shapeName"></param>
    ''' <param name="objPs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Sub GetExtendGraphy(ByVal shapeName As String, ByVal objPs() As PointDouble, ByRef reObjPs() As PointDouble,
                                ByRef reObj As GraphicsBlock)
        ' With zero extension the outputs are left as passed in, which for InitMyBaseClass is the
        ' unextended mObj and mObjPs.
        If mBhcLen = 0 Then
            Return
        End If

        ' Per-edge extension lengths, keyed by 1-based edge number.
        Dim bhcDic As Dictionary(Of Integer, Double) = SetSideBhc(shapeName)
        Dim cadData As New GraphicsBlockDataClass
        ' Each pair of consecutive points is one edge, numbered i + 1.
        For i As Integer = 0 To objPs.Count - 2
            Dim sPt As PointDouble = objPs(i)
            Dim ePt As PointDouble = objPs(i + 1)
            Dim extendI As Double = 0
            If bhcDic.ContainsKey(i + 1) Then
                extendI = bhcDic(i + 1)
            End If
            ' Passes twice the configured extension for the edge; edges without an entry get 0.
            cadData.DrawLine(sPt, ePt, i, extendI * 2)
        Next

        ' Rebuilds a closed area from the drawn, possibly extended, lines.
        Dim close As New CloseClassNew
        Dim outArr() As Collection = Nothing, holeArr() As Collection = Nothing
        close.SetData(cadData.Tkeylist, cadData.BlockInfoDic)
        close.GetMaxCloseArea(outArr, holeArr)
        Dim newCol As Collection = New Collection
        ' Only the first outer boundary and its first hole list are used.
        close.TransformIntOutClose(outArr(0), holeArr(0), newCol, False, 0)
        ' mObj and mObjPs are replaced together so they stay consistent.
        reObj = LayerObjectClass.ConstructAreaGraphy(newCol)
        reObjPs = GraphicOperation.GraphyTransOrderPs(reObj)
    End Sub

    Protected Sub RechangeGraphyPs(ByVal gjxx As String)
    End Sub

    ''' <summary>
    ''' Reads the instance's insertion point and rotation; for mirrored instances the angle is
    ''' reduced by π. Returns False, leaving outputs untouched, for non-FamilyInstance elements or
    ''' those without a point location.
    ''' </summary>
    Private Function GetElemPointAngle(ByVal elem As Element, ByRef rePt As XYZ, ByRef reAng As Double, ByRef isMirror As Boolean) As Boolean
        If TypeOf elem Is FamilyInstance = False Then
            Return False
        End If

        Dim famInstance As FamilyInstance = DirectCast(elem, FamilyInstance)

        If TypeOf famInstance.Location Is LocationPoint = False Then
            Return False
        End If

        Dim insertLocate As LocationPoint = DirectCast(famInstance.Location, LocationPoint)
        rePt = insertLocate.Point
        reAng = insertLocate.Rotation
        If famInstance.Mirrored Then
            isMirror = True
            ' E.g. a mirrored instance rotated π/2 gives -π/2.
            reAng = reAng - Math.PI
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns every crossing of segment pt1-pt2 with the outline's edges, or Nothing when obj is
    ''' not a UnionBlock or nothing crosses.
    ''' </summary>
    Protected Function GetLineBreakObj(ByVal obj As GraphicsBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PointDouble()
        If TypeOf obj Is UnionBlock = False Then
            Return Nothing
        Else
            Dim allPts() As PointDouble = Nothing

            ' Ordered boundary points; consecutive pairs form the edges tested below.
            LayerObjectClass.UnionTransOrderPs(DirectCast(obj, UnionBlock), allPts)
            Dim crossPts As New List(Of PointDouble)
            For i As Integer = 0 To allPts.Length - 2
                ' Only edges that actually cross the segment count.
                If (Not ComponentMath.IsSectSectBreak(allPts(i), allPts(i + 1), pt1, pt2)) Then
                    Continue For
                End If
                ' 相交直线不一定与直线pt1， pt2垂直，则相交点可以不等于法线与线的交点
                Dim crossPt As PointDouble = ComponentMath.GetTowLineIntersecPt(allPts(i), allPts(i + 1), pt1, pt2)
                ' Every crossing is kept, so a segment passing through the pole gives two.
                crossPts.Add(crossPt)
            Next
            If crossPts.Count = 0 Then
                Return Nothing
            Else
                ' Only a pair is reordered; the through-pole methods require exactly two, and the
                ' anchor methods take whichever is nearest ps(0).
                If crossPts.Count = 2 Then
                    GraphicOperation.PtOrder(crossPts(0), crossPts(1))
                End If
                Return crossPts.ToArray
            End If
        End If
    End Function

    ''' <summary>
    ''' Inverse of GetRotateMirrorObj: mirror about the vertical through the insertion point first,
    ''' then rotate by +rAng, taking local points back to model coordinates. Elements are changed in
    ''' place, which is why callers pass a Clone.
    ''' </summary>
    Protected Sub GetMirrorRotatePs(ByRef rePs() As PointDouble)
        Dim insertPt As PointDouble = TransformGraphy.XYToPointDouble(Me.mInsertPt)
        Dim rAng As Double = Me.roateAng * 180 / Math.PI
        ' Uses the element's own Mirrored flag; curEle must be a FamilyInstance or the cast
        ' throws.
        If DirectCast(curEle, FamilyInstance).Mirrored Then ''如果镜像存在
            Dim ptMirror As PointDouble = insertPt
            Dim ptNull As PointDouble = ComponentMath.GetExtendPt(insertPt, 90, 100)
            For i As Integer = 0 To rePs.Length - 1
                rePs(i) = ComponentMath.GetJXPt(ptMirror, ptNull, rePs(i))
            Next
        End If
        ' Rotation comes after mirroring, the reverse order of the forward transform.
        For i As Integer = 0 To rePs.Length - 1
            ComponentMath.RotatePoint(rePs(i), rAng, insertPt)
        Next
    End Sub

    ''拉筋是否垂直墙
    Protected Function IsVertical(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Boolean
        ' True within 1° of 90 or 270, e.g. 89.5 counts and 88 does not.
        Dim ang As Double = ComponentMath.GetLineAngle(pt1, pt2)
        If Math.Abs(ang - 90) < 1 OrElse Math.Abs(ang - 270) < 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the point of ps nearest pt, keeping the first on ties. ps must not be empty,
    ''' otherwise index -1 is used.
    ''' </summary>
    Protected Function GetShortPtPtToPs(ByVal pt As PointDouble, ByVal ps() As PointDouble) As PointDouble
        Dim shortDis As Double = Double.MaxValue
        Dim shortPtIndex As Integer = -1
        For i As Integer = 0 To ps.Length - 1
            Dim disI As Double = ComponentMath.CalcDistance(pt, ps(i))
            If disI < shortDis Then
                shortDis = disI
                shortPtIndex = i
            End If
        Next
        Return ps(shortPtIndex)
    End Function

    ''' <summary>
    ''' Non-numeric setting text gives 0, which callers treat as no embedding.
    ''' </summary>
    Protected Function GetEmbedLen() As Double
        Dim value As String = GetCalcSetValueByName("拉筋能够锚入柱子的长度")
        If IsNumeric(value) Then
            Return CDbl(value)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Evaluates the configured formula with d bound to the bar diameter; len receives the number
    ''' and jsj the text used in the length labels.
    ''' </summary>
    Protected Sub GetEmbedLenByPlantBar(ByVal gjxx As String, ByVal zj As Double, ByRef len As Double, ByRef jsj As String)
        Dim calStr As String = GetCalcSetValueByName("拉筋能够锚入柱中钢筋的长度")
        Dim jssMapData As New JssMapData(New String() {"d"}, New Object() {zj}, False)
        MyBase.CalcFormulaValue(calStr, jssMapData, len, jsj)
    End Sub
    ''' <summary>
    ''' A non-numeric setting falls back to 20.
    ''' </summary>
    Private Function GetBrickWallBhc() As Integer
        Dim value As String = GetCalcSetValueByName("直形墙体厚度")
        If IsNumeric(value) Then
            Return CInt(value)
        Else
            Return 20
        End If
    End Function

    ''' <summary>
    ''' Evaluates the lowercased formula with s, bhc and d, and never returns less than bhc, e.g. a
    ''' formula result of 15 with bhc 20 gives 20.
    ''' </summary>
    Protected Function GetBrickWallEndLen(ByVal s As Double, ByVal bhc As Double, ByVal zj As Double) As Double
        Dim formula As String = GetCalcSetValueByName("搭实弯弧长不小于2.5D两者取大").ToLower
        Dim jssMapData As New JssMapData(New String() {"s", "bhc", "d"}, New Object() {s, bhc, zj}, False)
        Dim endLen As Double = 0
        Dim jsj As String = Nothing
        MyBase.CalcFormulaValue(formula, jssMapData, endLen, jsj)
        Return Math.Max(endLen, bhc)
    End Function

    ''获取弯折的长度
    Protected Sub GetWallBendingLength(ByRef isWz As Boolean, ByRef wzLen As Double)
        Dim set1 As String = GetCalcSetValueByName("弯折是否取消")
        If set1.Equals("取消") = False Then
            isWz = True
        Else
            isWz = False
        End If

        Dim set2 As String = GetCalcSetValueByName("弯折长度")

        If IsNumeric(set2) Then
            wzLen = CDbl(set2)
        Else
            wzLen = 0
        End If

    End Sub
    ''判断是否添加弯钩
    Protected Function IsAddHook(ByVal lb As String, ByVal isWz As Boolean, ByVal wzLen As Double) As Boolean
        ' Enabled bending with a positive length rules out a hook. Otherwise only HPB300 bars, in
        ' any letter case, get one.
        If isWz AndAlso wzLen > 0 Then Return False
        Dim reBol As Boolean = False
        If lb.ToUpper.Equals("HPB300") Then ''isWz不选择时才有可能添加弯钩
            reBol = True
        End If
        Return reBol
    End Function
    ''判断是否添加弯折长度
    Protected Function IsAddWzLen(ByVal wzLen As Double, ByVal zj As Double, ByVal isHook As Boolean) As Boolean
        Dim reBol As Boolean = False
        ' AndAlso binds tighter than OrElse, so the bend needs more than 25 and at least 4.5·zj
        ' with a hook or 3·zj without. E.g. zj 8: with a hook 30 < 36 fails; without, 30 ≥ 24
        ' passes.
        If wzLen > 25 AndAlso (isHook AndAlso wzLen >= 4.5 * zj OrElse Not isHook AndAlso wzLen >= 3 * zj) Then
            reBol = True
        End If
        Return reBol
    End Function

    ''分析钢筋的信息
    Protected Function AnalyRebarInfo(ByVal gjxx As String, ByVal height As Double, ByRef gs As Integer, ByRef qbjl As Double, _
                                      ByRef reinInfo As ReinInfoAnalyClass, ByRef remainGj As RemainGjClass) As Boolean
        ' Works out the bar count gs for a layout height; returns False for empty gjxx or when the
        ' end allowances use up the whole height.
        If String.IsNullOrWhiteSpace(gjxx) Then
            Return False
        End If

        ' Parses the bar spec; the spacing JM, diameter zj, grade lb and barType used by every
        ' Create* method come from here.
        reinInfo = AnalyRebarInfo(gjxx)

        ' The end allowance is applied at both top and bottom.
        qbjl = GetBrickWallEndLen(reinInfo.JM, mBhcLen, reinInfo.zj) ''搭实弹弧长不小于2.5D两者取大
        ' E.g. height 2760 and qbjl 20 leave 2720.
        Dim tempHeight As Double = height - 2 * qbjl
        If tempHeight <= 0 Then ''没有位置放置钢筋
            Return False
        End If

        ' E.g. 2720 / 500 = 5.44, rounded to a whole count by the JSJD precision rule.
        gs = MyBase.SetNumericalValueByPrecision(Me.JSJDValue, (height - 2 * qbjl) / reinInfo.JM) ''墙体的钢筋的根数

        ' Carries the part of the height left over after gs spacings, used by CalcLayoutMoveLen to
        ' position each bar.
        remainGj = RemainGjClass.GetRemainClass(height - 2 * qbjl, reinInfo.JM, gs) ''如果有剩余

        Return True
    End Function
    ''解析钢筋的信息,(只要得出区别self等这些类型的一些信息)
    Private Function AnalyRebarInfo(ByVal gjxx As String) As ReinInfoAnalyClass
        ' Base parse of the spec; Nothing when it cannot be read.
        Dim tempReinInfo As ReinInfoAnalyClass = ReinInfoAnalyClass.AnalyBaseRebarInfo(gjxx)
        If tempReinInfo Is Nothing Then
            Return Nothing
        End If

        ' Fills the remaining values from the element and parameter manager.
        tempReinInfo.SetOtherValue(Nothing, CElem, ParamMgr, "预留插筋超高", "")
        Return tempReinInfo
    End Function
    ''创建只有一个形状的预留钢筋
    Protected Sub CreateNewOneShapedReservedRebarThroughPole(ByVal gjName As String, ByVal gjxx As String, _
                                                             ByVal ps() As PointDouble, ByVal hIndex() As Integer)
        ' Straight bar through the pole: ps(0) and ps(1) are the wall-side ends across the pole
        ' and ps(2) gives the bend direction. The bar is drawn only if the line crosses the pole
        ' outline exactly twice. Each side is checked against openings separately.
        If String.IsNullOrWhiteSpace(gjxx) Then Return
        ''获取层的顶标高和底标高
        Dim topH As Double = 0
        Dim bottomH As Double = 0
        ' Heights come back in millimetres, trimmed by any beam or slab over the given slots.
        GetlayeroutTopAndBottomHeight(hIndex, topH, bottomH)

        ' A layout height of zero or less means there is no room, so no bars are made.
        Dim layoutH As Double = Math.Round(topH - bottomH)
        If layoutH <= 0 Then Return
        ''岛入和判断
        Dim gs As Integer = 0
        Dim qbjl As Double = 0

        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainGj As RemainGjClass = Nothing
        ' gs, qbjl, reinInfo and remainGj are filled here.
        If AnalyRebarInfo(gjxx, layoutH, gs, qbjl, reinInfo, remainGj) = False Then Return
        Dim modulus As Double = reinInfo.JM


        ''计算拉筋的形状
        Dim brokenPlines() As PointDouble = GetLineBreakObj(mPoleObj, ps(0), ps(1))
        ' Anything but exactly two crossings stops the method, since the bar must pass through the
        ' pole.
        If brokenPlines Is Nothing OrElse brokenPlines.Length <> 2 Then Return
        ' Length of the bar inside the pole, used as the middle term of the label.
        Dim port1 As Double = Math.Round(ComponentMath.CalcDistance(brokenPlines(0), brokenPlines(1)))

        Dim isAddWz As Boolean = False
        Dim wzLen As Double = 0
        GetWallBendingLength(isAddWz, wzLen) ''获取弯折长度
        Dim isAddHook1 As Boolean = IsAddHook(reinInfo.lb, isAddWz, wzLen) ''是否添加弯钩

        ' ReDim Preserve ps(n + 1) makes n + 2 elements, e.g. 3 points become 5; the new array is
        ' local, so the caller's array is unchanged.
        ReDim Preserve ps(ps.Length + 1)

        ''确定离连接点近的点
        Dim dis1 As Double = ComponentMath.CalcDistance(ps(0), brokenPlines(0))
        ' The crossing nearer ps(0) goes second-to-last, so it pairs with the ps(0) side in the
        ' loop.
        Dim dis2 As Double = ComponentMath.CalcDistance(ps(0), brokenPlines(1))
        If dis1 < dis2 Then
            ps(ps.Length - 2) = brokenPlines(0)
            ps(ps.Length - 1) = brokenPlines(1)
        Else
            ps(ps.Length - 2) = brokenPlines(1)
            ps(ps.Length - 1) = brokenPlines(0)
        End If


        ''对点位进行镜像和旋转
        Dim mrPs() As PointDouble = ps.Clone

        ' Local points become model points; every bar below reuses them at its own height.
        GetMirrorRotatePs(mrPs)

        Dim barStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.Standard
        Dim HookOrientation As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 弯曲角度向左，向右
        Dim hookType As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 增根号的方向，向左，向右
        Dim zhujie As String = ""

        ' One bar per count, placed downward from the top.
        For i As Integer = 0 To gs - 1
            ' Offset of bar i from the top allowance, spreading the leftover height by remainGj.
            Dim tempSideMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinInfo.zj, modulus, remainGj) ''移动的距离，因为是布置到底层，所以必须有一个向上偏移量
            ' Heights descend from topH - qbjl, e.g. with topH 2760 and qbjl 20 the first bar sits
            ' at 2740 minus its offset.
            Dim tempHeight As Double = topH - qbjl - tempSideMoveLen
            ' A fresh clone per bar keeps edits from one bar out of the next.
            Dim newPtsTemp() As PointDouble = mrPs.Clone ''每个根数新的ps,新布置的筋的数组建立

            Dim eAng As Double = ComponentMath.GetLineAngle(newPtsTemp(1), newPtsTemp(0))
            ' The direction between points 2 and 0 serves as the bend direction at both ends.
            Dim sAng As Double = ComponentMath.GetLineAngle(newPtsTemp(2), newPtsTemp(0))

            Dim sPt As PointDouble = newPtsTemp(0)
            Dim zhujiePt As PointDouble = newPtsTemp(1)
            ' The two pole crossings, ordered by nearness to ps(0).
            Dim dAngPt As PointDouble = newPtsTemp(newPtsTemp.Length - 2)
            Dim ePt As PointDouble = newPtsTemp(newPtsTemp.Length - 1)
            Dim isZhuSIdePtTure As Boolean = True
            Dim isDSidePt As Boolean = True

            ' May pull sPt back to an opening edge by reference; on failure the main side is
            ' dropped and the bar starts at the pole crossing.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(dAngPt, sPt, tempHeight) = False Then  ''主筋有误
                isZhuSIdePtTure = False
                sPt = newPtsTemp(newPtsTemp.Length - 2)
            End If

            ' The same check on the other side; on failure the bar ends at the far pole crossing.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(ePt, zhujiePt, tempHeight) = False Then ''朝向有误
                isDSidePt = False
                zhujiePt = newPtsTemp(newPtsTemp.Length - 1)
            End If

            ' With both sides blocked there is nothing left to lay.
            If isZhuSIdePtTure = False AndAlso isDSidePt = False Then
                Continue For
            End If

            ' Rounded side lengths that make up the label.
            Dim eP1 As Double = Math.Round(ComponentMath.CalcDistance(sPt, dAngPt))
            Dim eP2 As Double = Math.Round(ComponentMath.CalcDistance(zhujiePt, ePt))
            ' The middle term is always the in-pole length.
            Dim str1 As String = port1

            Dim str2 As String = "插入长度"
            ' E.g. sides 300 and 300 around an in-pole 240 give "300+240+300".
            If isZhuSIdePtTure Then
                str2 = "主筋长度" & str2
                str1 = eP1 & "+" & str1
            End If
            If isDSidePt Then
                str2 = str2 & "朝向长度"
                str1 = str1 & "+" & eP2
            End If

            ''增加弯弧长
            Dim tempPtList As New List(Of PointDouble)
            ' The bar runs from the main-side end to the facing-side end.
            tempPtList.Add(sPt)
            tempPtList.Add(zhujiePt)
            ' Bend legs are added only when bending is on and long enough for the diameter and
            ' hook case.
            If isAddWz AndAlso IsAddWzLen(wzLen, reinInfo.zj, isAddHook1) Then '如果长度大于25；钢筋长度要大于2.5
                ' Each leg is shortened by half the diameter, e.g. wzLen 100 with zj 8 gives a 96
                ' offset.
                Dim wzPtS As PointDouble = ComponentMath.GetExtendPt(sPt, sAng, wzLen - reinInfo.zj / 2)
                Dim wzPtE As PointDouble = ComponentMath.GetExtendPt(zhujiePt, sAng, wzLen - reinInfo.zj / 2)
                tempPtList.Insert(0, wzPtS)
                tempPtList.Add(wzPtE)
                ' Label gains the bend length at both ends.
                str1 = wzLen & "+" & str1 & "+" & wzLen
                str2 = "弯弧长度(" & str2 & ")"
            End If


            Dim tempPreList As New List(Of XYZ)
            ' Lifts the 2D points to the bar's height as XYZ.
            GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, tempPreList)
            ' Each call creates one bar at one height; no orientation normal is passed for this
            ' shape.
            CalcNewRebar(gjxx, gjName, "预留插筋", reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tempPreList, str1, str2, reinInfo.barType, 1, "", modulus, _
                         Nothing, isAddHook1, zhujie, zhujie, barStyle, HookOrientation, hookType, True, Nothing, False)
        Next
    End Sub


    ''创建一个钢筋锚入柱子
    Protected Sub CreateNewOneShapedReservedRebarAnchorIntoPole(ByVal gjName As String, ByVal gjxx As String, _
                                                                ByVal ps() As PointDouble, ByVal hIndex() As Integer)
        ' Straight bar that stops at the pole face and optionally runs on into it by the
        ' "拉筋能够锚入柱子的长度" setting. ps(1) is replaced in the caller's array by the crossing nearest
        ' ps(0), so callers see the trimmed end.
        If String.IsNullOrWhiteSpace(gjxx) Then Return
        ''获取层的顶标高和底标高
        Dim topH As Double = 0
        Dim bottomH As Double = 0
        ' Heights in millimetres after beam and slab trimming.
        GetlayeroutTopAndBottomHeight(hIndex, topH, bottomH)
        Dim layoutH As Double = Math.Round(topH - bottomH)
        If layoutH <= 0 Then Return
        ''岛入和判断
        Dim gs As Integer = 0
        Dim qbjl As Double = 0


        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainGj As RemainGjClass = Nothing
        ' No bars when the spec is empty or the height is used up.
        If AnalyRebarInfo(gjxx, layoutH, gs, qbjl, reinInfo, remainGj) = False Then Return
        Dim modulus As Double = reinInfo.JM
        Dim barType As Autodesk.Revit.DB.Structure.RebarBarType = reinInfo.barType

        ''计算拉筋的形状
        Dim brokenPlines() As PointDouble = GetLineBreakObj(mPoleObj, ps(0), ps(1))
        ' Any number of crossings is accepted; only the one nearest ps(0) is used.
        If brokenPlines Is Nothing OrElse brokenPlines.Length = 0 Then Return
        ' Element assignment writes into the caller's array.
        ps(1) = GetShortPtPtToPs(ps(0), brokenPlines)

        ''计算预留钢筋锚入柱子的长度
        Dim embedLen As Double = GetEmbedLen()

        ' Bending settings decide both the hook and the end legs.
        Dim isAddWz As Boolean = False
        Dim wzLen As Double = 0
        GetWallBendingLength(isAddWz, wzLen) ''获取弯折的长度和判断是否要形成弯折
        Dim isHook As Boolean = IsAddHook(reinInfo.lb, isAddWz, wzLen)


        ''对点位进行镜像和旋转
        Dim mrPs() As PointDouble = ps.Clone

        ' Same model-coordinate transform as the other methods; ps itself stays local.
        GetMirrorRotatePs(mrPs)

        Dim barStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.Standard
        Dim HookOrientation As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 弯曲角度向左，向右
        Dim hookType As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 增根号的方向，向左，向右
        Dim zhujie As String = ""

        For i As Integer = 0 To gs - 1
            Dim tempSideMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinInfo.zj, modulus, remainGj) ''移动的距离，因为是布置到底层，所以必须有一个向上偏移量
            ' Height of this bar below the top allowance.
            Dim tempHeight As Double = topH - qbjl - tempSideMoveLen
            Dim newPtsTemp() As PointDouble = mrPs.Clone ''每个根数新的ps,新布置的筋的数组建立

            ' Direction from the wall end toward the pole, used for the embedded extension.
            Dim eAng As Double = ComponentMath.GetLineAngle(newPtsTemp(1), newPtsTemp(0))
            Dim sAng As Double = ComponentMath.GetLineAngle(newPtsTemp(2), newPtsTemp(0))

            Dim sPt As PointDouble = newPtsTemp(0) ''主筋的点
            Dim zhujiePt As PointDouble = newPtsTemp(1) ''朝向，创建通长的
            Dim isZhuSIdePtTure As Boolean = True
            ' Only the main side is checked; a blocked bar is skipped entirely.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt, sPt, tempHeight) = False Then  ''主筋有误
                isZhuSIdePtTure = False
                sPt = newPtsTemp(1)
            End If


            If isZhuSIdePtTure = False Then
                Continue For
            End If
            ''原来是按照以线与构件的交点计算的现在修改为直接以插入点计算
            Dim eP1 As Double = Math.Round(ComponentMath.CalcDistance(sPt, zhujiePt))
            ' Rounded wall-side length, the first term of the label.
            Dim str1 As String = eP1
            Dim str2 As String = "主筋长度"

            ''如何不能伸长的则不执行代码
            If embedLen > 0 Then
                ' Extends past the pole face by embedLen, shortened by half a diameter when
                ' bending is on, e.g. 200 with zj 6 gives 197.
                zhujiePt = ComponentMath.GetExtendPt(zhujiePt, eAng, embedLen - (If(isAddWz, reinInfo.zj / 2, 0)))
                str1 = str1 & "+" & embedLen
                str2 = str2 & "弯弧长度"
            End If

            ''增加弯弧长
            Dim tempPtList As New List(Of PointDouble)
            ' The bar runs from the wall end to the pole end.
            tempPtList.Add(sPt)
            tempPtList.Add(zhujiePt)
            ' Both ends get a bend leg along the same direction when the length check passes.
            If isAddWz AndAlso IsAddWzLen(wzLen, reinInfo.zj, isHook) Then '如果长度大于25；钢筋长度要大于2.5
                Dim wzPtS As PointDouble = ComponentMath.GetExtendPt(sPt, sAng, wzLen - reinInfo.zj / 2)
                Dim wzPtE As PointDouble = ComponentMath.GetExtendPt(zhujiePt, sAng, wzLen - reinInfo.zj / 2)
                tempPtList.Insert(0, wzPtS)
                tempPtList.Add(wzPtE)
                str1 = wzLen & "+" & str1 & "+" & wzLen
                str2 = "弯弧长度(" & str2 & ")"
            End If


            Dim tempPreList As New List(Of XYZ)
            GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, tempPreList)
            ' A Nothing orientation lets CalcNewRebar work without a normal.
            Dim chaoxiang As XYZ = Nothing ''有弯弧长，有钢筋锚入柱子的，朝向隔断长度不一样
            ' A straight two-point bar does not define a plane, so a point offset by wzLen is
            ' added only to compute the normal of the bar's layer.
            If tempPreList.Count = 2 AndAlso wzLen <> 0 Then ''朝向和长度一样长
                Dim curveArr As New CurveArray
                Dim newPt As PointDouble = ComponentMath.GetExtendPt(zhujiePt, sAng, wzLen)
                tempPtList.Add(newPt)
                Dim vertiaclList As List(Of XYZ) = Nothing
                GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, vertiaclList)
                ' Three points give a plane whose normal is passed to CalcNewRebar.
                chaoxiang = GetLayerNormal(vertiaclList)
            End If

            ' One bar per height; gjName groups all bars of this call.
            CalcNewRebar(gjxx, gjName, "预留插筋", reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tempPreList, str1, str2, barType, 1, "", modulus, _
                         chaoxiang, isHook, zhujie, zhujie, barStyle, HookOrientation, hookType, True, Nothing, False)
        Next

    End Sub

    ''' <summary>
    ''' Like the pole-anchor version, but the embedded length comes from the formula evaluated with
    ''' the bar diameter and is labelled with its formula text. Only the start end gets a bend leg.
    ''' ps(1) in the caller's array is trimmed to the nearest pole crossing.
    ''' </summary>
    Protected Sub CreateNewOneShapedReinforcement(ByVal gjName As String, ByVal gjxx As String, _
                                                  ByVal ps() As PointDouble, ByVal hIndex() As Integer)
        If String.IsNullOrWhiteSpace(gjxx) Then Return
        ''获取层的顶标高和底标高
        Dim topH As Double = 0
        Dim bottomH As Double = 0
        ' Heights in millimetres after trimming by beams or slabs.
        GetlayeroutTopAndBottomHeight(hIndex, topH, bottomH)
        Dim layoutH As Double = Math.Round(topH - bottomH)
        If layoutH <= 0 Then Return
        ''岛入和判断
        Dim gs As Integer = 0
        Dim qbjl As Double = 0

        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainGj As RemainGjClass = Nothing
        If AnalyRebarInfo(gjxx, layoutH, gs, qbjl, reinInfo, remainGj) = False Then Return
        Dim modulus As Double = reinInfo.JM
        Dim barType As Autodesk.Revit.DB.Structure.RebarBarType = reinInfo.barType
        ''计算拉筋的形状
        Dim brokenPlines() As PointDouble = GetLineBreakObj(mPoleObj, ps(0), ps(1))
        ' Without a crossing there is no pole face to stop at.
        If brokenPlines Is Nothing OrElse brokenPlines.Length = 0 Then Return
        ' The crossing nearest the wall point becomes the bar end, in the caller's array too.
        ps(1) = GetShortPtPtToPs(ps(0), brokenPlines)


        ''计算预留钢筋锚入在柱中钢筋的长度
        Dim embedLen As Double = 0
        Dim jsj As String = ""
        ' embedLen and jsj come from the "拉筋能够锚入柱中钢筋的长度" formula.
        GetEmbedLenByPlantBar(gjxx, reinInfo.zj, embedLen, jsj)

        Dim isAddWz As Boolean = False
        Dim wzLen As Double = 0
        GetWallBendingLength(isAddWz, wzLen) ''获取弯折的长度和判断是否要形成弯折
        Dim isHook As Boolean = IsAddHook(reinInfo.lb, isAddWz, wzLen)


        ''对点位进行镜像和旋转
        Dim mrPs() As PointDouble = ps.Clone

        GetMirrorRotatePs(mrPs)

        Dim barStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.Standard
        Dim HookOrientation As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 弯曲角度向左，向右
        Dim hookType As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 增根号的方向，向左，向右
        Dim zhujie As String = ""

        ' One bar per count.
        For i As Integer = 0 To gs - 1
            Dim tempSideMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinInfo.zj, modulus, remainGj) ''移动的距离，因为是布置到底层，所以必须有一个向上偏移量
            Dim tempHeight As Double = topH - qbjl - tempSideMoveLen
            Dim newPtsTemp() As PointDouble = mrPs.Clone ''每个根数新的ps,新布置的筋的数组建立

            ' Direction toward the pole, used for the embedded extension.
            Dim eAng As Double = ComponentMath.GetLineAngle(newPtsTemp(1), newPtsTemp(0))
            Dim sAng As Double = ComponentMath.GetLineAngle(newPtsTemp(2), newPtsTemp(0))

            Dim sPt As PointDouble = newPtsTemp(0) ''主筋的点
            Dim zhujiePt As PointDouble = newPtsTemp(1) ''朝向，创建通长的
            Dim isZhuSIdePtTure As Boolean = True
            ' A blocked main side skips the bar.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt, sPt, tempHeight) = False Then  ''主筋有误
                isZhuSIdePtTure = False
                sPt = newPtsTemp(1)
            End If


            If isZhuSIdePtTure = False Then
                Continue For
            End If
            ''长度值为插入点与构件实体的相交点
            Dim eP1 As Double = Math.Round(ComponentMath.CalcDistance(sPt, zhujiePt))

            ' Rounded wall-side length, the first term of the label.
            Dim str1 As String = eP1
            Dim str2 As String = "主筋长度"

            If embedLen > 0 Then
                ' Unlike the pole-anchor version, the full embedLen is added without the
                ' half-diameter reduction.
                zhujiePt = ComponentMath.GetExtendPt(zhujiePt, eAng, embedLen)
                ' The label shows the formula text rather than the number.
                str1 = str1 & "+" & jsj
                str2 = str2 & "弯弧长度"
            End If

            ''增加弯弧长
            Dim tempPtList As New List(Of PointDouble)
            tempPtList.Add(sPt)
            tempPtList.Add(zhujiePt)
            ' Only a start leg is added here; the pole end keeps no bend.
            If isAddWz AndAlso IsAddWzLen(wzLen, reinInfo.zj, isHook) Then '如果长度大于25；钢筋长度要大于2.5
                Dim wzPtS As PointDouble = ComponentMath.GetExtendPt(sPt, sAng, wzLen - reinInfo.zj / 2)
                tempPtList.Insert(0, wzPtS)
                ' Label gains the bend length at the start only.
                str1 = wzLen & "+" & str1
                str2 = "弯弧长度(" & str2
            End If


            Dim tempPreList As New List(Of XYZ)
            GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, tempPreList)
            Dim chaoxiang As XYZ = Nothing ''有弯弧长，有钢筋锚入柱子的，朝向隔断长度不一样
            ' Whenever the bar is a single segment, a third point offset by wzLen - zj/2 is used
            ' to find its layer normal.
            If tempPreList.Count = 2 Then ''朝向和长度一样长
                Dim curveArr As New CurveArray
                Dim newPt As PointDouble = ComponentMath.GetExtendPt(zhujiePt, sAng, wzLen - reinInfo.zj / 2)
                tempPtList.Add(newPt)
                Dim vertiaclList As List(Of XYZ) = Nothing
                GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, vertiaclList)
                chaoxiang = GetLayerNormal(vertiaclList)
            End If

            ' The ninth-from-last argument differs from other calls here: "" instead of zhujie.
            CalcNewRebar(gjxx, gjName, "预留插筋", reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tempPreList, str1, str2, barType, 1, "", modulus, _
                         chaoxiang, isHook, zhujie, "", barStyle, HookOrientation, hookType, True, Nothing, False)
        Next
    End Sub
    ''工程量创建开向两边口部的拉筋
    Protected Sub CreateNewUShapedReinforcement(ByVal gjName As String, ByVal gjxx As String, _
                                                  ByVal ps() As PointDouble, ByVal hIndex() As Integer)
        ' Bar open toward both ends: ps(0)-ps(1) and ps(2)-ps(3) are two legs, each trimmed to its
        ' nearest pole crossing in the caller's array. The base runs between the two wall points.
        ' Both legs must pass the opening check for a bar to be made.
        If String.IsNullOrWhiteSpace(gjxx) Then Return
        ''获取层的顶标高和底标高
        Dim topH As Double = 0
        Dim bottomH As Double = 0
        ' Heights in millimetres after beam and slab trimming.
        GetlayeroutTopAndBottomHeight(hIndex, topH, bottomH)
        Dim layoutH As Double = Math.Round(topH - bottomH)
        If layoutH <= 0 Then Return
        ''岛入和判断
        Dim gs As Integer = 0
        Dim qbjl As Double = 0

        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainGj As RemainGjClass = Nothing
        If AnalyRebarInfo(gjxx, layoutH, gs, qbjl, reinInfo, remainGj) = False Then Return
        Dim modulus As Double = reinInfo.JM
        Dim barType As Autodesk.Revit.DB.Structure.RebarBarType = reinInfo.barType
        ''墙最小凹进距离
        Dim minCollLen As Double = RevitVersionClass.GetElemParameter(curEle, "最小凹进距离").AsDouble * 304.8
        ' Crossings for the first leg.
        Dim brokenPlines1() As PointDouble = GetLineBreakObj(mPoleObj, ps(0), ps(1))
        ' Crossings for the second leg.
        Dim brokenPlines2() As PointDouble = GetLineBreakObj(mPoleObj, ps(2), ps(3))
        ' Both legs need at least one crossing.
        If brokenPlines1 Is Nothing OrElse brokenPlines2 Is Nothing Then Return
        ''此处应该是将垂直与每个钢筋形状的点的图形修改到原点上（插入点上)
        ps(1) = GetShortPtPtToPs(ps(0), brokenPlines1)
        ' Second leg trimmed to its nearest crossing.
        ps(3) = GetShortPtPtToPs(ps(2), brokenPlines2)

        ''计算预留钢筋锚入在柱中钢筋的长度
        Dim embedLen As Double = 0
        ' Formula text for the labels.
        Dim jsj As String = ""
        ' Embedded length from the formula with the bar diameter.
        GetEmbedLenByPlantBar(gjxx, reinInfo.zj, embedLen, jsj)

        Dim isAddWz As Boolean = False
        Dim wzLen As Double = 0
        GetWallBendingLength(isAddWz, wzLen) ''获取弯折的长度和判断是否要形成弯折
        Dim isHook As Boolean = IsAddHook(reinInfo.lb, isAddWz, wzLen)


        ''对点位进行镜像和旋转
        Dim mrPs() As PointDouble = ps.Clone

        GetMirrorRotatePs(mrPs)

        Dim barStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.Standard
        Dim HookOrientation1 As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 弯曲角度向左，向右
        Dim HookOrientation2 As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 弯曲角度向左，向右
        Dim zhujie As String = ""

        ' One bar per count.
        For i As Integer = 0 To gs - 1
            Dim tempSideMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinInfo.zj, modulus, remainGj) ''移动的距离，因为是布置到底层，所以必须有一个向上偏移量
            Dim tempHeight As Double = topH - qbjl - tempSideMoveLen
            Dim newPtsTemp() As PointDouble = mrPs.Clone ''每个根数新的ps,新布置的筋的数组建立

            ' Direction toward the pole from the first leg, applied to both legs' embedded
            ' extension.
            Dim eAng As Double = ComponentMath.GetLineAngle(newPtsTemp(1), newPtsTemp(0))
            Dim sAng As Double = ComponentMath.GetLineAngle(newPtsTemp(2), newPtsTemp(0))

            Dim sPt As PointDouble = newPtsTemp(0) ''第一根主筋的点
            Dim zhujiePt1 As PointDouble = newPtsTemp(1) ''第一根朝向，创建通长的


            Dim sPt1 As PointDouble = newPtsTemp(2) ''第二根主筋的点
            Dim zhujiePt2 As PointDouble = newPtsTemp(3) ''第二根朝向，创建通长的
            Dim isSideTrue As Boolean = True
            ' Opening check on the first leg; the reference may move sPt.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt1, sPt, tempHeight) = False Then  ''第一主筋有误
                isSideTrue = False
            End If
            ''第二根钢筋有误
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt2, sPt1, tempHeight) = False Then
                ' Either leg failing skips the bar.
                isSideTrue = False
            End If

            ' Both legs must be usable because the bar is one continuous piece.
            If isSideTrue = False Then
                Continue For
            End If

            ' Rounded leg lengths used in the label.
            Dim port1 As Double = Math.Round(ComponentMath.CalcDistance(sPt, zhujiePt1))
            Dim port2 As Double = Math.Round(ComponentMath.CalcDistance(sPt1, zhujiePt2))
            ' E.g. legs 300 and 300 with a 120 recess and mBhcLen 20 give "300+120宽-20+300".
            Dim str1 As String = port1 & "+" & minCollLen & "宽-" & mBhcLen & "+" & port2

            Dim str2 As String = "主筋长度"

            ' Both pole ends extend by the same embedded length.
            If embedLen > 0 Then
                zhujiePt1 = ComponentMath.GetExtendPt(zhujiePt1, eAng, embedLen)
                zhujiePt2 = ComponentMath.GetExtendPt(zhujiePt2, eAng, embedLen)
                ' The formula text appears at both ends of the label.
                str1 = jsj & "+" & str1 & "+" & jsj
                str2 = "弯弧长度+" & str2 & "弯弧长度"

            End If

            Dim tempPtList As New List(Of PointDouble)

            ' Point order runs pole end 1, wall point 1, wall point 2, pole end 2, so the base
            ' lies between the wall points.
            tempPtList.Add(zhujiePt1)
            tempPtList.Add(sPt)
            tempPtList.Add(sPt1)
            tempPtList.Add(zhujiePt2)

            Dim tempPreList As New List(Of XYZ)
            GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, tempPreList)
            ' No normal is passed; the four points already fix the plane.
            CalcNewRebar(gjxx, gjName, "预留插筋", reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tempPreList, str1, str2, barType, 1, "", modulus, _
                         Nothing, isHook, zhujie, zhujie, barStyle, HookOrientation1, HookOrientation2, True, Nothing, False)
        Next
    End Sub

    ''创建L型贯通柱子的预留钢筋
    Protected Sub CreateNewLShapedReservedRebarThroughPole(ByVal gjName As String, ByVal gjxx As String, _
                                                           ByVal ps() As PointDouble, ByVal angPs() As PointDouble, ByVal hIndex() As Integer)
        ' L-shaped bar through the pole: ps(0) and ps(2) are the wall ends of the two arms meeting
        ' at ps(1), and angPs gives each arm's bend direction. angPs is transformed in place, so
        ' the caller's array changes.
        If String.IsNullOrWhiteSpace(gjxx) Then Return
        ''获取层的顶标高和底标高
        Dim topH As Double = 0
        Dim bottomH As Double = 0
        ' Heights in millimetres after beam and slab trimming.
        GetlayeroutTopAndBottomHeight(hIndex, topH, bottomH)
        Dim layoutH As Double = Math.Round(topH - bottomH)
        If layoutH <= 0 Then Return
        ' Bar count and allowance are filled by AnalyRebarInfo.
        Dim gs As Integer = 0
        Dim qbjl As Double = 0

        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainGj As RemainGjClass = Nothing
        If AnalyRebarInfo(gjxx, layoutH, gs, qbjl, reinInfo, remainGj) = False Then Return
        Dim modulus As Double = reinInfo.JM
        Dim barType As Autodesk.Revit.DB.Structure.RebarBarType = reinInfo.barType

        ''计算拉筋的形状
        Dim brokenPlines1() As PointDouble = GetLineBreakObj(mPoleObj, ps(0), ps(1))
        ' The second arm is tested from ps(2) toward the corner ps(1).
        Dim brokenPlines2() As PointDouble = GetLineBreakObj(mPoleObj, ps(2), ps(1))
        ' Both arms must cross the pole.
        If brokenPlines1 Is Nothing OrElse brokenPlines2 Is Nothing Then Return

        ' Grows to n + 2 elements in a local array for the two pole crossings.
        ReDim Preserve ps(ps.Length + 1)
        ' The arm 1 crossing is nearest ps(0).
        ps(ps.Length - 2) = GetShortPtPtToPs(ps(0), brokenPlines1)
        ' The arm 2 crossing is nearest ps(2).
        ps(ps.Length - 1) = GetShortPtPtToPs(ps(2), brokenPlines2)

        Dim isAddWz As Boolean = False
        Dim wzLen As Double = 0
        GetWallBendingLength(isAddWz, wzLen) ''获取弯折长度
        Dim isHook As Boolean = IsAddHook(reinInfo.lb, isAddWz, wzLen) ''是否添加弯钩

        ''对点位进行镜像和旋转
        Dim mrPs() As PointDouble = ps.Clone

        ' Local points become model points.
        GetMirrorRotatePs(mrPs)
        ' The bend reference points are transformed in place.
        GetMirrorRotatePs(angPs)

        Dim barStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.Standard
        Dim HookOrientation As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
        Dim hookType As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
        Dim zhujie As String = ""

        ' One bar per count.
        For i As Integer = 0 To gs - 1
            Dim tempSideMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinInfo.zj, modulus, remainGj) ''移动的距离
            Dim tempHeight As Double = topH - qbjl - tempSideMoveLen
            Dim newPtsTemp() As PointDouble = mrPs.Clone

            ' Bend direction for arm 1, from its reference point.
            Dim sAng1 As Double = ComponentMath.GetLineAngle(angPs(0), newPtsTemp(0))
            ' Bend direction for arm 2, from its reference point.
            Dim sAng2 As Double = ComponentMath.GetLineAngle(angPs(1), newPtsTemp(2))

            Dim sPt1 As PointDouble = newPtsTemp(0)
            Dim midPt As PointDouble = newPtsTemp(1)
            Dim sPt2 As PointDouble = newPtsTemp(2)
            Dim dAngPt1 As PointDouble = newPtsTemp(newPtsTemp.Length - 2)
            Dim dAngPt2 As PointDouble = newPtsTemp(newPtsTemp.Length - 1)
            Dim isSide1True As Boolean = True
            Dim isSide2True As Boolean = True

            ' A blocked arm starts at its pole crossing instead of the wall.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(dAngPt1, sPt1, tempHeight) = False Then
                isSide1True = False
                sPt1 = dAngPt1
            End If

            ' The same fallback applies to arm 2.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(dAngPt2, sPt2, tempHeight) = False Then
                isSide2True = False
                sPt2 = dAngPt2
            End If

            ' The bar is kept while at least one arm survives.
            If isSide1True = False AndAlso isSide2True = False Then
                Continue For
            End If

            ' Uses the local ps, which is fine because rotation and mirroring keep distances.
            Dim port1 As Double = Math.Round(ComponentMath.CalcDistance(ps(1), ps(ps.Length - 2)))
            Dim port2 As Double = Math.Round(ComponentMath.CalcDistance(ps(1), ps(ps.Length - 1)))
            Dim str1 As String = port1 & "+" & port2
            Dim str2 As String = "插入长度"
            If isSide1True Then
                Dim eP1 As Double = Math.Round(ComponentMath.CalcDistance(sPt1, dAngPt1))
                ' The arm 1 wall length is added only when that arm survives.
                str1 = eP1 & "+" & str1
                str2 = "主筋长度" & str2
            End If
            If isSide2True Then
                ' The arm 2 wall length is added only when that arm survives.
                Dim eP2 As Double = Math.Round(ComponentMath.CalcDistance(sPt2, newPtsTemp(newPtsTemp.Length - 1)))
                str1 = str1 & "+" & eP2
                str2 = str2 & "朝向长度"
            End If

            ' Shifts the corner and both ends by half the diameter; sPt1 and sPt2 are updated by
            ' reference, so the bend legs below start from the resized ends.
            Dim tempPtList As List(Of PointDouble) = ResizeLShape(sPt1, midPt, sPt2, reinInfo.zj / 2)
            ' Each end gets a bend leg along its own arm direction.
            If isAddWz AndAlso IsAddWzLen(wzLen, reinInfo.zj, isHook) Then '如果长度大于25；钢筋长度要大于2.5
                Dim wzPtS As PointDouble = ComponentMath.GetExtendPt(sPt1, sAng1, wzLen - reinInfo.zj / 2)
                Dim wzPtE As PointDouble = ComponentMath.GetExtendPt(sPt2, sAng2, wzLen - reinInfo.zj / 2)
                tempPtList.Insert(0, wzPtS)
                tempPtList.Add(wzPtE)
                str1 = wzLen & "+" & str1 & "+" & wzLen
                str2 = "弯弧长度(" & str2 & ")"
            End If

            Dim tempPreList As New List(Of XYZ)
            GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, tempPreList)
            ' No normal is passed; the corner already fixes the plane.
            CalcNewRebar(gjxx, gjName, "预留插筋", reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tempPreList, str1, str2, barType, 1, "", modulus, _
                         Nothing, isHook, zhujie, zhujie, barStyle, HookOrientation, hookType, True, Nothing, False)
        Next
    End Sub

    ''创建L型锚入柱子的预留钢筋
    Protected Sub CreateNewLShapedReservedRebarAnchorPole(ByVal gjName As String, ByVal gjxx As String, _
                                                          ByVal ps() As PointDouble, ByVal hIndex() As Integer)
        ' L-shaped bar anchored in the pole: the straight part stops at the pole face, turns once
        ' after mBhcLen and runs mBhcLen more, optionally lengthened by the embed setting. ps(1)
        ' in the caller's array is trimmed to the nearest crossing.
        If String.IsNullOrWhiteSpace(gjxx) Then Return
        ''获取层的顶标高和底标高
        Dim topH As Double = 0
        Dim bottomH As Double = 0
        GetlayeroutTopAndBottomHeight(hIndex, topH, bottomH)
        Dim layoutH As Double = Math.Round(topH - bottomH)
        If layoutH <= 0 Then Return
        Dim gs As Integer = 0
        Dim qbjl As Double = 0

        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainGj As RemainGjClass = Nothing
        If AnalyRebarInfo(gjxx, layoutH, gs, qbjl, reinInfo, remainGj) = False Then Return
        Dim modulus As Double = reinInfo.JM
        Dim barType As Autodesk.Revit.DB.Structure.RebarBarType = reinInfo.barType

        ''计算拉筋的形状
        Dim brokenPlines() As PointDouble = GetLineBreakObj(mPoleObj, ps(0), ps(1))
        ' Without a crossing there is no face to anchor at.
        If brokenPlines Is Nothing OrElse brokenPlines.Length = 0 Then Return
        ' The pole face point becomes the bar's turning start, written back to the caller's array.
        ps(1) = GetShortPtPtToPs(ps(0), brokenPlines)

        ''计算预留钢筋锚入柱子的长度
        Dim embedLen As Double = GetEmbedLen()

        ' Bending settings decide the hook and the end legs.
        Dim isAddWz As Boolean = False
        Dim wzLen As Double = 0
        GetWallBendingLength(isAddWz, wzLen) ''获取弯折的长度和判断是否要形成弯折
        Dim isHook As Boolean = IsAddHook(reinInfo.lb, isAddWz, wzLen)

        ''对点位进行镜像和旋转
        Dim mrPs() As PointDouble = ps.Clone

        GetMirrorRotatePs(mrPs)

        Dim barStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.Standard
        Dim HookOrientation As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
        Dim hookType As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
        Dim zhujie As String = ""

        ' One bar per count.
        For i As Integer = 0 To gs - 1
            Dim tempSideMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinInfo.zj, modulus, remainGj) ''移动的距离
            Dim tempHeight As Double = topH - qbjl - tempSideMoveLen
            Dim newPtsTemp() As PointDouble = mrPs.Clone

            ' Direction toward the pole; the first turn goes this way.
            Dim eAng As Double = ComponentMath.GetLineAngle(newPtsTemp(1), newPtsTemp(0))
            Dim sAng As Double = ComponentMath.GetLineAngle(newPtsTemp(2), newPtsTemp(0))

            Dim sPt As PointDouble = newPtsTemp(0) ''主筋的点
            Dim zhujiePt As PointDouble = newPtsTemp(1) ''朝向
            Dim isZhuSIdePtTure As Boolean = True
            ' A blocked wall side skips the bar.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt, sPt, tempHeight) = False Then
                isZhuSIdePtTure = False
            End If

            If isZhuSIdePtTure = False Then
                Continue For
            End If

            ' Corner placed mBhcLen past the pole face, e.g. 20 beyond the crossing.
            Dim cornerPt As PointDouble = ComponentMath.GetExtendPt(zhujiePt, eAng, mBhcLen)
            ' Second arm of length mBhcLen from the corner along the bend direction.
            Dim endPt As PointDouble = ComponentMath.GetExtendPt(cornerPt, sAng, mBhcLen)

            ' Label length measured to the pole face, not to the corner.
            Dim eP1 As Double = Math.Round(ComponentMath.CalcDistance(sPt, newPtsTemp(1)))
            ' E.g. "300+20+20" for a 300 wall side and mBhcLen 20.
            Dim str1 As String = eP1 & "+" & mBhcLen & "+" & mBhcLen
            Dim str2 As String = "主筋长度"

            If embedLen > 0 Then
                ' The second arm grows by embedLen, reduced by half a diameter when bending is on.
                endPt = ComponentMath.GetExtendPt(endPt, sAng, embedLen - (If(isAddWz, reinInfo.zj / 2, 0)))
                str1 = str1 & "+" & embedLen
                str2 = str2 & "弯弧长度"
            End If

            ' Resizes for half the diameter; the references update sPt and endPt for the legs
            ' below.
            Dim tempPtList As List(Of PointDouble) = ResizeLShape(sPt, cornerPt, endPt, reinInfo.zj / 2)
            If isAddWz AndAlso IsAddWzLen(wzLen, reinInfo.zj, isHook) Then '如果长度大于25；钢筋长度要大于2.5
                ' The start leg points opposite the bend direction; the end leg follows the pole
                ' direction.
                Dim wzPtS As PointDouble = ComponentMath.GetExtendPt(sPt, sAng + 180, wzLen - reinInfo.zj / 2)
                Dim wzPtE As PointDouble = ComponentMath.GetExtendPt(endPt, eAng, wzLen - reinInfo.zj / 2)
                tempPtList.Insert(0, wzPtS)
                tempPtList.Add(wzPtE)
                str1 = wzLen & "+" & str1 & "+" & wzLen
                str2 = "弯弧长度(" & str2 & ")"
            End If

            Dim tempPreList As New List(Of XYZ)
            GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, tempPreList)
            ' One bar per height.
            CalcNewRebar(gjxx, gjName, "预留插筋", reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tempPreList, str1, str2, barType, 1, "", modulus, _
                         Nothing, isHook, zhujie, zhujie, barStyle, HookOrientation, hookType, True, Nothing, False)
        Next
    End Sub

    ''创建U型预埋件
    Protected Sub CreateNewUShapedEmbeddedParts(ByVal gjName As String, ByVal gjxx As String, _
                                                ByVal ps() As PointDouble, ByVal hIndex() As Integer)
        ' U-shaped embedded bar: two legs ps(0)-ps(1) and ps(2)-ps(3) are trimmed to their nearest
        ' pole crossings in the caller's array and joined across the pole faces. The label width
        ' term is the recess or projection distance, chosen by the orientation of the joining
        ' segment.
        If String.IsNullOrWhiteSpace(gjxx) Then Return
        ''获取层的顶标高和底标高
        Dim topH As Double = 0
        Dim bottomH As Double = 0
        GetlayeroutTopAndBottomHeight(hIndex, topH, bottomH)
        Dim layoutH As Double = Math.Round(topH - bottomH)
        If layoutH <= 0 Then Return
        Dim gs As Integer = 0
        Dim qbjl As Double = 0

        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainGj As RemainGjClass = Nothing
        If AnalyRebarInfo(gjxx, layoutH, gs, qbjl, reinInfo, remainGj) = False Then Return
        Dim modulus As Double = reinInfo.JM
        Dim barType As Autodesk.Revit.DB.Structure.RebarBarType = reinInfo.barType

        ' Crossings for each leg.
        Dim brokenPlines1() As PointDouble = GetLineBreakObj(mPoleObj, ps(0), ps(1))
        Dim brokenPlines2() As PointDouble = GetLineBreakObj(mPoleObj, ps(2), ps(3))
        ' Both legs must cross the pole.
        If brokenPlines1 Is Nothing OrElse brokenPlines2 Is Nothing Then Return
        ' Legs trimmed to their nearest crossings, in the caller's array.
        ps(1) = GetShortPtPtToPs(ps(0), brokenPlines1)
        ps(3) = GetShortPtPtToPs(ps(2), brokenPlines2)

        ' Parameter values are converted from feet by 304.8.
        Dim minCollLen As Double = RevitVersionClass.GetElemParameter(curEle, "最小凹进距离").AsDouble * 304.8
        ' A joining segment within 1° of vertical uses "最小凹进距离"; otherwise "最小凸出距离".
        If IsVertical(ps(1), ps(3)) Then
            minCollLen = RevitVersionClass.GetElemParameter(curEle, "最小凹进距离").AsDouble * 304.8
        Else
            minCollLen = RevitVersionClass.GetElemParameter(curEle, "最小凸出距离").AsDouble * 304.8
        End If

        Dim isAddWz As Boolean = False
        Dim wzLen As Double = 0
        GetWallBendingLength(isAddWz, wzLen) ''获取弯折的长度和判断是否要形成弯折
        Dim isHook As Boolean = IsAddHook(reinInfo.lb, isAddWz, wzLen)

        ''对点位进行镜像和旋转
        Dim mrPs() As PointDouble = ps.Clone

        GetMirrorRotatePs(mrPs)

        Dim barStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.Standard
        Dim HookOrientation1 As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
        Dim HookOrientation2 As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
        Dim zhujie As String = ""

        For i As Integer = 0 To gs - 1
            Dim tempSideMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinInfo.zj, modulus, remainGj) ''移动的距离
            Dim tempHeight As Double = topH - qbjl - tempSideMoveLen
            Dim newPtsTemp() As PointDouble = mrPs.Clone

            Dim eAng As Double = ComponentMath.GetLineAngle(newPtsTemp(1), newPtsTemp(0))
            ' The bend direction runs along the segment between the two pole points.
            Dim sAng As Double = ComponentMath.GetLineAngle(newPtsTemp(3), newPtsTemp(1))

            Dim sPt As PointDouble = newPtsTemp(0) ''第一根主筋的点
            Dim zhujiePt1 As PointDouble = newPtsTemp(1)
            Dim sPt1 As PointDouble = newPtsTemp(2) ''第二根主筋的点
            Dim zhujiePt2 As PointDouble = newPtsTemp(3)
            Dim isSideTrue As Boolean = True
            ' Both legs are checked; either failing skips the bar.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt1, sPt, tempHeight) = False Then
                isSideTrue = False
            End If
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt2, sPt1, tempHeight) = False Then
                isSideTrue = False
            End If

            If isSideTrue = False Then
                Continue For
            End If

            ' Rounded leg lengths for the label.
            Dim port1 As Double = Math.Round(ComponentMath.CalcDistance(sPt, zhujiePt1))
            Dim port2 As Double = Math.Round(ComponentMath.CalcDistance(sPt1, zhujiePt2))
            ' E.g. "300+120宽-20+300".
            Dim str1 As String = port1 & "+" & minCollLen & "宽-" & mBhcLen & "+" & port2
            Dim str2 As String = "主筋长度"

            ' Point order wall 1, pole 1, pole 2, wall 2 puts the base across the pole side.
            Dim tempPtList As List(Of PointDouble) = ResizeUShape(sPt, zhujiePt1, zhujiePt2, sPt1, reinInfo.zj / 2)
            If isAddWz AndAlso IsAddWzLen(wzLen, reinInfo.zj, isHook) Then '如果长度大于25；钢筋长度要大于2.5
                ' Bend legs take the full wzLen, without the half-diameter reduction.
                Dim wzPtS As PointDouble = ComponentMath.GetExtendPt(sPt, sAng, wzLen)
                tempPtList.Insert(0, wzPtS)
                ' The end leg runs opposite to the start leg.
                Dim wzPtE As PointDouble = ComponentMath.GetExtendPt(sPt1, sAng + 180, wzLen)
                tempPtList.Add(wzPtE)
                str1 = wzLen & "+" & str1 & "+" & wzLen
                str2 = "弯弧长度(" & str2 & ")"
            End If

            Dim tempPreList As New List(Of XYZ)
            GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, tempPreList)
            ' One bar per height.
            CalcNewRebar(gjxx, gjName, "预留插筋", reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tempPreList, str1, str2, barType, 1, "", modulus, _
                         Nothing, isHook, zhujie, zhujie, barStyle, HookOrientation1, HookOrientation2, True, Nothing, False)
        Next
    End Sub

    ''创建U型锚入柱子的钢筋
    Protected Sub CreateNewUShapeAnchorPole(ByVal gjName As String, ByVal gjxx As String, _
                                            ByVal ps() As PointDouble, ByVal hIndex() As Integer)
        ' U-shaped bar anchored in the pole: like CreateNewUShapedReinforcement, but the embedded
        ' length comes from the numeric "拉筋能够锚入柱子的长度" setting. The points are resized for the
        ' bar's half diameter. No bend legs are added. ps(1) and ps(3) in the caller's array are
        ' trimmed.
        If String.IsNullOrWhiteSpace(gjxx) Then Return
        ''获取层的顶标高和底标高
        Dim topH As Double = 0
        Dim bottomH As Double = 0
        GetlayeroutTopAndBottomHeight(hIndex, topH, bottomH)
        Dim layoutH As Double = Math.Round(topH - bottomH)
        If layoutH <= 0 Then Return
        Dim gs As Integer = 0
        Dim qbjl As Double = 0

        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainGj As RemainGjClass = Nothing
        If AnalyRebarInfo(gjxx, layoutH, gs, qbjl, reinInfo, remainGj) = False Then Return
        Dim modulus As Double = reinInfo.JM
        Dim barType As Autodesk.Revit.DB.Structure.RebarBarType = reinInfo.barType
        ''墙最小凹进距离
        Dim minCollLen As Double = RevitVersionClass.GetElemParameter(curEle, "最小凹进距离").AsDouble * 304.8
        ' Crossings for each leg.
        Dim brokenPlines1() As PointDouble = GetLineBreakObj(mPoleObj, ps(0), ps(1))
        Dim brokenPlines2() As PointDouble = GetLineBreakObj(mPoleObj, ps(2), ps(3))
        If brokenPlines1 Is Nothing OrElse brokenPlines2 Is Nothing Then Return
        ' Legs trimmed to their nearest crossings.
        ps(1) = GetShortPtPtToPs(ps(0), brokenPlines1)
        ps(3) = GetShortPtPtToPs(ps(2), brokenPlines2)

        ''计算预留钢筋锚入柱子的长度
        Dim embedLen As Double = GetEmbedLen()

        ' Bending settings only affect the hook choice here.
        Dim isAddWz As Boolean = False
        Dim wzLen As Double = 0
        GetWallBendingLength(isAddWz, wzLen) ''获取弯折的长度和判断是否要形成弯折
        Dim isHook As Boolean = IsAddHook(reinInfo.lb, isAddWz, wzLen)

        ''对点位进行镜像和旋转
        Dim mrPs() As PointDouble = ps.Clone

        GetMirrorRotatePs(mrPs)

        Dim barStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.Standard
        Dim HookOrientation1 As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
        Dim HookOrientation2 As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
        Dim zhujie As String = ""

        For i As Integer = 0 To gs - 1
            Dim tempSideMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinInfo.zj, modulus, remainGj) ''移动的距离
            Dim tempHeight As Double = topH - qbjl - tempSideMoveLen
            Dim newPtsTemp() As PointDouble = mrPs.Clone

            ' Direction toward the pole, used for both embedded extensions.
            Dim eAng As Double = ComponentMath.GetLineAngle(newPtsTemp(1), newPtsTemp(0))
            Dim sAng As Double = ComponentMath.GetLineAngle(newPtsTemp(2), newPtsTemp(0))

            Dim sPt As PointDouble = newPtsTemp(0) ''第一根主筋的点
            Dim zhujiePt1 As PointDouble = newPtsTemp(1)
            Dim sPt1 As PointDouble = newPtsTemp(2) ''第二根主筋的点
            Dim zhujiePt2 As PointDouble = newPtsTemp(3)
            Dim isSideTrue As Boolean = True
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt1, sPt, tempHeight) = False Then
                isSideTrue = False
            End If
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt2, sPt1, tempHeight) = False Then
                isSideTrue = False
            End If

            If isSideTrue = False Then
                Continue For
            End If

            Dim port1 As Double = Math.Round(ComponentMath.CalcDistance(sPt, zhujiePt1))
            Dim port2 As Double = Math.Round(ComponentMath.CalcDistance(sPt1, zhujiePt2))
            Dim str1 As String = port1 & "+" & minCollLen & "宽-" & mBhcLen & "+" & port2
            Dim str2 As String = "主筋长度"

            ' Both pole ends extend by the same numeric length.
            If embedLen > 0 Then
                zhujiePt1 = ComponentMath.GetExtendPt(zhujiePt1, eAng, embedLen)
                zhujiePt2 = ComponentMath.GetExtendPt(zhujiePt2, eAng, embedLen)
                ' The setting is read again for the label; with an unchanged setting it equals
                ' embedLen.
                str1 = GetEmbedLen() & "+" & str1 & "+" & GetEmbedLen()
                str2 = "弯弧长度+" & str2 & "弯弧长度"
            End If

            ' Order pole 1, wall 1, wall 2, pole 2 puts the base between the wall points.
            Dim tempPtList As List(Of PointDouble) = ResizeUShape(zhujiePt1, sPt, sPt1, zhujiePt2, reinInfo.zj / 2)
            Dim tempPreList As New List(Of XYZ)
            GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, tempPreList)
            ' One bar per height.
            CalcNewRebar(gjxx, gjName, "预留插筋", reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tempPreList, str1, str2, barType, 1, "", modulus, _
                         Nothing, isHook, zhujie, zhujie, barStyle, HookOrientation1, HookOrientation2, True, Nothing, False)
        Next
    End Sub

    ''按钢筋半径调整U型钢筋的点位
    Private Function ResizeUShape(ByVal ePt As PointDouble, ByVal sPt As PointDouble, ByVal sPt1 As PointDouble, ByVal ePt1 As PointDouble, ByVal radius As Double) As List(Of PointDouble)
        ' Keeps each leg's direction and length but moves the two corners by radius in opposite
        ' directions along the base, then by radius along each leg, e.g. radius 4 for zj 8. ePt
        ' and ePt1 are rebuilt from the moved corners.
        Dim ang1 As Double = ComponentMath.GetLineAngle(ePt, sPt)
        Dim dis1 As Double = ComponentMath.CalcDistance(ePt, sPt)
        Dim ang2 As Double = ComponentMath.GetLineAngle(ePt1, sPt1)
        Dim dis2 As Double = ComponentMath.CalcDistance(ePt1, sPt1)
        ' Base direction between the two corners.
        Dim midAng As Double = ComponentMath.GetLineAngle(sPt, sPt1)
        ' The two corners move by the same amount in opposite directions.
        sPt = ComponentMath.GetExtendPt(sPt, midAng, -radius)
        sPt1 = ComponentMath.GetExtendPt(sPt1, midAng, radius)
        ' Legs are rebuilt from the moved corners with their original lengths.
        ePt = ComponentMath.GetExtendPt(sPt, ang1, dis1)
        ePt1 = ComponentMath.GetExtendPt(sPt1, ang2, dis2)
        ' Corners then step radius along their own legs.
        sPt = ComponentMath.GetExtendPt(sPt, ang1, radius)
        sPt1 = ComponentMath.GetExtendPt(sPt1, ang2, radius)
        ' Returned in the same order as the arguments.
        Return New List(Of PointDouble) From {ePt, sPt, sPt1, ePt1}
    End Function

    ''按钢筋半径调整L型钢筋的点位
    Private Function ResizeLShape(ByRef sPt As PointDouble, ByVal midPt As PointDouble, ByRef ePt As PointDouble, ByVal radius As Double) As List(Of PointDouble)
        ' Moves the corner by radius along each arm's angle, then places each end at its original
        ' distance minus radius from the new corner, e.g. a 300 arm with radius 4 gets its end 296
        ' away. sPt and ePt are written back by reference.
        Dim sAng As Double = ComponentMath.GetLineAngle(sPt, midPt)
        Dim sDis As Double = ComponentMath.CalcDistance(sPt, midPt)
        Dim eAng As Double = ComponentMath.GetLineAngle(ePt, midPt)
        Dim eDis As Double = ComponentMath.CalcDistance(ePt, midPt)
        ' Two shifts, one per arm direction.
        midPt = ComponentMath.GetExtendPt(midPt, sAng, radius)
        midPt = ComponentMath.GetExtendPt(midPt, eAng, radius)
        ' The end keeps its arm direction but sits radius closer to the corner.
        sPt = ComponentMath.GetExtendPt(midPt, sAng, sDis - radius)
        ePt = ComponentMath.GetExtendPt(midPt, eAng, eDis - radius)
        ' Points in order end, corner, end.
        Return New List(Of PointDouble) From {sPt, midPt, ePt}
    End Function

    ''创建一个钢筋锚入柱子,第二个墙
    Protected Sub CreateNewLShapedReservedRebarAnchorPole1(ByVal gjName As String, ByVal gjxx As String, _
                                                           ByVal ps() As PointDouble, ByVal hIndex() As Integer)
        ' Bar for the second wall: runs to the pole face, continues mBhcLen past it, and only with
        ' a positive embed setting turns along the bend direction for embedLen. ps(1) in the
        ' caller's array is trimmed to the nearest crossing.
        If String.IsNullOrWhiteSpace(gjxx) Then Return
        ''获取层的顶标高和底标高
        Dim topH As Double = 0
        Dim bottomH As Double = 0
        GetlayeroutTopAndBottomHeight(hIndex, topH, bottomH)
        Dim layoutH As Double = Math.Round(topH - bottomH)
        If layoutH <= 0 Then Return
        ''岛入和判断
        Dim gs As Integer = 0
        Dim qbjl As Double = 0


        Dim reinInfo As ReinInfoAnalyClass = Nothing
        Dim remainGj As RemainGjClass = Nothing
        If AnalyRebarInfo(gjxx, layoutH, gs, qbjl, reinInfo, remainGj) = False Then Return
        Dim modulus As Double = reinInfo.JM
        Dim barType As Autodesk.Revit.DB.Structure.RebarBarType = reinInfo.barType

        ''计算拉筋的形状
        Dim brokenPlines() As PointDouble = GetLineBreakObj(mPoleObj, ps(0), ps(1))
        ' Without a crossing there is nothing to anchor to.
        If brokenPlines Is Nothing OrElse brokenPlines.Length = 0 Then Return
        ' Written back into the caller's array.
        ps(1) = GetShortPtPtToPs(ps(0), brokenPlines)


        ''计算预留钢筋锚入墙中钢筋的长度
        Dim embedLen As Double = GetEmbedLen()

        ' Bending settings decide the hook and the legs.
        Dim isAddWz As Boolean = False
        Dim wzLen As Double = 0
        GetWallBendingLength(isAddWz, wzLen) ''获取弯折的长度和判断是否要形成弯折
        Dim isHook As Boolean = IsAddHook(reinInfo.lb, isAddWz, wzLen)


        ''对点位进行镜像和旋转
        Dim mrPs() As PointDouble = ps.Clone

        GetMirrorRotatePs(mrPs)

        Dim barStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.Standard
        Dim HookOrientation As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 弯曲角度向左，向右
        Dim hookType As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left '' 增根号的方向，向左，向右
        Dim zhujie As String = ""

        For i As Integer = 0 To gs - 1
            Dim tempSideMoveLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, reinInfo.zj, modulus, remainGj) ''移动的距离，因为是布置到底层，所以必须有一个向上偏移量
            Dim tempHeight As Double = topH - qbjl - tempSideMoveLen
            Dim newPtsTemp() As PointDouble = mrPs.Clone ''每个根数新的ps,新布置的筋的数组建立

            ' Direction toward the pole; the straight part extends this way.
            Dim eAng As Double = ComponentMath.GetLineAngle(newPtsTemp(1), newPtsTemp(0))
            Dim sAng As Double = ComponentMath.GetLineAngle(newPtsTemp(2), newPtsTemp(0)) ''设置钢筋的弯折角

            Dim sPt As PointDouble = newPtsTemp(0) ''主筋的点
            Dim zhujiePt As PointDouble = newPtsTemp(1) ''朝向，创建通长的
            Dim isZhuSIdePtTure As Boolean = True
            ' Only the main side is checked.
            If JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(zhujiePt, sPt, tempHeight) = False Then  ''主筋有误
                isZhuSIdePtTure = False

            End If


            ' A blocked bar is skipped.
            If isZhuSIdePtTure = False Then
                Continue For
            End If
            ''长度为插入点与构件实体的相交点
            Dim eP1 As PointDouble = ComponentMath.GetExtendPt(zhujiePt, eAng, mBhcLen)

            ' Label length measured to the pole face.
            Dim eP11 As Double = Math.Round(ComponentMath.CalcDistance(sPt, newPtsTemp(1)))
            ' E.g. "300+20" with mBhcLen 20.
            Dim str1 As String = eP11 & "+" & mBhcLen
            Dim str2 As String = "主筋长度"

            ' Stays the default point unless embedLen is positive; the IsPtDblNothing checks below
            ' decide whether it is appended.
            Dim eP2 As New PointDouble
            If embedLen > 0 Then
                ' The embedded leg turns along the bend direction from the extended end.
                eP2 = ComponentMath.GetExtendPt(eP1, sAng, embedLen)
                str1 = str1 & "+" & embedLen
                str2 = str2 & "弯弧长度"
            End If


            ''增加弯弧长
            Dim tempPtList As New List(Of PointDouble)
            tempPtList.Add(sPt)
            tempPtList.Add(eP1)
            ' A two-point bar results when there is no embedded leg.
            If Not ComponentMath.IsPtDblNothing(eP2) Then
                tempPtList.Add(eP2)
            End If

            If isAddWz AndAlso IsAddWzLen(wzLen, reinInfo.zj, isHook) Then '如果长度大于25；钢筋长度要大于2.5
                ' Start leg opposite the bend direction, full wzLen.
                Dim wzPtS As PointDouble = ComponentMath.GetExtendPt(sPt, sAng + 180, wzLen)
                tempPtList.Insert(0, wzPtS)
                str1 = wzLen & "+" & str1
                str2 = "弯弧长度(" & str2
                ' The end leg exists only when there is an embedded leg to bend from.
                If Not ComponentMath.IsPtDblNothing(eP2) Then
                    ' The end leg follows the pole direction.
                    Dim wzPtE As PointDouble = ComponentMath.GetExtendPt(eP2, eAng, wzLen)
                    tempPtList.Add(wzPtE)
                    str1 = str1 & "+" & wzLen
                    str2 = str2 & ")"
                End If
            End If


            ' Lifts the points to this bar's height.
            Dim tempPreList As New List(Of XYZ)
            GraphicOperation.PointArrayToListXyz(tempPtList.ToArray(), tempHeight, tempPreList)

            ' One bar per height.
            CalcNewRebar(gjxx, gjName, "预留插筋", reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tempPreList, str1, str2, barType, 1, "", modulus, _
                         Nothing, isHook, zhujie, zhujie, barStyle, HookOrientation, hookType, True, Nothing, False)
        Next

    End Sub
    ''判断砌体墙中拉结筋处于门窗洞口，如是则不创建，如否拾起钢筋的点位，先进行修改
    Private Function JudgementTheMasonryTieBarsAboutDoorAdWindowHoles(ByVal sidePt As PointDouble, ByRef oriPt As PointDouble, ByVal tempH As Double) As Boolean
        ' Returns True when the bar sidePt-oriPt lies inside a parallel wall solid, moving oriPt
        ' back by reference to mBhcLen inside an opening edge. Returns False when the bar is under
        ' 5 long, meets no parallel wall, or the wall does not start at sidePt. False also when
        ' the opening leaves less than mBhcLen.
        If ComponentMath.CalcDistance(sidePt, oriPt) < 5 Then Return False ''拉筋的邻边过短
        ' Both ends are lifted to the bar height so the line cuts the wall solids at that level.
        Dim sidePt3D As XYZ = GraphicOperation.PointDoubleToXYZ(sidePt, tempH)
        Dim oriPt3D As XYZ = GraphicOperation.PointDoubleToXYZ(oriPt, tempH)
        ' Bound line between the two ends; CreateBound needs distinct points, which the length
        ' check above ensures.
        Dim stLine As Curve = Autodesk.Revit.DB.Line.CreateBound(sidePt3D, oriPt3D) ''主要是获取长度
        Dim reC1 As List(Of Curve) = Nothing
        Dim trueLinePt1 As PointDouble = sidePt
        Dim trueLinePt11 As PointDouble = oriPt
        ' The first parallel wall whose solid the bar actually crosses is used; later walls are
        ' ignored.
        For Each tempSoild As KeyValuePair(Of PointDouble(), Solid) In wallDic
            Dim wallPts As PointDouble() = tempSoild.Key
            ' Only walls parallel to the bar are considered.
            If ComponentMath.IsParallel(trueLinePt1, trueLinePt11, wallPts(0), wallPts(1)) Then
                ''与哪堵墙相交
                Dim cross1 As List(Of Curve) = GetSoildCurveIntersetct(tempSoild.Value, stLine, True) ''获取拉筋与墙的交点
                ' A parallel wall the bar misses is skipped.
                If cross1 Is Nothing OrElse cross1.Count = 0 Then
                    Continue For
                End If
                ' The intersection pieces of this wall are kept and the search stops.
                reC1 = cross1
                Exit For
            End If
        Next

        ''与所在的墙体不相交
        If reC1 Is Nothing OrElse reC1.Count = 0 Then
            ' No parallel wall crossed means the bar is not laid.
            Return False
        End If
        ''将拉筋的尺寸提取出来
        Dim tempDis1 As Double = Double.MaxValue
        ' Far end of the piece that starts closest to sidePt.
        Dim tempPt1 As XYZ = Nothing
        ' Several pieces arise when an opening splits the wall along the bar.
        For Each tempCrv As Curve In reC1
            ''处理多重相交的情况 '根据距离筛选
            Dim stPt As XYZ = tempCrv.GetEndPoint(0)
            ' End point of this piece.
            Dim eePt As XYZ = tempCrv.GetEndPoint(1)
            ' Rounded distances from sidePt to each end of the piece.
            Dim disI1 As Double = Math.Round(ThreeDCalcClass.CalcDistance(sidePt3D, stPt))
            Dim disI2 As Double = Math.Round(ThreeDCalcClass.CalcDistance(sidePt3D, eePt))
            Dim disI As Double = 0
            Dim tempPt As XYZ = Nothing
            ' The nearer end marks where the piece starts; the other end is kept as the point
            ' where the wall stops.
            If disI1 < disI2 Then
                disI = disI1
                tempPt = eePt
            Else
                disI = disI2
                tempPt = stPt

            End If
            ' The piece starting closest to sidePt wins.
            If disI < tempDis1 Then
                tempDis1 = disI
                tempPt1 = tempPt
            End If
        Next
        ''以为这个点加上钢筋的长度
        Dim lineDir As XYZ = sidePt3D - oriPt3D
        ' A best piece starting more than 1 from sidePt means the wall does not begin at the bar's
        ' side point.
        If tempDis1 > 1 Then
            Return False ''未能找到直线与墙边角的交点
        ElseIf ThreeDCalcClass.IsSameXYZ(tempPt1, oriPt3D) Then ''交点即为拉筋的插入点
            ' Probe ends lie 10 mm (converted to feet) either side of oriPt along the bar.
            Dim sPtTempDir As XYZ = ThreeDCalcClass.GetExpendPt(oriPt3D, lineDir, 10 / 304.8)
            Dim ePtTempDir As XYZ = ThreeDCalcClass.GetExpendPt(oriPt3D, -lineDir, 10 / 304.8)
            ' Short probe line across oriPt.
            Dim tempDirLine As Curve = Autodesk.Revit.DB.Line.CreateBound(sPtTempDir, ePtTempDir)

            Dim jjPt As XYZ = Nothing
            Dim isJjPtTrue As Boolean = False
            ' Same parallel-wall filter as above.
            For Each tempSoild As KeyValuePair(Of PointDouble(), Solid) In wallDic
                Dim wallPts As PointDouble() = tempSoild.Key ''不与其他墙体相交
                If ComponentMath.IsParallel(trueLinePt1, trueLinePt11, wallPts(0), wallPts(1)) Then ''不同墙体的相交情况不列入判断
                    ' Nearest intersection of the probe with this wall's solid.
                    jjPt = GraphicOperation.GetTheClosestIntersection(tempDirLine, tempSoild.Value)
                    If ThreeDCalcClass.IsXYZDblNothing(jjPt) = False Then
                        isJjPtTrue = True
                        Exit For
                    End If
                End If
            Next
            ' No wall continues past oriPt, so the bar is fine unchanged.
            If isJjPtTrue = False Then
                ' oriPt is left as it was.
                Return True
            End If

        End If
        ''最近的距离不能小于钢筋的保护层的厚度
        If ThreeDCalcClass.CalcDistance(tempPt1, sidePt3D) < mBhcLen Then
            ' Too little wall before the opening, so the bar is dropped.
            Return False
        End If

        ' Steps mBhcLen (converted to feet) from the wall's end back toward sidePt, so the bar
        ' stops short of the opening.
        tempPt1 = ThreeDCalcClass.GetExpendPt(tempPt1, lineDir, mBhcLen / 304.8)
        ' The trimmed point replaces oriPt for the caller.
        oriPt = TransformGraphy.XYToPointDouble(tempPt1)
        Return True

    End Function

    ''' <summary>
    ''' Normal of the plane through a polyline; two points give Nothing because a straight bar does
    ''' not define a plane.
    ''' </summary>
    Private Function GetLayerNormal(ByVal listXyz As List(Of XYZ)) As XYZ
        Dim reNor As XYZ
        ' The same two-point case used by callers to skip orientation.
        If listXyz.Count = 2 Then ''朝向和长度一样长
            Return Nothing
        End If
        Dim curveArr As New CurveArray
        For i As Integer = 0 To listXyz.Count - 2
            curveArr.Append(Autodesk.Revit.DB.Line.CreateBound(listXyz(i), listXyz(i + 1)))
        Next
        ' Plane fitted through the chained segments.
        Dim layerPlane As Plane = RevitVersionClass.NewPlane(m_doc, curveArr)
        ' No plane, no normal.
        If layerPlane Is Nothing Then Return Nothing
        reNor = layerPlane.Normal
        Return reNor
    End Function
    ''' <summary>
    ''' Forward transform of two points into the local frame: rotate by 360 - rAng, then mirror
    ''' about the vertical through the insertion point. Points change by reference; this is the
    ''' inverse of GetMirrorRotatePs.
    ''' </summary>
    Private Sub GetRotaLine(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        Dim insertPt As PointDouble = TransformGraphy.XYToPointDouble(Me.mInsertPt)
        Dim rAng As Double = Me.roateAng * 180 / Math.PI
        ' Same rotation as GetRotateMirrorObj so points and outlines share one frame.
        ComponentMath.RotatePoint(pt1, 360 - rAng, insertPt)
        ComponentMath.RotatePoint(pt2, 360 - rAng, insertPt)
        ' Uses curEle.Mirrored, which requires curEle to be a FamilyInstance.
        If DirectCast(curEle, FamilyInstance).Mirrored Then ''如果镜像存在
            Dim ptMirror As PointDouble = insertPt
            Dim ptNull As PointDouble = ComponentMath.GetExtendPt(insertPt, 90, 100)
            pt1 = ComponentMath.GetJXPt(ptMirror, ptNull, pt1)
            pt2 = ComponentMath.GetJXPt(ptMirror, ptNull, pt2)
        End If
    End Sub
    ''' <summary>
    ''' Single-point form of GetRotaLine, returning the transformed point instead of editing by
    ''' reference.
    ''' </summary>
    Private Function GetRotaPointDouble(ByVal pt As PointDouble) As PointDouble
        Dim insertPt As PointDouble = TransformGraphy.XYToPointDouble(Me.mInsertPt)
        Dim rAng As Double = Me.roateAng * 180 / Math.PI
        ' Rotation first, then mirroring, matching the forward transform.
        ComponentMath.RotatePoint(pt, 360 - rAng, insertPt)
        If DirectCast(curEle, FamilyInstance).Mirrored Then ''如果镜像存在
            Dim ptMirror As PointDouble = insertPt
            Dim ptNull As PointDouble = ComponentMath.GetExtendPt(insertPt, 90, 100)
            pt = ComponentMath.GetJXPt(ptMirror, ptNull, pt)
        End If
        ' Rotated and, for mirrored instances, reflected point.
        Return pt

    End Function

End Class
