' Works out the bottom area of an independent foundation (独立基础) element, net of the parts covered
' by other members, and records both a readable formula and a numeric result in a CalcResult. Calc
' drives the sequence: it reads elevations and the centre point, fills the shared col* fields in
' InitIntersectComponent, gathers intersecting elements and then runs CalcJCL. CalcJclBottomArea
' narrows those shared collections to the members enabled by the arrangement rules, hands them to
' the cover-area routines and subtracts every deduction held in VolumeModuleInfo. GetIntersectTF
' sorts the raft elements around a slab into per-category collections. The shared collections must
' be initialised before any filtering reads them.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Math
Imports CadLib
Imports CadLib.CADCommon
Imports CadLib.ComponentCommon
Imports Func.CommonFunc
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI.Selection
Imports GraphicsMathLib
Imports ElevationLib
Imports RevitLib

Partial Public Class JCLClass
    Inherits BasicClass
    ''' <summary>
    ''' 计算独立基础底部模块的面积，扣减与构件相交的各类构件所占面积
    ''' </summary>
    ''' <param name="jclSolid">独立基础实体</param>
    ''' <param name="jclModuleBottomFaceArr">包含与独基物理相交的所有房间底面</param>
    ''' <param name="jclLen">独基长</param>
    ''' <param name="stander"></param>
    ''' <param name="arrRule">排布规则</param>
    ''' <param name="colCrossJcl1">跨独基墩、柱、梁1</param>
    ''' <param name="colCrossJcl2">跨独基墩、柱、梁2</param>
    ''' <param name="colBottomCrossJcl">构件底部跨越的独基墩、柱、梁</param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub CalcJclBottomArea(ByVal jclSolid As Solid, ByVal jclModuleBottomFaceArr As FaceArray,
    ByVal jclLen As Double, ByVal stander As Boolean, ByVal arrRule As ArrayList,
    ByVal colCrossJcl1 As Collection, ByVal colCrossJcl2 As Collection, ByVal colBottomCrossJcl As Collection,
     ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Holds one filtered collection per member kind; a field stays unset when its rule is
        ' absent, so later cover-area code sees only the members the rules enable.
        Dim interElems As New JCLInterElem()
        ' Room IDs gathered here are de-duplicated by string key before they go to the deduction
        ' check at the end.
        Dim colIndexMinID As New Collection
        ' With no rules, or an empty rule list, no intersecting members are filtered, and the area
        ' is reduced only by whatever the cover-area routines find on their own.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("杂物筐坑") Then
                interElems.colInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains("集水坑") Then
                interElems.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                interElems.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            '独基凹槽
            If arrRule.Contains("电梯缓冲器坑") OrElse arrRule.Contains("电梯基坑") Then
                interElems.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains("筏板坑槽") Then
                interElems.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains("筏板坑槽") Then
                interElems.colInterDBHJD = FilterIntersectElement(curEle, colDBHJD, True)
            End If
            If arrRule.Contains("集水井") Then
                interElems.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains("集水池") Then
                ' Under the 集水池 rule the two cross collections and the bottom-cross collection
                ' come from the caller's parameters rather than from shared fields.
                interElems.colInterJCL1 = FilterIntersectElement(curEle, colCrossJcl1, True)
                interElems.colInterJCL2 = FilterIntersectElement(curEle, colCrossJcl2, True)
                interElems.colBottomCrossJcl = FilterIntersectElement(curEle, colBottomCrossJcl, True)
            End If
            If arrRule.Contains("条形基础") OrElse arrRule.Contains("基坑坡道") Then
                interElems.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains("桩承台") Then
                interElems.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains("桩") Then
                interElems.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            ' The 墙垛 rule assigns the same two fields as the 桩承台 and 桩 rules; running the same
            ' filter on the same sources gives the same collections whichever rule set them first.
            If arrRule.Contains("墙垛") Then
                interElems.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
                interElems.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains("管沟") Then
                '获取与管沟相交的构件并过滤
                interElems.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains("砖胎膜") Then
                interElems.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains("吊脚墩") Then
                interElems.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains("下翻梁") Then
                interElems.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains("柱帽") Then
                interElems.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains("柱墩") Then
                interElems.colInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If
        ' The cover-area routine sets this flag when the element crosses a girder zone, and a
        ' second pass over a girder solid then adds to the same module info, points and IDs.
        Dim isCrossGirderBuildingZone As Boolean = False
        Dim colCrossGirderIds As New Collection
        Dim colCrossGirderPts As New Collection
        Dim vModuleInfo As VolumeModuleInfo = Nothing '房间布置信息
        Dim vgModuleInfo As VolumeModuleInfo = Nothing
        ' The formula below reads vModuleInfo fields, so this call must leave vModuleInfo set; it
        ' is declared as Nothing just above.
        GetIndependentFoundationCoverArea(curEle, jclSolid, jclModuleBottomFaceArr, interElems,
                                          vModuleInfo, vgModuleInfo,
                                          colCrossGirderPts, colCrossGirderIds,
                                          countItem, isCrossGirderBuildingZone)
        ' The second pass works on a solid built from the current element, not on jclSolid, and
        ' reuses the first pass's interElems, module info and collected points and IDs.
        If isCrossGirderBuildingZone Then
            Dim girderSolid As Solid = CreationClass.CreateGirderSolid(curEle)
            GetIndependentFoundationCoverArea2(curEle, girderSolid, jclModuleBottomFaceArr, interElems, vModuleInfo, vgModuleInfo,
                                      colCrossGirderPts, colCrossGirderIds, countItem)
        End If
        '绘制计算公式
        If stander Then
            '计算公式
            calcResult.formula = "≈" & CTDbl(width / 1000.0) & "*" & CTDbl(jclLen) _
             & "-" & CTDbl(vModuleInfo.interZJModule) _
            & "-" & CTDbl(vModuleInfo.interHJDModule) _
             & "-" & CTDbl(vModuleInfo.interMtjModule) _
             & "-" & CTDbl(vModuleInfo.interDlctModule) _
              & "-" & CTDbl(vModuleInfo.interZDModule) _
              & "-" & CTDbl(vModuleInfo.interJsjModule) _
              & "-" & CTDbl(vModuleInfo.interPoleModule) _
              & "-" & CTDbl(vModuleInfo.interJCLModule) _
              & "-" & CTDbl(vModuleInfo.interTXJCModule) _
              & "-" & CTDbl(vModuleInfo.interKJZModule) _
              & "-" & CTDbl(vModuleInfo.interQZModule) _
                & "-" & CTDbl(vModuleInfo.interGirderModule) _
                & "-" & CTDbl(vModuleInfo.interLLModule) _
                 & "-" & CTDbl(vModuleInfo.interTQModule) _
                 & "-" & CTDbl(vModuleInfo.interXJBModule) _
                  & "-" & CTDbl(vModuleInfo.interDcModule) _
                    & "-" & CTDbl(vModuleInfo.interZMModule)
            ' Standard mode: width divided by 1000, times jclLen, minus each deduction. For
            ' example, width 600 and jclLen 2.5 give 0.6 * 2.5 = 1.5, and deductions of 0.2 and
            ' 0.1 leave 1.2. The formula string lists interPoleModule in a different position, but
            ' it holds the same set of terms, so the displayed and computed values agree.
            calcResult.result = width / 1000.0 * jclLen - vModuleInfo.interZJModule _
               - vModuleInfo.interHJDModule _
             - vModuleInfo.interMtjModule _
             - vModuleInfo.interDlctModule _
             - vModuleInfo.interZDModule _
             - vModuleInfo.interJsjModule _
             - vModuleInfo.interJCLModule _
             - vModuleInfo.interTXJCModule _
             - vModuleInfo.interKJZModule _
             - vModuleInfo.interQZModule _
              - vModuleInfo.interGirderModule _
              - vModuleInfo.interLLModule _
              - vModuleInfo.interTQModule _
              - vModuleInfo.interXJBModule _
              - vModuleInfo.interDcModule _
               - vModuleInfo.interPoleModule _
              - vModuleInfo.interZMModule
        Else '按实体计算，可能会出现不准确的情况 
            '计算房间模块面积
            Dim totalVolume As Double = 0
            ' Face.Area comes in Revit internal square feet, and multiplying by 0.3048 twice
            ' converts it to square metres: 10 sq ft gives about 0.929. Every bottom face touching
            ' the foundation is summed, so this gross value depends on the faces the caller passes
            ' in.
            For Each tmpFace As Face In jclModuleBottomFaceArr
                totalVolume += tmpFace.Area * 0.3048 * 0.3048
            Next
            calcResult.formula = "≈" & CTDbl(totalVolume) & "-" & CTDbl(vModuleInfo.interZJModule) _
             & "-" & CTDbl(vModuleInfo.interHJDModule) _
             & "-" & CTDbl(vModuleInfo.interMtjModule) _
             & "-" & CTDbl(vModuleInfo.interDlctModule) _
              & "-" & CTDbl(vModuleInfo.interZDModule) _
              & "-" & CTDbl(vModuleInfo.interJsjModule) _
              & "-" & CTDbl(vModuleInfo.interPoleModule) _
             & "-" & CTDbl(vModuleInfo.interJCLModule) _
              & "-" & CTDbl(vModuleInfo.interTXJCModule) _
              & "-" & CTDbl(vModuleInfo.interKJZModule) _
              & "-" & CTDbl(vModuleInfo.interQZModule) _
                & "-" & CTDbl(vModuleInfo.interGirderModule) _
                & "-" & CTDbl(vModuleInfo.interLLModule) _
                 & "-" & CTDbl(vModuleInfo.interTQModule) _
                 & "-" & CTDbl(vModuleInfo.interXJBModule) _
                  & "-" & CTDbl(vModuleInfo.interDcModule) _
                    & "-" & CTDbl(vModuleInfo.interZMModule)
            ' Same deductions as the standard branch, taken from the summed face area instead of
            ' width times length.
            calcResult.result = totalVolume - vModuleInfo.interZJModule _
               - vModuleInfo.interHJDModule _
             - vModuleInfo.interMtjModule _
             - vModuleInfo.interDlctModule _
             - vModuleInfo.interZDModule _
             - vModuleInfo.interJsjModule _
             - vModuleInfo.interJCLModule _
             - vModuleInfo.interTXJCModule _
             - vModuleInfo.interKJZModule _
             - vModuleInfo.interQZModule _
              - vModuleInfo.interGirderModule _
              - vModuleInfo.interLLModule _
              - vModuleInfo.interTQModule _
              - vModuleInfo.interXJBModule _
              - vModuleInfo.interDcModule _
               - vModuleInfo.interPoleModule _
              - vModuleInfo.interZMModule
        End If
        ' Keys are the ID as a string, so a room reached from both passes is stored once.
        For Each iRoomID As Integer In colCrossGirderIds
            If Not colIndexMinID.Contains(CStr(iRoomID)) Then
                colIndexMinID.Add(iRoomID, iRoomID.ToString)
            End If
        Next
        '增加检查内容
        GetDedectionsCheckContent(jclModuleBottomFaceArr, colIndexMinID, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Entry point for one foundation. It returns early when classification reports an error, and
    ''' otherwise runs, in order, position setup, elevation lookup, centre point, collection setup,
    ''' intersection gathering, 垫层坑槽 collection and the final area calculation.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Overrides Sub Calc()
        '获取构件参数--顶高程 底高程
        If ClassifyError(curEle, curValue.cptClass) Then Return
        SetPosValue()
        ' UpHeight and DownHeight receive the top and bottom elevations used by later steps.
        MemoryProperDataClass.GetJCLUDHeight(m_doc, m_app, curEle, UpHeight, DownHeight)
        Dim CurSp As PointDouble, curEp As PointDouble
        CurGraphy.GetBegEndPoint(CurSp, curEp)
        ' Centre is the midpoint of the begin and end points: (0,0) and (4000,2000) give
        ' (2000,1000).
        CenPt.X = (CurSp.X + curEp.X) / 2
        CenPt.Y = (CurSp.Y + curEp.Y) / 2
        '获取所有与构件相交的图元
        InitIntersectComponent()
        ' Runs after InitIntersectComponent, so every shared collection it may fill already
        ' exists.
        GetAllJCLInterElems(curEle.Document, curEle)
        '获取垫层坑槽
        GetFilledRegionHJD(colDBHJD, True)
        '获取独立基础底部与模块相交的情况
        CalcJCL()
    End Sub
    ''' <summary>
    ''' 初始化与其他构件相交的图元
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Overrides Sub InitIntersectComponent()
        ' Indexing a VB Collection by a key it lacks throws an exception, so when
        ' colGirderInterParam is non-empty each of these keys has to be present.
        If colGirderInterParam IsNot Nothing AndAlso colGirderInterParam.Count > 0 Then
            colPole = colGirderInterParam("承台柱")
            colWall = colGirderInterParam("承台墙")
            colZJ = colGirderInterParam("杂物框坑")
            colMtj = colGirderInterParam("集水坑")
            colSlabEdge = colGirderInterParam("板边缘线")
            colDLJC = colGirderInterParam("独立基础凹槽")
            colZD = colGirderInterParam("筏板凹槽")
            colDBHJD = colGirderInterParam("垫层坑槽")
            colTXJC = colGirderInterParam("条形基础")
            colJCL = colGirderInterParam("独立基础")
            colJKKW = colGirderInterParam("防水套管") '暂时不做过滤
            colDBFS = colGirderInterParam("垫层负实体")
            colJSJ = colGirderInterParam("集水井")
            colDc1 = colGirderInterParam("底层柱帽")
            colDc2 = colGirderInterParam("顶层柱帽")
            colZM1 = colGirderInterParam("柱墩1")
            colZM2 = colGirderInterParam("柱墩2")
            '降板及筏板
            colTf = colGirderInterParam("筏板")
        End If
        ' Any category left Nothing becomes an empty collection, so later For Each loops and
        ' filter calls always receive a collection.
        If colSlabEdge Is Nothing Then
            colSlabEdge = New Collection
        End If
        If colPole Is Nothing Then
            colPole = New Collection
        End If
        If colWall Is Nothing Then
            colWall = New Collection
        End If
        If colZJ Is Nothing Then
            colZJ = New Collection
        End If
        If colMtj Is Nothing Then
            colMtj = New Collection
        End If
        If colDLJC Is Nothing Then
            colDLJC = New Collection
        End If
        If colZD Is Nothing Then
            colZD = New Collection
        End If
        If colDBHJD Is Nothing Then
            colDBHJD = New Collection
        End If
        If colTXJC Is Nothing Then
            colTXJC = New Collection
        End If
        If colJCL Is Nothing Then
            colJCL = New Collection
        End If
        If colJKKW Is Nothing Then
            colJKKW = New Collection
        End If
        If colDBFS Is Nothing Then
            colDBFS = New Collection
        End If
        If colJSJ Is Nothing Then
            colJSJ = New Collection
        End If
        If colDc1 Is Nothing Then
            colDc1 = New Collection
        End If
        If colDc2 Is Nothing Then
            colDc2 = New Collection
        End If
        If colZM1 Is Nothing Then
            colZM1 = New Collection
        End If
        If colTf Is Nothing Then
            colTf = New Collection
        End If
        If colZM2 Is Nothing Then
            colZM2 = New Collection
        End If
        ' These six are recreated on every call, which clears whatever a previous element left in
        ' them; none of them is filled from colGirderInterParam here.
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection '下翻梁
    End Sub
    ''' <summary>
    ''' 获取降板上相交的筏板
    ''' </summary>
    ''' <param name="tfElem"></param>
    ''' <param name="tfInterCat"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Overrides Sub GetIntersectTF(ByVal tfElem As Element, ByRef tfInterCat As TFIntersectCategory)
        ' A missing slab leaves tfInterCat untouched.
        If tfElem Is Nothing Then Exit Sub
        Dim colIntersectTF As New Collection
        ' In single or selected-component runs, candidates come from a geometric intersection
        ' query against generic-model family instances; otherwise they come from the raft
        ' collection loaded by InitIntersectComponent.
        If IsSingleComponentCalc OrElse IsSomeComponentCalc Then '单体检查被筏板钻入的情况 和筏板直接相连（而非构造柱）
            '通过几何实体判断相交
            Dim list As System.Collections.Generic.List(Of Element) = Intersect.GetIntersectElementWithoutExpend(m_doc, tfElem, GetType(FamilyInstance), BuiltInCategory.OST_GenericModel)
            ' Returning here, or at the empty check below, happens before tfInterCat is created,
            ' so a caller passing Nothing can still get Nothing back.
            If list Is Nothing OrElse list.Count = 0 Then Exit Sub
            For Each elem As Element In list
                colIntersectTF.Add(elem)
            Next
        Else
            ' colTf is never Nothing after InitIntersectComponent, but the check also covers calls
            ' made before that setup.
            If colTf IsNot Nothing AndAlso colTf.Count > 0 Then
                For Each elem As Element In colTf
                    colIntersectTF.Add(elem)
                Next
            End If
        End If
        ' Nothing to classify, so the elevation and bounding-box lookups are skipped.
        If colIntersectTF.Count = 0 Then Exit Sub
        '获取楼板 模板的高程
        Dim tfsp As Double = 0, tfep As Double = 0
        ' tfsp and tfep are the slab's elevation range, compared with each raft's range further
        ' down.
        MemoryProperDataClass.GetComponentElevation(m_doc, tfElem, tfsp, tfep)
        Dim tfBoundBox As Autodesk.Revit.DB.BoundingBoxXYZ = Nothing
        ' tfBoundBox may stay Nothing, and the XY test below then accepts the candidate instead of
        ' rejecting it.
        GetElementBoundingBox(m_doc, tfElem, V3D, tfBoundBox)
        ' Created only when at least one candidate exists; an existing instance is added to, not
        ' replaced.
        If tfInterCat Is Nothing Then tfInterCat = New TFIntersectCategory
        '一一判断相交筏板的类型 剔除防水套管的实体
        Dim catName2 As String = String.Empty
        Dim interElem As Element = Nothing
        Dim catName3 As String = String.Empty
        For Each elem As Element In colIntersectTF
            '过滤防水套管
            catName2 = RevitDBOClass.GetProperValue(elem, m_doc, "族与类型")
            ' Elements whose family-and-type value is 防水套管 are collected without any host,
            ' elevation or extent test.
            If catName2 = "防水套管" Then
                tfInterCat.colIntersectJKKWTF.Add(elem)
            ElseIf catName2 = "筏板" Then
                '与降板默认相交的筏板不再计算
                interElem = GetComponentHost(elem) '与降板相同 则认为不参与计算
                ' A raft whose host is the current element itself is skipped, and so is one with
                ' no host.
                If interElem IsNot Nothing AndAlso interElem.Id.IntegerValue <> curEle.Id.IntegerValue Then
                    catName3 = RevitDBOClass.GetProperValue(interElem, m_doc, "族与类型")
                    If catName3 = "坑槽" OrElse catName3 = "集水坑" OrElse catName3 = "筏板凹槽" OrElse _
                        catName3 = "集水井" OrElse catName3 = "独立基础" Then
                        Dim tfsp1 As Double = 0, tfep1 As Double = 0
                        MemoryProperDataClass.GetComponentElevation(m_doc, elem, tfsp1, tfep1)
                        ' IsCross receives the ranges after CInt conversion, which rounds
                        ' fractional elevations to whole numbers before the overlap test;
                        ' crossType receives the kind of overlap but is not used afterwards.
                        Dim crossType As Integer = 0
                        '需要相交才能参与计算
                        If BaseGraphy.IsCross(CInt(tfsp), CInt(tfep), CInt(tfsp1), CInt(tfep1), crossType) Then
                            Dim tfBoundBox1 As BoundingBoxXYZ = Nothing
                            GetElementBoundingBox(m_doc, elem, V3D, tfBoundBox1)
                            ' Both the elevation overlap and the XY overlap must hold; if either
                            ' bounding box is missing, only the elevation overlap is required.
                            If tfBoundBox Is Nothing OrElse tfBoundBox1 Is Nothing OrElse IsBoundingBoxCrossXY(tfBoundBox, tfBoundBox1) Then
                                If catName3 = "集水坑" Then
                                    tfInterCat.colIntersectMTJTF.Add(elem)
                                ElseIf catName3 = "坑槽" Then
                                    tfInterCat.colIntersectDLJCTF.Add(elem)
                                ElseIf catName3 = "筏板凹槽" Then
                                    tfInterCat.colIntersectZDTF.Add(elem)
                                ElseIf catName3 = "集水井" Then
                                    tfInterCat.colIntersectJSJTF.Add(elem)
                                ElseIf catName3 = "独立基础" Then
                                    '只保留ID大的筏板
                                    If elem.Id.IntegerValue >= tfElem.Id.IntegerValue Then
                                        ' For hosts of type 独立基础, a raft is kept only when its ID
                                        ' is at least the slab's ID, so an equal or larger ID
                                        ' passes and a smaller one is dropped.
                                        tfInterCat.colIntersectJCLTF.Add(elem)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub
End Class
