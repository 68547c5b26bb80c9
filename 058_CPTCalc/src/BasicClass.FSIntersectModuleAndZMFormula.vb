' Measures, per element category, how much of one face of a component's solid is overlapped by
' intersecting elements, and supplies helpers that filter candidate elements by elevation and plan
' extent and that build a bottom-area formula from walls. GetFSIntersectModule splits each
' category collection of an FSInterElem into solid lists. For a planar face it projects the face
' into 2D regions and distributes overlap area by priority code. For any other face it sums the
' areas of intersection solids directly. Both paths add into one VolumeModuleInfo, and the planar
' path also records touched element ids in a caller-supplied collection. The filter functions
' return candidates that cross a host in elevation and in plan, and GetZMFormula groups walls by
' width into a text formula plus a numeric area.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Data.SqlClient
Imports BaseControlLib
Imports CommonLib
Imports CptLib
Imports ComponentLib
Imports CADLib
Imports GraphicsMathLib
Imports RevitLib
Imports Graphics2DLib
Imports MTJClass
Partial Public Class BasicClass
    Inherits BaseGraphy
#Region "功能函数"
    '获取对象gets用于排序
    Protected Function ArtObjParam(ByVal objparam As List(Of BasicOverObjClass1),
                                    ByRef objparam1 As List(Of BasicOverObjClass1))
        ' Copies into objparam1 every entry with priority 1 first, then all remaining entries in
        ' their original order, so priority-1 objects lead the list. objparam1 must already exist;
        ' entries are appended to whatever it holds, and an empty objparam leaves it unchanged.
        For Each obj1 As BasicOverObjClass1 In objparam
            If obj1.priority = 1 Then
                objparam1.Add(obj1)
            End If
        Next
        For Each obj2 As BasicOverObjClass1 In objparam
            If obj2.priority <> 1 Then
                objparam1.Add(obj2)
            End If
        Next
    End Function
