' Computes earthwork volumes and the portions to deduct from them, using the Revit API for solids
' and elements and plan-area graphics for overlaps. GetQDTFCrossVolume uses
' GeQDTFtLevelAreaGraphy, which uses GetTFLevelGraphy, to turn each crossing element's footprint
' overlap into a layer of area with an elevation range. The crossed volume is the sum of overlap
' area times overlap height. That same pass appends a solid per crossing element to a shared
' crossSolids array. GetHTTCrossVolume later subtracts the union of that array from the earthwork
' solid before measuring intersections, so the same space is not counted twice. CalcJclDETFVol
' builds the final volume, formula and remark text from either a prism (area × height) or the
' solid's own volume.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports CadLib
Imports CadLib.CadCore
Imports CPTCalc.CPTFormOper
Imports CPTCalc.CPTModule
Imports CPTCalc.MySqlClass
Imports CptLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports ErrorLogModule
Imports GraphicsMathLib
Imports TCHCptModule
Imports TongJiDataModule
Imports TongJiVolumeCalcLib

Partial Public Class BasicClass
    Inherits BaseGraphy


#Region "计算搁板里的排除"

    '************************************************************************************************************
    '描述： 计算子图列表里包含在 同种图形 里的总面积

    '参数说明：
    'dljcSideGraphy: 底梁基础边图形
    'lisOverGraphy: 子图列表
    'overAreaGraphys: 图形列表

    '成功后返回值： 同种图形 里的总面积，如失败，则返回 0
    '************************************************************************************************************
    Public Function GetOverArea(ByVal dljcSideGraphy As GraphicsBlock,
                                  ByVal lisOverGraphy As List(Of GraphicsBlock),
                                Optional ByRef overAreaGraphys() As GraphicsBlock = Nothing) As Double

        ' An empty or missing list short-circuits before the output array is touched, so
        ' overAreaGraphys keeps whatever the caller passed in.
        If lisOverGraphy Is Nothing OrElse lisOverGraphy.Count = 0 Then Return 0.0
        Dim areaGraphyRes As Double = 0.0
        Dim tempOverAreaGraphys() As GraphicsBlock = Nothing
        ' Copies the list into an array that grows by one slot per element, since GetOverGraphy
        ' takes an array; three items give lengths 1, 2, 3 with each item at the last index.
        For Each tt As GraphicsBlock In lisOverGraphy
            If tempOverAreaGraphys Is Nothing Then
                ReDim tempOverAreaGraphys(0)
            Else
                ReDim Preserve tempOverAreaGraphys(tempOverAreaGraphys.Length)
            End If
            tempOverAreaGraphys(tempOverAreaGraphys.Length - 1) = tt
        Next
        ' The output array is handed back before the overlap is computed, so the caller gets the
        ' input blocks even when no overlap is found.
        overAreaGraphys = tempOverAreaGraphys

        Dim tempUnionBlocks() As GraphicsBlock = Nothing
        ' GetOverGraphy fills tempUnionBlocks with the overlap pieces between the base graphic and
        ' the listed graphics; a Nothing result means no overlap and yields 0.
        GraphyMath.GetOverGraphy(CadObj, dljcSideGraphy, tempOverAreaGraphys, tempUnionBlocks)

        If tempUnionBlocks Is Nothing Then Return 0.0
        ' Null pieces are skipped, so a partial result still sums the pieces that exist.
        For Each tBlock As GraphicsBlock In tempUnionBlocks
            If tBlock Is Nothing Then Continue For
            areaGraphyRes += tBlock.CalcArea
        Next
        Return areaGraphyRes
    End Function



    '************************************************************************************************************
    '描述： 判断两个构件的是否形成折面

    '参数说明：
    'elem:                   构件
    'bottomArea:             底面积
    'topestGraphy:           底面最高的图形
    'lowestGraphy:            低端最低的图形
    '成功后返回值： 如果是，则返回折面，否则返回 空
    '************************************************************************************************************
    Public Function IsStander(ByVal elem As Element,
                            ByRef bottomArea As Double,
                          ByRef topestGraphy As GraphicsBlock,
                          ByRef lowestGraphy As GraphicsBlock) As Boolean

        If elem Is Nothing Then Return False

        ' Geometry is read at Fine detail and all solids are merged into one, so a multi-solid
        ' element is tested as a single body.
        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim comSolid As Solid = Nothing
        If solids IsNot Nothing AndAlso solids.Length > 0 Then
            comSolid = Intersect.GetUnionSolid(solids)
        End If
        If comSolid Is Nothing Then Return False
        ' Revit's internal volume is in cubic feet; cubing 304.8 (mm per foot) converts it to
        ' cubic millimetres.
        Dim compVolumn As Double = comSolid.Volume * 304.8 * 304.8 * 304.8
        Dim boundHeight As CalcGeometry2D.BoundaryGraphyHeight = CalcGeometry2D.GetLowestTopestAreaGraphy(m_doc, m_app, comSolid)
        ' Both extreme faces are required; without them the element cannot be tested as a prism.
        If boundHeight.topestGraphy Is Nothing OrElse boundHeight.lowestGraphy Is Nothing Then Return False
        ' The top and bottom graphics are written back even when the element turns out not to be a
        ' prism; bottomArea is written only on success.
        topestGraphy = boundHeight.topestGraphy
        lowestGraphy = boundHeight.lowestGraphy
        ' The element counts as a prism when its true volume matches bottom area × height within
        ' 10 in the converted units; the Z span is scaled by 304.8 just as the volume is. Example:
        ' bottom area 1,000,000 and Z span 1 give 1,000,000 × 304.8 = 304,800,000, which must lie
        ' within 10 of the converted solid volume.
        If Math.Abs(compVolumn - boundHeight.lowestGraphy.CalcArea() * (boundHeight.topestZvalue - boundHeight.lowestZvalue) * 304.8) < 10 Then
            bottomArea = boundHeight.lowestGraphy.CalcArea()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Solid overload: a looser prism test that compares only the top and bottom face areas and
    ''' does not check volume.
    ''' </summary>
    Public Function IsStander(ByVal s As Solid, ByRef bottomArea As Double) As Boolean

        If s Is Nothing Then Return False

        Dim boundHeight As CalcGeometry2D.BoundaryGraphyHeight = CalcGeometry2D.GetLowestTopestAreaGraphy(m_doc, m_app, s)
        If boundHeight.topestGraphy Is Nothing OrElse boundHeight.lowestGraphy Is Nothing Then Return False

        ' Equal top and bottom areas within 10 are taken as a prism; bottomArea is left unchanged
        ' otherwise.
        If Math.Abs(boundHeight.topestGraphy.CalcArea() - boundHeight.lowestGraphy.CalcArea()) < 10 Then
            bottomArea = boundHeight.lowestGraphy.CalcArea()
            Return True
        End If
        Return False
    End Function

    '************************************************************************************************************
    '描述： 求气动同材质土方（3DW类型）的量。

    '参数说明：
    'tfElem:      土方构件
    'qdtfAreaGraphy:  气动土方的底面积
    'tfInterCt:        与土方的相交构件分类
    'crossSolids()： 土方构件减去气动手动（3DW类型）构件后的实体，用于计算电梯梯坑的形状
    'col3DCheckId:   用于图面标识的集合

    '成功后返回值： 相交部分的体积
    '************************************************************************************************************
    Public Function GetQDTFCrossVolume(ByVal tfElem As Element,
                                       ByVal qdtfAreaGraphy As GraphicsBlock,
                                        ByVal tfInterCt As TFIntersectCategory,
                                       ByRef crossSolids() As Solid,
                                       ByRef col3DCheckId As Collection) As Double

        ' Without a crossing classification there is nothing to deduct; col3DCheckId must already
        ' be a collection, because it is queried with Contains below.
        If tfInterCt Is Nothing Then Return 0.0
        Dim crossVolume As Double = 0.0

        Dim tfHost As Element = GetComponentHost(tfElem)

        Dim contactUpheight As Double = 0.0
        Dim contactDownheight As Double = 0.0
        ' The earthwork's own elevation range is the reference that every crossing layer is tested
        ' against.
        MemoryProperDataClass.GetComponentElevation(m_doc, tfElem, contactUpheight, contactDownheight)

        ' Five single-entry collections, each keyed by its class name, are passed to
        ' GetOverObjWithoutRepeat to group overlapping pieces of the same class.
        Dim colMergeIntercrossCpts As New Collection()
        colMergeIntercrossCpts.Add(TongYongName1, TongYongName1)
        Dim colMergeIntercrossMTJs As New Collection()
        colMergeIntercrossMTJs.Add(TiPenName1, TiPenName1)
        Dim colMergeIntercrossDLJCs As New Collection()
        colMergeIntercrossDLJCs.Add(DaoLiangJiChuName1, DaoLiangJiChuName1)
        Dim colMergeIntercrossZDs As New Collection()
        colMergeIntercrossZDs.Add(ZhuangJiaBanName1, ZhuangJiaBanName1)
        Dim colMergeIntercrossJSJs As New Collection()
        colMergeIntercrossJSJs.Add(JingShuiJingName1, JingShuiJingName1)

        '只求得气动土方下面的构件图形
        Dim tfhTFLevelAreaGraphy As Collection = GeQDTFtLevelAreaGraphy(tfElem, qdtfAreaGraphy, tfInterCt, crossSolids)
        ' Layers are regrouped by elevation into a collection of collections, so overlaps are
        ' resolved one elevation group at a time.
        Dim tfhTFOrderLevelAreaGraphy As Collection = OrderAreaGraphysByElevation(tfhTFLevelAreaGraphy)

        If tfhTFOrderLevelAreaGraphy Is Nothing OrElse tfhTFOrderLevelAreaGraphy.Count <= 0 Then Return 0.0
        Dim overObj As New OverObjClass
        overObj.obj = qdtfAreaGraphy
        overObj.upHeight = contactUpheight
        overObj.downHeight = contactDownheight
        ' Overlaps are attributed to the host element when there is one, otherwise to the
        ' earthwork element itself.
        If tfHost IsNot Nothing Then overObj.id = tfHost.Id.IntegerValue Else overObj.id = tfElem.Id.IntegerValue

        For Each btfTFLevelAreaGraphy As Collection In tfhTFOrderLevelAreaGraphy

            If btfTFLevelAreaGraphy.Count = 0 Then Continue For
            Dim tfhOverLevel As New Collection()
            ' Each layer becomes an OverObjClass carrying its area, elevation range and host id,
            ' the shape GetOverObjWithoutRepeat expects.
            For Each tBase As Object In btfTFLevelAreaGraphy
                Dim tt As LevelAreaGraphy = CType(tBase, LevelAreaGraphy)
                Dim overLevel As New OverObjClass
                overLevel.obj = tt.areaGraphy
                overLevel.upHeight = tt.upheight
                overLevel.downHeight = tt.downheight
                overLevel.id = tt.elem.Id.IntegerValue
                tfhOverLevel.Add(overLevel)
            Next

            Dim resultLevels As Collection = Nothing
            ' resultLevels receives the layer pieces after overlapping ones are resolved against
            ' the earthwork area and each other.
            GetOverObjWithoutRepeat(overObj, colMergeIntercrossCpts, colMergeIntercrossMTJs, colMergeIntercrossDLJCs, colMergeIntercrossZDs, colMergeIntercrossJSJs, tfhOverLevel, resultLevels)

            If resultLevels Is Nothing OrElse resultLevels.Count <= 0 Then Continue For
            For tIndex As Integer = 1 To resultLevels.Count
                Dim tempLevelObj As OverObjClass = CType(resultLevels(tIndex), OverObjClass)
                ' Pieces with no element id are skipped, because the id is needed both for the
                ' class lookup and for marking.
                If IsDBNull(tempLevelObj.id) = True OrElse tempLevelObj.id = 0 Then Continue For
                Dim dbIsCross As Integer = 0
                ' IsCross returns the vertical overlap height in dbIsCross; volume is area × that
                ' height. Example: an area of 2,000,000 with an overlap of 500 adds 1,000,000,000.
                If IsCross(contactUpheight, contactDownheight, tempLevelObj.upHeight, tempLevelObj.downHeight, dbIsCross) = True Then
                    Dim className As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tempLevelObj.id)), m_doc)

                    ' Only these seven classes add volume; elements of other classes are still
                    ' marked below.
                    If className = TongYongName1 OrElse
                        className = TiPenName1 OrElse
                        className = DaoLiangJiChuName1 OrElse
                        className = ZhuangJiaBanName1 OrElse
                        className = JingShuiJingName1 OrElse
                        className = JieChuLiangName1 OrElse
                         className = WuKongGaiBanDiName1 Then
                        crossVolume += (tempLevelObj.obj.CalcArea() * dbIsCross)
                    End If

                    ' Ids are keyed by their string form, so an element crossing in several layers
                    ' is recorded once.
                    If col3DCheckId.Contains(tempLevelObj.id.ToString()) = False Then
                        col3DCheckId.Add(tempLevelObj.id, tempLevelObj.id.ToString())
                    End If
                End If
            Next
        Next
        Return crossVolume
    End Function


    '************************************************************************************************************
    '描述： 获取气动土方下面相交构件的图形分层

    '参数说明：
    'host:            土方宿主构件
    'areaGraphy:  用于相交的图形
    'tfInterCt:        与土方的相交构件分类
    'crossSolids()： 土方构件减去气动手动（3DW类型）构件后的实体，用于计算电梯梯坑的形状

    '成功后返回值： LevelAreaGraphy 结构的集合
    '************************************************************************************************************
    Public Function GeQDTFtLevelAreaGraphy(ByVal host As Element, ByVal areaGraphy As GraphicsBlock, ByVal tfInterCt As TFIntersectCategory,
                                            ByRef crossSolids() As Solid) As Collection

        Dim colLevelGraphy As New Collection()
        ' Returns an empty collection rather than Nothing, so callers can iterate it directly.
        If areaGraphy Is Nothing OrElse tfInterCt Is Nothing Then Return colLevelGraphy

        Dim tfUpheight As Double = 0.0
        Dim tfDownheight As Double = 0.0
        ' The host's elevation range filters out crossing elements that lie entirely above or
        ' below it.
        MemoryProperDataClass.GetComponentElevation(m_doc, host, tfUpheight, tfDownheight)

        ' The eight category collections are scanned in this fixed order and all append to the
        ' same layer collection and crossSolids array, so layer order and solid order follow this
        ' sequence.
        GetTFLevelGraphy(tfUpheight, tfDownheight, areaGraphy, tfInterCt.colIntersectJKKWTF, colLevelGraphy, crossSolids)
        GetTFLevelGraphy(tfUpheight, tfDownheight, areaGraphy, tfInterCt.colIntersectMTJTF, colLevelGraphy, crossSolids)
        GetTFLevelGraphy(tfUpheight, tfDownheight, areaGraphy, tfInterCt.colIntersectDLJCTF, colLevelGraphy, crossSolids)
        GetTFLevelGraphy(tfUpheight, tfDownheight, areaGraphy, tfInterCt.colIntersectZDTF, colLevelGraphy, crossSolids)
        GetTFLevelGraphy(tfUpheight, tfDownheight, areaGraphy, tfInterCt.colIntersectJSJTF, colLevelGraphy, crossSolids)
        GetTFLevelGraphy(tfUpheight, tfDownheight, areaGraphy, tfInterCt.colIntersectJCLTF, colLevelGraphy, crossSolids)
        GetTFLevelGraphy(tfUpheight, tfDownheight, areaGraphy, tfInterCt.colIntersectTXJCTF, colLevelGraphy, crossSolids)
        GetTFLevelGraphy(tfUpheight, tfDownheight, areaGraphy, tfInterCt.colIntersectZJ, colLevelGraphy, crossSolids)

        Return colLevelGraphy
    End Function

    '************************************************************************************************************
    '描述：获取与土方相交的对象按照标高分层

    '参数说明：
    'hostUpheight:            土方宿主标高上限
    'hostDownheight:            土方宿主标高下限
    'hostAreaGraphy:            土方的区域图形
    'colCrossBasicTF:            土方的交叉构件集合
    'colLevelGraphy:            返回的按照底梁基础边的空间上下的位置进行分层的集合
    'crossSolids()： 土方构件减去气动手动（3DW类型）构件后的实体，用于计算电梯梯坑的形状
    '************************************************************************************************************
    Public Sub GetTFLevelGraphy(ByVal hostUpheight As Double, ByVal hostDownheight As Double, ByVal hostAreaGraphy As GraphicsBlock,
                                    ByVal colCrossBasicTF As Collection, ByRef colLevelGraphy As Collection, ByRef crossSolids() As Solid)

        ' colLevelGraphy is created on demand, so the first call may start from Nothing and later
        ' calls append to it.
        If hostAreaGraphy Is Nothing OrElse colCrossBasicTF Is Nothing OrElse colCrossBasicTF.Count = 0 Then Exit Sub
        If colLevelGraphy Is Nothing Then colLevelGraphy = New Collection
        Dim contactUpheight As Double = 0.0
        Dim contactDownheight As Double = 0.0
        Dim crossState As Double = 0.0
        Dim tHost As Element = Nothing
        Dim foundationTG As Element = Nothing
        Dim tgBottomAreaGraphy As GraphicsBlock = Nothing
        Dim unionGraphys() As GraphicsBlock = Nothing
        For Each tBasic As Element In colCrossBasicTF

            MemoryProperDataClass.GetComponentElevation(m_doc, tBasic, contactUpheight, contactDownheight)
            ' Elevations are rounded to whole numbers by CInt before the crossing test, so
            ' fractional differences below one unit do not decide it.
            If IsCross(CInt(hostUpheight), CInt(hostDownheight), CInt(contactUpheight), CInt(contactDownheight), crossState) = True Then
            Else
                Continue For
            End If

            ' Elements without a host or without a board element from GetFoundationTfParam produce
            ' neither a solid nor a layer.
            tHost = GetComponentHost(tBasic)
            If tHost Is Nothing Then Continue For

            GetFoundationTfParam(tHost, Nothing, Nothing, foundationTG)
            If foundationTG Is Nothing Then Continue For
            tgBottomAreaGraphy = GetBoardBottomAreaObj(foundationTG)
            '得到气动手动（3DW类型）构件的实体
            Dim thght As Double = contactUpheight - contactDownheight
            Dim jctfSolid As Solid = CreateQDhttTFSolid(m_doc, m_app, foundationTG, thght)
            ' The array grows by one per qualifying element and keeps earlier entries across
            ' calls, so solids from all eight categories accumulate in one array.
            If crossSolids Is Nothing Then
                ReDim crossSolids(0)
            Else
                ReDim Preserve crossSolids(crossSolids.Length)
            End If
            crossSolids(crossSolids.Length - 1) = jctfSolid

            ' The solid is recorded before this check, so an element without a bottom graphic
            ' still adds a solid but no layer.
            If tgBottomAreaGraphy Is Nothing Then Continue For

            ' Each overlap piece between the host area and the board's bottom face becomes a
            ' separate layer that carries the crossing element's elevations and its host.
            OverlayClass.GetOverGraphy(CadObj, hostAreaGraphy, tgBottomAreaGraphy, unionGraphys)
            If unionGraphys IsNot Nothing Then
                For Each tArea As GraphicsBlock In unionGraphys
                    Dim levelGraphy As New LevelAreaGraphy
                    levelGraphy.areaGraphy = tArea
                    levelGraphy.upheight = contactUpheight
                    levelGraphy.downheight = contactDownheight
                    levelGraphy.elem = tHost
                    colLevelGraphy.Add(levelGraphy)
                Next
            End If
        Next
    End Sub


    '************************************************************************************************************
    '描述： 计算挡土构件与土方的相交体积

    '参数说明：
    'curTFSolid:        土方实体
    'crossTFSolids:   相交的土方集合实体
    'foundationInterElem:    相交的构件集合
    'col3dCheckId：     图面标识集合
    'calcItem : 计算项
    '成功后返回值： 返回相交体积
    '************************************************************************************************************
    Public Function GetHTTCrossVolume(ByVal curTFSolid As Solid,
                                       ByVal crossTFSolids() As Solid,
                                     ByVal foundationInterElem As FoundationInterElem,
                                     ByRef col3DCheckId As Collection,
                                      ByVal calcItem As String) As VolumeModuleInfo

        Dim foundationVol As New VolumeModuleInfo
        ' With no solid or no crossing set, an all-default VolumeModuleInfo is returned and
        ' nothing is marked or reported.
        If curTFSolid Is Nothing OrElse foundationInterElem Is Nothing Then Return foundationVol

        Dim errorInfoRes As New Collection()
        Dim tfSolid As Solid = curTFSolid
        Dim unionTFSolid As Solid = Nothing

        '计算土方与气动手动（3DW类型）相交的体积，在土方中减去相交部分的体积，以免重复计算体积
        If crossTFSolids IsNot Nothing AndAlso crossTFSolids.Length > 0 Then
            ' All recorded cross solids are merged first, so one difference operation removes them
            ' from the earthwork solid.
            unionTFSolid = Intersect.GetUnionSolid(crossTFSolids)
            If unionTFSolid IsNot Nothing Then tfSolid = Intersect.GetDifferenceSolid(tfSolid, unionTFSolid)
        End If

        ' Each category's intersection with the reduced solid is divided by 1000 three times,
        ' turning cubic millimetres into cubic metres; errors from all sixteen categories collect
        ' in errorInfoRes.
        foundationVol.interZJVol = GetIntersectVolume(foundationInterElem.colInterZJ, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interMtjVol = GetIntersectVolume(foundationInterElem.colInterMtj, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interDlctVol = GetIntersectVolume(foundationInterElem.colInterDLJC, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interZDVol = GetIntersectVolume(foundationInterElem.colInterZD, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interPoleVol = GetIntersectVolume(foundationInterElem.colInterPole, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interJsjVol = GetIntersectVolume(foundationInterElem.colInterJSJ, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interJCLVol = GetIntersectVolume(foundationInterElem.colInterJCL, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interTXJCVol = GetIntersectVolume(foundationInterElem.colInterTXJC, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interKJZVol = GetIntersectVolume(foundationInterElem.colInterKJZ, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interQZVol = GetIntersectVolume(foundationInterElem.colInterQZ, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interGirderVol = GetIntersectVolume(foundationInterElem.colInterGirder, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interLLVol = GetIntersectVolume(foundationInterElem.colInterLL, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interTQVol = GetIntersectVolume(foundationInterElem.colInterTQ, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interXJBVol = GetIntersectVolume(foundationInterElem.colInterXJB, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interDcVol = GetIntersectVolume(foundationInterElem.colInterDC1, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        foundationVol.interZMVol = GetIntersectVolume(foundationInterElem.colInterZM1, tfSolid, errorInfoRes, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        ' Errors are reported once, after every category has run, against curEle under calcItem.
        AddErrorInfo(curEle, errorInfoRes, calcItem)
        Return foundationVol
    End Function


    '************************************************************************************************************
    '描述： 计算构件的立方量空间体积（同材质土方）

    '参数说明：
    'tfSolid:            土方实体
    'tfbottomArea:     底面积
    'tfHeight:                土方高度
    'standerTf:            True 标准土方，否则 false 
    'tfDedSet: 土方扣减设置
    'tfInterCat:            土方与混凝土类构件的相交分类
    'arrRule:            扣减规则数组
    'mode:             模式
    'calcResult:      用于返回的结果
    'isDESubTF:        构件扣减后的土方 True 表示是 ，否则False
    'crossTFSolids()： 土方构件减去气动手动（3DW类型）构件后的实体，用于计算电梯梯坑的形状
    'col3DCheckId:           用于构件三维标识的集合
    'tfElem:                土方构件

    '成功后返回值： 返回构件的立方量空间体积
    '************************************************************************************************************
    Protected Function CalcJclDETFVol(ByVal tfSolid As Solid, ByVal tfBottomArea As Double, ByVal tfHeight As Double, ByVal standerTf As Boolean,
                                        ByVal tfDedSet As TFDeductionSetting, ByVal tfInterCat As TFIntersectCategory, ByVal arrRule As ArrayList,
                                         ByVal mode As String, ByRef calcResult As CalcResult, ByRef isDESubTF As Boolean, ByRef crossTFSolids() As Solid,
                                         ByRef col3DCheckId As Collection, ByVal countItem As String, ByVal tfElem As Element) As Double
        Dim vol As Double = 0.0
        ' Four remark lines are appended before any volume is computed, so they appear even when
        ' the result is zero.
        calcResult.remark &= GetKCKWXS() & vbCrLf
        calcResult.remark &= GetWTFHW(tfHeight) & vbCrLf
        calcResult.remark &= GetWTJX() & vbCrLf
        calcResult.remark &= GetTRLB(tfElem) & vbCrLf
        ' The caller's collection is replaced with a fresh one, so marks from earlier runs are
        ' discarded.
        col3DCheckId = New Microsoft.VisualBasic.Collection()

        Dim isCalcJCL As Boolean = False
        Dim crossJclTFVol As Double = 0.0
        Dim IsDETFBool As Boolean = False

        ' Rules 60, 64, 68 and 73 enable the crossing deduction and mark the earthwork as
        ' deducted; rule 82 enables the deduction without that mark. The mark is passed negated to
        ' GetJCLTFCrossVolume, so rule 82 alone passes True.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(UsBtRule60) OrElse arrRule.Contains(UsBtRule64) OrElse arrRule.Contains(UsBtRule68) OrElse arrRule.Contains(UsBtRule73) Then
                isCalcJCL = True
                ' isDESubTF is only ever set to True here; without a matching rule the caller's
                ' value is kept.
                isDESubTF = True
                IsDETFBool = True
            End If
            If arrRule.Contains(UsBtRule82) Then
                isCalcJCL = True
                isDESubTF = True
            End If
        End If

        If isCalcJCL = True Then
            ' crossJclTFVol comes back in cubic millimetres and is divided by 10^9 in each branch
            ' below.
            crossJclTFVol = GetJCLTFCrossVolume(m_doc, m_app, tfSolid, tfInterCat, tfDedSet, Not IsDETFBool, mode, crossTFSolids, col3DCheckId)
        End If
        ' A prism-shaped earthwork uses bottom area × height. Example: area 2,000,000 and height
        ' 1500 give 3 m³; with crossJclTFVol 500,000,000 the result is 3 − 0.5 = 2.5.
        If standerTf = True Then
            '扣减后的图元,如果是超细网格的土方，则使用图元减去相交的部分的
            calcResult.formula = "S×H=" & CTDbl(tfBottomArea / 1000.0 / 1000.0) & "×" & CTDbl(tfHeight / 1000.0) & "-[" & CTDbl(crossJclTFVol / 1000.0 / 1000.0 / 1000.0)
            vol = (tfBottomArea * tfHeight / 1000.0 / 1000.0 / 1000.0) - crossJclTFVol / 1000.0 / 1000.0 / 1000.0
            calcResult.result = vol
        Else
            Dim resultTFVol As Double = 0.0
            ' Otherwise the solid's own volume is used, converted from cubic feet to cubic metres
            ' with 0.3048 cubed; a missing solid counts as 0.
            If tfSolid IsNot Nothing Then resultTFVol = tfSolid.Volume * 0.3048 * 0.3048 * 0.3048
            '原计算土方构件实体减去相交的部分

            If IsVarySlopTF = True Then
                calcResult.formula = "V=" & CTDbl(resultTFVol) & "-[" & CTDbl(crossJclTFVol / 1000.0 / 1000.0 / 1000.0)
                vol = resultTFVol - crossJclTFVol / 1000.0 / 1000.0 / 1000.0
                calcResult.result = vol
            Else
                calcResult.formula = "V=" & CTDbl(resultTFVol) & "-[" & CTDbl(crossJclTFVol / 1000.0 / 1000.0 / 1000.0)
                vol = resultTFVol - crossJclTFVol / 1000.0 / 1000.0 / 1000.0
                calcResult.result = vol
            End If
        End If
        ' Only the returned value is clamped at zero; calcResult.result keeps the unclamped
        ' figure.
        If vol < 0 Then vol = 0.0
        ' The check content is built from the original earthwork solid and the ids marked during
        ' the deduction.
        GetDedectionsCheckContent(tfSolid, col3DCheckId, MemoryProperDataClass.CurType, countItem, calcResult)
        Return vol
    End Function

#End Region
End Class