#End Region


    '根据构件求交算体积（按照模数表专业进行求交）
    Protected Function GetFSIntersectModule(ByVal curSolid As Solid, ByVal curFace As Face, ByVal foundationInterElem As FSInterElem,
        ByRef col3DCheckId As Collection, ByVal calcItem As String) As VolumeModuleInfo
        ' An all-default VolumeModuleInfo is what every early exit returns, so callers get zero
        ' totals rather than Nothing when inputs or coordinates are unusable.
        Dim volumeModule As New VolumeModuleInfo
        If curSolid Is Nothing OrElse foundationInterElem Is Nothing Then
            Return volumeModule
        End If
        ' retSolid is never reassigned, so every category below is tested against the same input
        ' solid.
        Dim retSolid As Solid = curSolid    '结果Solid
        Dim retEleList As New Collection
        ' combStr is shared by all helper calls below and is finally passed to AddErrorInfo
        ' together with calcItem.
        Dim combStr As New Collection
        '找到所有和三折板相交的构件（墙、楼板、基础板、结构柱、建筑柱）
        Dim colSolidInfoZJ As New List(Of SolidInfo)
        Dim colSolidInfoZJDiff As New List(Of SolidInfo)
        Dim colSolidInfoZJInter As New List(Of SolidInfo)
        ' Each category yields two lists, and GetAreaGraphyParam later receives them in swapped
        ' order (difference list first). The *Inter lists declared alongside are filled only in
        ' the non-planar branch.
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterZJ, colSolidInfoZJ, colSolidInfoZJDiff, combStr)
        Dim colSolidInfoMtj As New List(Of SolidInfo)
        Dim colSolidInfoMtjDiff As New List(Of SolidInfo)
        Dim colSolidInfoMtjInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterMtj, colSolidInfoMtj, colSolidInfoMtjDiff, combStr)
        Dim colSolidInfoSlabEdge As New List(Of SolidInfo)           '板边
        Dim colSolidInfoSlabEdgeDiff As New List(Of SolidInfo)
        ' Slab edges get no *Inter list; in the planar branch they are tagged priority 2, so their
        ' overlap is added to interMtjModule together with the Mtj category.
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterSlabEdge, colSolidInfoSlabEdge, colSolidInfoSlabEdgeDiff, combStr)
        Dim colSolidInfoDLJC As New List(Of SolidInfo)               '断梁加长
        Dim colSolidInfoDLJCDiff As New List(Of SolidInfo)
        Dim colSolidInfoDLJCInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterDLJC, colSolidInfoDLJC, colSolidInfoDLJCDiff, combStr)
        Dim colSolidInfoZD As New List(Of SolidInfo)                 '钻洞
        Dim colSolidInfoZDDiff As New List(Of SolidInfo)
        Dim colSolidInfoZDInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterZD, colSolidInfoZD, colSolidInfoZDDiff, combStr)
        Dim colSolidInfoJSJ As New List(Of SolidInfo)                '节深加
        Dim colSolidInfoJSJDiff As New List(Of SolidInfo)
        Dim colSolidInfoJSJInter As New List(Of SolidInfo)
        ' This category and the DG category use dedicated helper variants, but their output lists
        ' are consumed exactly like the others.
        GetInterAndDiffSolidJSJ(retSolid, foundationInterElem.colInterJSJ, colSolidInfoJSJ, colSolidInfoJSJDiff, combStr)
        Dim colSolidInfoJCL As New List(Of SolidInfo)                '加长连扣板
        Dim colSolidInfoJCLDiff As New List(Of SolidInfo)
        Dim colSolidInfoJCLInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterJCL, colSolidInfoJCL, colSolidInfoJCLDiff, combStr)
        Dim colSolidInfoTXJC As New List(Of SolidInfo)                '弯锚加长
        Dim colSolidInfoTXJCDiff As New List(Of SolidInfo)
        Dim colSolidInfoTXJCInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterTXJC, colSolidInfoTXJC, colSolidInfoTXJCDiff, combStr)
        Dim colSolidInfoKJZ As New List(Of SolidInfo)                '预留孔（宽、高）
        Dim colSolidInfoKJZDiff As New List(Of SolidInfo)
        Dim colSolidInfoKJZInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterKJZ, colSolidInfoKJZ, colSolidInfoKJZDiff, combStr)
        Dim colSolidInfoQZ As New List(Of SolidInfo)                 '墙体
        Dim colSolidInfoQZDiff As New List(Of SolidInfo)
        Dim colSolidInfoQZInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterQZ, colSolidInfoQZ, colSolidInfoQZDiff, combStr)
        Dim colSolidInfoGirder As New List(Of SolidInfo)                 '梁
        Dim colSolidInfoGirderDiff As New List(Of SolidInfo)
        Dim colSolidInfoGirderInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterGirder, colSolidInfoGirder, colSolidInfoGirderDiff, combStr)
        Dim colSolidInfoLL As New List(Of SolidInfo)                 '连梁
        Dim colSolidInfoLLDiff As New List(Of SolidInfo)
        Dim colSolidInfoLLInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterLL, colSolidInfoLL, colSolidInfoLLDiff, combStr)
        Dim colSolidInfoTQ As New List(Of SolidInfo)                 '填芯
        Dim colSolidInfoTQDiff As New List(Of SolidInfo)
        Dim colSolidInfoTQInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterTQ, colSolidInfoTQ, colSolidInfoTQDiff, combStr)
        Dim colSolidInfoXJB As New List(Of SolidInfo)                '销键板
        Dim colSolidInfoXJBDiff As New List(Of SolidInfo)
        Dim colSolidInfoXJBInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterXJB, colSolidInfoXJB, colSolidInfoXJBDiff, combStr)
        Dim colSolidInfoDG As New List(Of SolidInfo)                 '斜底柜
        Dim colSolidInfoDGDiff As New List(Of SolidInfo)
        Dim colSolidInfoDGInter As New List(Of SolidInfo)
        GetDGInterAndDiffSolid(retSolid, foundationInterElem.colInterDG, colSolidInfoDG, colSolidInfoDGDiff, combStr)
        Dim colSolidInfoDC As New List(Of SolidInfo)                 '底穿（圆孔，方孔）
        Dim colSolidInfoDCDiff As New List(Of SolidInfo)
        Dim colSolidInfoDCInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterDC, colSolidInfoDC, colSolidInfoDCDiff, combStr)
        Dim colSolidInfoZM As New List(Of SolidInfo)                 '直埋（圆孔，方孔）
        Dim colSolidInfoZMDiff As New List(Of SolidInfo)
        Dim colSolidInfoZMInter As New List(Of SolidInfo)
        GetInterAndDiffSolid(retSolid, foundationInterElem.colInterZM, colSolidInfoZM, colSolidInfoZMDiff, combStr)
        Dim colSolidInfoFS As New List(Of SolidInfo)                 '放散管
        Dim colSolidInfoFSInter As New List(Of SolidInfo)
        ' FS elements go through GetSolid into a single list with no difference list, matching the
        ' shorter GetAreaGraphyParam overload used for priority 17.
        GetSolid(retSolid, foundationInterElem.colInterFS, colSolidInfoFS)

        Dim rightVector As Line = Nothing
        Dim topVector As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        ' Both references stay 0 and are copied into the axis information unchanged.
        Dim xRef As Double = 0      'x原点向量
        Dim yRef As Double = 0      'y原点向量
        Dim describe As String = "Z"        '默认Z轴向
        Dim yAxis As New AxisInformation
        ' isOnlyMulti starts True and is cleared only after the intersection solids are computed,
        ' so within one call the non-planar branch always computes them.
        Dim isOnlyMulti As Boolean = True
        If TypeOf (curFace) Is PlanarFace Then
            Dim isBaseFace As Boolean = False
            ' A planar face counts as a base face when its normal sampled at UV (0.5, 0.5) has Z
            ' within PRECISION of +1 or -1, meaning it is horizontal facing up or down; a planar
            ' face has one normal everywhere, so a single sample suffices.
            If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                isBaseFace = True
            End If

            '根据基础获取相对坐标系
            If CalcGeometry3D.GetRelativeCoordinate(curFace, rightVector, topVector, originPt, vectorX, vectorY, describe) = False Then
                Return volumeModule
            End If

            yAxis.axisX = rightVector
            yAxis.axisY = topVector
            yAxis.originPt = originPt
            yAxis.vectorX = vectorX
            yAxis.vectorY = vectorY
            yAxis.yRef = yRef
            yAxis.xRef = xRef
            yAxis.xyzRef = describe

            Dim graphyWithholeArr() As GraphicsWithHole = Nothing
            ' Horizontal faces are converted to 2D regions without the axis frame, while sloped or
            ' vertical planar faces are flattened through yAxis; a Nothing result exits with zero
            ' totals.
            If isBaseFace Then
                CalcTransform.TransformFaceToAreaGraphy(curFace, graphyWithholeArr)
            Else
                CalcTransform.TransformFaceToAreaGraphy(curFace, yAxis, graphyWithholeArr)
            End If
            If graphyWithholeArr Is Nothing Then
                Return volumeModule
            End If
            ' Each region, an outline with holes, is handled independently, and its overlap areas
            ' are added to the same totals.
            For Each graphyWithhole As GraphicsWithHole In graphyWithholeArr
                '获取所有构件对象
                Dim basicArtObj As List(Of BasicOverObjClass1) = Nothing
                ' Each call appends one category's overlap shapes to basicArtObj, tagged with the
                ' given priority code. That code later selects the VolumeModuleInfo field that
                ' receives the area; for example, code 9 goes to interQZModule.
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoZJDiff, colSolidInfoZJ, yAxis, 1, basicArtObj)      '获取柱墙板的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoMtjDiff, colSolidInfoMtj, yAxis, 2, basicArtObj)      '获取面砖与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoSlabEdgeDiff, colSolidInfoSlabEdge, yAxis, 2, basicArtObj)
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoDLJCDiff, colSolidInfoDLJC, yAxis, 3, basicArtObj)      '获取断梁加长类与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoZDDiff, colSolidInfoZD, yAxis, 4, basicArtObj)      '获取钻洞类与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoJSJDiff, colSolidInfoJSJ, yAxis, 5, basicArtObj)       '获取节深加类与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoJCLDiff, colSolidInfoJCL, yAxis, 6, basicArtObj)       '获取加长连扣板构件与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoTXJCDiff, colSolidInfoTXJC, yAxis, 7, basicArtObj)       '获取弯锚加长类与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoKJZDiff, colSolidInfoKJZ, yAxis, 8, basicArtObj)       '获取开洞穿孔构件与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoQZDiff, colSolidInfoQZ, yAxis, 9, basicArtObj)       '获取墙构件与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoGirderDiff, colSolidInfoGirder, yAxis, 10, basicArtObj)

                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoLLDiff, colSolidInfoLL, yAxis, 11, basicArtObj)       '获取连梁构件与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoTQDiff, colSolidInfoTQ, yAxis, 12, basicArtObj)       '获取填芯构件与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoXJBDiff, colSolidInfoXJB, yAxis, 13, basicArtObj)       '获取销键板重叠
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoDGDiff, colSolidInfoDG, yAxis, 14, basicArtObj)       '获取斜底柜构件与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoDCDiff, colSolidInfoDC, yAxis, 15, basicArtObj)       '获取开洞穿孔构件与地面的砂浆层中砂浆的重叠面
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoZMDiff, colSolidInfoZM, yAxis, 16, basicArtObj)       '获取开洞穿孔构件与地面的砂浆层中砂浆的重叠面
                ' Priority codes run from 1 to 17 in this call order and must match the Select
                ' Case below, so adding a category needs a new code in both places.
                GetAreaGraphyParam(graphyWithhole, curFace, isBaseFace, colSolidInfoFS, yAxis, 17, basicArtObj)           '获取地面附近未被其他构件占有的面积
                ' A region that no category object overlaps is skipped entirely.
                If basicArtObj Is Nothing OrElse basicArtObj.Count = 0 Then
                    Continue For
                End If
                Dim basicOverObjClass1 As New BasicOverObjClass1
                ' The region itself is wrapped with priority 0, which matches no Case below, so
                ' its own area is never added to a category total.
                basicOverObjClass1.priority = 0
                basicOverObjClass1.obj = graphyWithhole

                Dim artObjParam1 As List(Of BasicOverObjClass) = Nothing
                ' GetModuleOverObj resolves the region against the tagged objects and returns the
                ' pieces whose areas are counted; an empty result skips the region.
                GetModuleOverObj(basicOverObjClass1, basicArtObj, artObjParam1)     '将地面从大到小排序

                If artObjParam1 Is Nothing OrElse artObjParam1.Count = 0 Then
                    Continue For
                End If
                '求交之后地面中的各个构件
                For Each basicOverObj As BasicOverObjClass In artObjParam1
                    ' CalcArea is divided by 1000 twice, so 2,500,000 becomes 2.5; the totals are
                    ' in square metres if CalcArea reports square millimetres.
                    Dim graphyArea As Double = basicOverObj.obj.CalcArea / 1000 / 1000
                    ' The priority selects the target total; codes outside 1 to 17 fall through
                    ' without adding anything.
                    Select Case basicOverObj.priority
                        Case 1
                            volumeModule.interZJModule += graphyArea
                        Case 2
                            volumeModule.interMtjModule += graphyArea
                        Case 3
                            volumeModule.interDlctModule += graphyArea
                        Case 4
                            volumeModule.interZDModule += graphyArea
                        Case 5
                            volumeModule.interJsjModule += graphyArea
                        Case 6
                            volumeModule.interJCLModule += graphyArea
                        Case 7
                            volumeModule.interTXJCModule += graphyArea
                        Case 8
                            volumeModule.interKJZModule += graphyArea
                        Case 9
                            volumeModule.interQZModule += graphyArea
                        Case 10
                            volumeModule.interGirderModule += graphyArea
                        Case 11
                            volumeModule.interLLModule += graphyArea
                        Case 12
                            volumeModule.interTQModule += graphyArea
                        Case 13
                            volumeModule.interXJBModule += graphyArea
                        Case 14
                            volumeModule.interDGModule += graphyArea
                        Case 15
                            volumeModule.interDcModule += graphyArea
                        Case 16
                            volumeModule.interZMModule += graphyArea
                        Case 17
                            volumeModule.interFSModule += graphyArea
                    End Select
                    '计算体积  全部都合并在求交模数的Model中
                    If col3DCheckId.Contains(basicOverObj.id.ToString) = False Then
                        ' The Contains check stops the keyed Collection from receiving a duplicate
                        ' key, which would throw. Ids are stored under their string form, so later
                        ' calls that reuse the same collection skip them too.
                        col3DCheckId.Add(basicOverObj.id, basicOverObj.id.ToString)
                    End If
                Next
            Next
        Else
            ' For non-planar faces no 2D projection is used. Each category's intersection solids
            ' with retSolid are computed here, and GetNeedSubArea then sums their area on curFace;
            ' slab edges have no counterpart in this branch.
            If isOnlyMulti Then
                '地面相交集合
                colSolidInfoZJInter = GetInterSolid(foundationInterElem.colInterZJ, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoMtjInter = GetInterSolid(foundationInterElem.colInterMtj, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoDLJCInter = GetInterSolid(foundationInterElem.colInterDLJC, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoZDInter = GetInterSolid(foundationInterElem.colInterZD, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoJSJInter = GetInterSolid(foundationInterElem.colInterJSJ, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoJCLInter = GetInterSolid(foundationInterElem.colInterJCL, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoTXJCInter = GetInterSolid(foundationInterElem.colInterTXJC, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoKJZInter = GetInterSolid(foundationInterElem.colInterKJZ, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoQZInter = GetInterSolid(foundationInterElem.colInterQZ, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoGirderInter = GetInterSolid(foundationInterElem.colInterGirder, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoLLInter = GetInterSolid(foundationInterElem.colInterLL, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoTQInter = GetInterSolid(foundationInterElem.colInterTQ, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoXJBInter = GetInterSolid(foundationInterElem.colInterXJB, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoDGInter = GetInterSolid(foundationInterElem.colInterDG, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoDCInter = GetInterSolid(foundationInterElem.colInterDC, retSolid, combStr)      '相交，不相交求实体 
                colSolidInfoZMInter = GetInterSolid(foundationInterElem.colInterZM, retSolid, combStr)       '相交，不相交求实体 
                colSolidInfoFSInter = GetInterSolid(foundationInterElem.colInterFS, retSolid, combStr)
                isOnlyMulti = False
            End If

            ' Areas here come straight from GetNeedSubArea with no /1000/1000 scaling in this
            ' method, so its units must match those of the planar branch for totals to be
            ' comparable.
            volumeModule.interZJModule += GetNeedSubArea(curFace, colSolidInfoZJInter, True)
            volumeModule.interMtjModule += GetNeedSubArea(curFace, colSolidInfoMtjInter, True)
            volumeModule.interDlctModule += GetNeedSubArea(curFace, colSolidInfoDLJCInter, True)
            volumeModule.interZDModule += GetNeedSubArea(curFace, colSolidInfoZDInter, True)
            volumeModule.interJsjModule += GetNeedSubArea(curFace, colSolidInfoJSJInter, True)
            volumeModule.interJCLModule += GetNeedSubArea(curFace, colSolidInfoJCLInter, True)
            volumeModule.interTXJCModule += GetNeedSubArea(curFace, colSolidInfoTXJCInter, True)
            volumeModule.interKJZModule += GetNeedSubArea(curFace, colSolidInfoKJZInter, True)
            volumeModule.interQZModule += GetNeedSubArea(curFace, colSolidInfoQZInter, True)
            volumeModule.interGirderModule += GetNeedSubArea(curFace, colSolidInfoGirderInter, True)
            volumeModule.interLLModule += GetNeedSubArea(curFace, colSolidInfoLLInter, True)
            volumeModule.interTQModule += GetNeedSubArea(curFace, colSolidInfoTQInter, True)
            volumeModule.interXJBModule += GetNeedSubArea(curFace, colSolidInfoXJBInter, True)
            volumeModule.interDGModule += GetNeedSubArea(curFace, colSolidInfoDGInter, True)
            volumeModule.interDcModule += GetNeedSubArea(curFace, colSolidInfoDCInter, True)
            volumeModule.interZMModule += GetNeedSubArea(curFace, colSolidInfoZMInter, True)
            volumeModule.interFSModule += GetNeedSubArea(curFace, colSolidInfoFSInter, True)
        End If

        ' curEle is not a parameter of this method, so the error info is recorded against the
        ' element that curEle refers to outside it, using the combStr entries gathered by all the
        ' helper calls.
        AddErrorInfo(curEle, combStr, calcItem)
        Return volumeModule
    End Function
    '过滤在z向不与墙相交的构件
    Public Function FilterZMIntersectElement(ByVal colHostZm As Collection, ByVal colInterElem As Collection) As Collection
        ' Null or empty inputs return Nothing rather than an empty collection, so callers must
        ' check for Nothing.
        If colHostZm Is Nothing OrElse colHostZm.Count = 0 OrElse
           colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Return Nothing
        End If
        Dim resultCol As New Collection
        ' Each host's elevation range and bounding box are read once, and every candidate is then
        ' tested against them.
        For Each w As Element In colHostZm
            Dim wallBottom As Double = 0
            Dim wallTop As Double = 0
            ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, w, wallBottom, wallTop)
            Dim wallBox As BoundingBoxXYZ = Nothing
            GetElementBoundingBox(m_doc, w, V3D, wallBox)
            For Each inotherElem As Element In colInterElem
                Dim interBottom As Double = 0
                Dim interTop As Double = 0
                ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, inotherElem, interBottom, interTop)
                Dim pickTypeWall As PickTypeEnum = PickTypeEnum.NoInterSect
                ' A candidate qualifies only if IsCross finds that its elevation range crosses the
                ' host's. In plan, it also needs either a missing bounding box or two boxes that
                ' overlap in XY, so a missing box admits the candidate rather than rejecting it.
                If IsCross(wallBottom, wallTop, interBottom, interTop, pickTypeWall) Then
                    Dim otherBox As BoundingBoxXYZ = Nothing
                    GetElementBoundingBox(m_doc, inotherElem, V3D, otherBox)
                    If wallBox Is Nothing OrElse otherBox Is Nothing OrElse IsBoundingBoxCrossXY(wallBox, otherBox) Then
                        ' No key is used, so a candidate that crosses several hosts is added once
                        ' per host.
                        resultCol.Add(inotherElem)
                    End If
                End If
            Next
        Next
        Return resultCol
    End Function
    '过滤在和地面的相交在XY平面不和墙/梁相交/墙上开洞  如果标高相同 则覆盖
    Public Function FilterHTTIntersectElement(ByVal hostElem As Element, ByVal tfElem As Element, ByVal colInterElem As Collection) As Collection
        Dim resultCol As New Collection
        Dim tfElemBox As BoundingBoxXYZ            '地面包围盒
        ' A null host, a null ground element or empty candidates give an empty collection, but a
        ' ground element without a bounding box gives Nothing.
        If hostElem Is Nothing OrElse tfElem Is Nothing OrElse
           colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Return resultCol
        End If
        tfElemBox = tfElem.get_BoundingBox(V3D)
        If tfElemBox Is Nothing Then
            Return Nothing
        End If
        ' These start as the host's bottom and top elevations before being merged with the ground
        ' element's.
        Dim walllowePtZ As Double = 0
        Dim walltopPtZ As Double = 0
        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, hostElem, walllowePtZ, walltopPtZ)

        Dim tfLowePtZ As Double = 0
        Dim tfTopPtZ As Double = 0
        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, tfElem, tfLowePtZ, tfTopPtZ)
        Dim ishigher As Boolean = False
        ' ishigher is True when the ground element's bottom lies below the host's bottom; the
        ' proximity rule below applies only when it is False.
        If tfLowePtZ < walllowePtZ Then
            ishigher = True
        End If
        ' The lower bound becomes the lower of the two bottoms, so a host bottom of 0 and a ground
        ' bottom of 0.1 give 0.
        walllowePtZ = Math.Min(walllowePtZ, tfLowePtZ)
        walltopPtZ = Math.Min(walltopPtZ, tfTopPtZ)
        For Each inotherElem As Element In colInterElem
            Dim interLowePtZ As Double = 0
            Dim interTopPtZ As Double = 0
            ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, inotherElem, interLowePtZ, interTopPtZ)
            Dim pickTypeWall As PickTypeEnum = PickTypeEnum.NoInterSect
            ' A candidate passes the elevation test if its range crosses the ground element's
            ' range. When ishigher is False, it also passes if its top lies within 3 (3000/1000,
            ' in elevation units) of the merged bottom. Example: host bottom 0, ground 0.1 to 0.3,
            ' candidate 1.5 to 2.5 do not cross vertically, but |2.5 - 0| < 3, so the candidate
            ' goes on to the plan test.
            If IsCross(tfLowePtZ, tfTopPtZ, interLowePtZ, interTopPtZ, pickTypeWall) OrElse
               (ishigher = False AndAlso Math.Abs((interTopPtZ - walllowePtZ)) < 3000 / 1000) Then
                Dim otherBox As BoundingBoxXYZ = Nothing
                GetElementBoundingBox(m_doc, inotherElem, V3D, otherBox)
                ' tfElemBox cannot be Nothing here after the earlier check, so only a missing
                ' candidate box or an XY overlap admits the element.
                If tfElemBox Is Nothing OrElse otherBox Is Nothing OrElse IsBoundingBoxCrossXY(tfElemBox, otherBox) Then
                    resultCol.Add(inotherElem)
                End If
            End If
        Next
        Return resultCol
    End Function

    Public Function GetZMFormula(ByVal colZmElem As Collection, ByRef result As Double) As String
        ' result is reset first so that it holds only this call's sum; an empty input returns the
        ' bare prefix with result 0.
        result = 0
        Dim resultStr As String = "S底[]="
        If colZmElem Is Nothing OrElse colZmElem.Count = 0 Then
            Return "S底[]="
        End If
        ' Parallel arrays hold each wall's length and width in millimetres, in the collection's
        ' enumeration order.
        Dim lenArr(colZmElem.Count - 1) As Double
        Dim widthArr(colZmElem.Count - 1) As Double
        Dim index As Integer = 0
        ' The loop casts every item to Wall, so a non-wall element in colZmElem throws
        ' InvalidCastException.
        For Each curEle As Wall In colZmElem
            ' Revit internal lengths are in feet, and multiplying by 304.8 gives millimetres, so
            ' 10 ft becomes 3048. The location must be a LocationCurve or the cast fails.
            Dim curLen As Double = CType(curEle.Location, LocationCurve).Curve.Length * 304.8
            ' Assigning to Integer rounds the width to a whole millimetre, with halves going to
            ' even, so the widths compared below are integers.
            Dim curWidth As Integer = curEle.Width * 304.8
            lenArr(index) = curLen
            widthArr(index) = curWidth
            index += 1
        Next
        ' Walls of equal width are merged. The first wall of each width absorbs the lengths of all
        ' later ones, which are zeroed so they are skipped. Example: lengths 1000, 2000 and 500
        ' with widths 200, 200 and 300 give the groups 3000×200 and 500×300.
        For index1 As Integer = 0 To lenArr.Length - 1
            Dim curLen As Double = lenArr(index1)
            Dim curWidth As Double = widthArr(index1)
            ' A zero length or width marks a wall already merged into an earlier group, or a
            ' zero-sized wall, and such a wall adds nothing.
            If curLen = 0 OrElse curWidth = 0 Then
                Continue For
            End If
            For index2 As Integer = index1 + 1 To lenArr.Length - 1
                If Math.Abs(curWidth - widthArr(index2)) < 0.00001 Then
                    curLen += lenArr(index2)
                    lenArr(index2) = 0
                    widthArr(index2) = 0
                End If
            Next
            If curLen = 0 Then
                Continue For
            End If
            ' Each group is written in metres through CTDbl and appended after the prefix, so the
            ' example yields [3× 0.2][0.5× 0.3].
            resultStr = resultStr & "[" & CTDbl(curLen / 1000) & "× " &
                CTDbl(curWidth / 1000) & "]"
            ' result stays in square millimetres: the example gives 3000×200 + 500×300 = 750000,
            ' while the text shows metres.
            result += curLen * curWidth
        Next
        Return resultStr
    End Function

End Class
