' MTJClass works out quantities for one element (curEle) through the BasicClass workflow. Calc
' first checks the element's class. It then resets every intersection collection, gathers the
' elements that intersect curEle and the floor backfill, and finally runs CalcMTJ. The Get…
' overrides narrow candidate elements by reading their "构件名称" parameter and their host element,
' and they compare element ids so that a pair is kept from only one side. The deduction overrides
' return fresh setting objects with chosen flags turned on.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Architecture


Imports GeometryUtility
Imports GeometryUtility.Revit
Imports BaseDll.GeometryUtility

Imports MainFrame
Imports RevitMEPAPI
Imports PublicClass
Imports BaseDll
Imports CPTCalc.AliasDcClass
Imports CPTCalc.CommonOper
Imports System.Math

Partial Public Class MTJClass
    Inherits BasicClass


    Public Shared MFno As Integer = 807

    ''' <summary>
    ''' 受力模板集1对象集，对应AS1；
    ''' </summary>
    ''' <remarks></remarks>
    Dim colMtj1 As Collection = Nothing

    ''' <summary>
    ''' 受力模板集2对象集，对应AS2；
    ''' </summary>
    ''' <remarks></remarks>
    Dim colMtj2 As Collection = Nothing


    ''' <summary>
    ''' 受力模板集3对象集，线模体积扣减子体；；赋值来源于“受力模板集3族”，高度参数“模体1结构垂直高度”（未传值）
    ''' </summary>
    ''' <remarks></remarks>
    Dim colSubVolMtj As Collection = Nothing

    ''' <summary>
    ''' 地板回填实例对象集
    ''' </summary>
    ''' <remarks></remarks>
    Dim colDBHJD As Collection = Nothing

    ''' <summary>
    ''' There is no summary here; like the other collections this one stays Nothing until
    ''' InitIntersectComponent gives it a new Collection, so any use before Calc would find Nothing.
    ''' </summary>
    Dim colMtjConnect As Collection = Nothing

    ''' <summary>
    ''' 受力模板与楼板边缘高度的值，默认为0
    ''' </summary>
    ''' <remarks></remarks>
    Private Ply As Double


    ''' <summary>
    ''' 需要计算屏蔽工程量的子类名集合
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared NeedSubClassNames() As String = New String() {构件对象.CLASS_MTJ, 构件对象.CLASS_DBHJ, 构件对象.CLASS_JSJ,
                                     构件对象.CLASS_ZM, 构件对象.CLASS_DTJK, 构件对象.CLASS_DC,
                                     构件对象.CLASS_ZPC, 构件对象.CLASS_TXJC, 构件对象.CLASS_KJRJCJSJC,
                                     构件对象.CLASS_JKKW, 构件对象.CLASS_KJSJC, 构件对象.CLASS_KJZM,
                                     构件对象.CLASS_qT, 构件对象.CLASS_TDZM,
                                     构件对象.CLASS_ZJ, 构件对象.CLASS_KJZJ, 构件对象.CLASS_TDZJ,
                                     构件对象.CLASS_KJZ, 构件对象.CLASS_KJKJZ,
                                     构件对象.CLASS_QZ, 构件对象.CLASS_KJQZ, 构件对象.CLASS_TDQZ, 构件对象.CLASS_DGL,
                                     构件对象.CLASS_LL, 构件对象.CLASS_TQ, 构件对象.CLASS_XJB}

    ''' <summary>
    ''' Only forwards to BasicClass; every collection field stays Nothing until Calc runs
    ''' InitIntersectComponent.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Calc()
        ' Work proceeds only when ClassifyError reports no problem for curEle and its class;
        ' otherwise Calc leaves every collection untouched.
        If ClassifyError(curEle, curValue.cptClass) = False Then
            SetPosBoardValue(True)

            '初始化构件信息	
            InitIntersectComponent()

            '计算出所有的扣减元素
            GetAllMTJInterElems(curEle.Document, curEle)

            '获取地板回填
            Call GetFilledRegionHJD(colDBHJD, True)

            ' CalcMTJ must run last, because it relies on the collections filled by the steps
            ' above; moving it earlier would make it see empty collections.
            CalcMTJ()

        End If
    End Sub

    ''' <summary>
    ''' 初始化相交图元集
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub InitIntersectComponent()
        '墙梁板柱
        colMtj = New Collection()
        ' Every Calc makes new collections, so elements gathered for a previous element do not
        ' carry over into this one.
        colMtj1 = New Collection()
        colMtj2 = New Collection()
        colSubVolMtj = New Collection()


        '栋墩
        colDc1 = New Collection()
        colDc2 = New Collection() '坑
        colDBHJD = New Collection() '地板回填
        colJSJ = New Collection() '集水井
        colDLJC = New Collection() '垫层
        colZD = New Collection()

        '筏板
        colJCL = New Collection() '基础梁
        colJKKW = New Collection() '后浇块凹
        colZM1 = New Collection()
        colZM2 = New Collection()

        '砌体墙
        colDG = New Collection() '地沟

        '防水板
        colSlabEdge = New Collection()
        colSlabEdge1 = New Collection()
        colSlabEdge2 = New Collection()

        colTf = New Collection() '填方

        colTXJC = New Collection()
        colMtjConnect = New Collection()
        colPole = New Collection()
        colZJ = New Collection()
        colQZ = New Collection()
        colKJZ = New Collection()
        colGirder = New Collection()
        colLL = New Collection()
        colTQ = New Collection()
        colXJB = New Collection()
    End Sub
    ''' <summary>
    ''' 获取相交填方类型
    ''' </summary>
    ''' <param name="tfElem"></param>
    ''' <param name="tfInterCat"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetIntersectTF(ByVal tfElem As Element, ByRef tfInterCat As TFIntersectCategory)
        ' A Nothing element leaves tfInterCat exactly as passed in; the early Returns below also
        ' leave it untouched when no candidates are found.
        If tfElem Is Nothing Then Return
        Dim colCurTfElem As New Collection
        Dim tfComponentName As String = String.Empty
        Dim tfCompHostElem As Element = Nothing
        Dim hostComponentName As String = String.Empty
        ' In single- or some-component mode, candidates come from a fresh geometric query for
        ' generic-model family instances touching tfElem; otherwise the shared colTf is used.
        If PubModule.IsSingleComponentCalc OrElse PubModule.IsSomeComponentCalc Then
            Dim lstInterTF = Intersect.GetIntersectElementWithoutExpend(PubModule.m_doc, tfElem, GetType(FamilyInstance), BuiltInCategory.OST_GenericModel)
            If lstInterTF Is Nothing OrElse lstInterTF.Count = 0 Then
                Return
            Else
                For Each item In lstInterTF
                    colCurTfElem.Add(item)
                Next
            End If
        ElseIf colTf IsNot Nothing AndAlso colTf.Count > 0 Then
            For Each item As Element In colTf
                colCurTfElem.Add(item)
            Next
        Else
            Return
        End If

        If colCurTfElem.Count = 0 Then Return
        ' The result object is created only when there is at least one candidate, so callers may
        ' pass Nothing and get Nothing back.
        If tfInterCat Is Nothing Then tfInterCat = New TFIntersectCategory
        tfComponentName = String.Empty
        tfCompHostElem = Nothing
        hostComponentName = String.Empty

        For Each item As Element In colCurTfElem
            tfComponentName = RevitLib.RevitDBOClass.GetProperValue(item, PubModule.m_doc, "构件名称")
            ' JKKW elements are always kept. qT elements are kept only when their host is a
            ' CLASS_MTJ element and their id is not below tfElem's id. For example, with tfElem id
            ' 500, an item with id 480 is skipped and one with id 520 is added.
            If tfComponentName = 构件对象.CLASS_JKKW Then
                '后浇块凹
                tfInterCat.colIntersectJKKWTF.Add(item)
            ElseIf tfComponentName = 构件对象.CLASS_qT Then
                '其他
                tfCompHostElem = GetComponentHost(item)
                If tfCompHostElem IsNot Nothing Then
                    hostComponentName = RevitLib.RevitDBOClass.GetProperValue(tfCompHostElem, PubModule.m_doc, "构件名称")
                    If hostComponentName = 构件对象.CLASS_MTJ AndAlso item.Id.IntegerValue >= tfElem.Id.IntegerValue Then
                        tfInterCat.colIntersectMTJTF.Add(item)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 获取相交的栋墩
    ''' </summary>
    ''' <param name="colCurDcElem">当前受力模板交集的所有栋墩集合</param>
    ''' <param name="colInterDc">在colDc2中找出与colCurDcElem的包围盒在平面上相交的栋墩</param>
    ''' <remarks></remarks>
    Public Overrides Sub GetIntersectDc(ByVal colCurDcElem As Collection, ByRef colInterDc As Collection)
        If colCurDcElem Is Nothing Then Return
        Dim tbb As BoundingBoxXYZ = Nothing
        ' tbb is the combined bounding box of the whole colCurDcElem group, computed before the
        ' colDc2 check; it is the plan-area filter used below.
        GetZMArrayBoundingBox(PubModule.m_doc, colCurDcElem, PubModule.V3D, tbb)
        If colDc2.Count = 0 Then Return
        If colInterDc Is Nothing Then colInterDc = New Collection

        Dim dcName As String = String.Empty
        Dim dcCompHostElem As Element = Nothing
        Dim hostComponentName As String = String.Empty

        For Each dcElem As Element In colDc2
            dcName = RevitLib.RevitDBOClass.GetProperValue(dcElem, PubModule.m_doc, "构件名称")
            ' Only KJSJC elements hosted by a CLASS_MTJ element count. Unlike GetIntersectTF, this
            ' compares the host's id (not the element's) with curEle's id, so a host with id 300
            ' passes for curEle 300 and fails for curEle 301.
            If dcName = 构件对象.CLASS_KJSJC Then
                dcCompHostElem = GetComponentHost(dcElem)
                If dcCompHostElem IsNot Nothing Then
                    hostComponentName = RevitLib.RevitDBOClass.GetProperValue(dcCompHostElem, PubModule.m_doc, "构件名称")
                    If hostComponentName = 构件对象.CLASS_MTJ AndAlso dcCompHostElem.Id.IntegerValue >= curEle.Id.IntegerValue Then
                        Dim bdc As BoundingBoxXYZ = Nothing
                        GetElementBoundingBox(PubModule.m_doc, dcElem, PubModule.V3D, bdc)
                        ' The plan-overlap test filters only when both boxes exist; if either box
                        ' is missing, the element is kept anyway.
                        If tbb Is Nothing OrElse bdc Is Nothing OrElse IsBoundingBoxCrossXY(tbb, bdc) Then
                            colInterDc.Add(dcElem)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取相交的柱帽
    ''' </summary>
    ''' <param name="curHost">当前构件</param>
    ''' <param name="colCrossZM">与当前构件相交的柱帽集合</param>
    ''' <param name="colInterZm">标高和平面位置都相交的柱帽</param>
    ''' <remarks></remarks>
    Public Overrides Sub GetIntersectZm(ByVal curHost As Element, ByVal colCrossZM As Collection, ByRef colInterZm As Collection)
        If colCrossZM Is Nothing Then Return
        If colInterZm Is Nothing Then colInterZm = New Collection

        Dim hostBottom As Double = 0
        Dim hostTop As Double = 0
        ' The host's bottom and top elevations give the vertical range that each cap is tested
        ' against.
        ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, curHost, hostBottom, hostTop)

        Dim zmArrBox As BoundingBoxXYZ = Nothing
        ' The overlap test uses the combined box of all crossing caps, not the host's own box.
        GetZMArrayBoundingBox(PubModule.m_doc, colCrossZM, PubModule.V3D, zmArrBox)

        Dim zmName As String = String.Empty
        Dim zmHostElem As Element = Nothing
        Dim hostComponentName As String = String.Empty

        For Each zmElem As Element In colCrossZM
            zmName = RevitLib.RevitDBOClass.GetProperValue(zmElem, PubModule.m_doc, "构件名称")
            If zmName = 构件对象.CLASS_ZM Then
                zmHostElem = GetComponentHost(zmElem)
                If zmHostElem IsNot Nothing Then
                    hostComponentName = RevitLib.RevitDBOClass.GetProperValue(zmHostElem, PubModule.m_doc, "构件名称")
                    If hostComponentName = 构件对象.CLASS_MTJ Then
                        ' Given the enclosing check, this reduces to the id comparison: a host
                        ' with id 300 passes for curHost 300 and fails for curHost 301.
                        If hostComponentName <> 构件对象.CLASS_MTJ OrElse zmHostElem.Id.IntegerValue >= curHost.Id.IntegerValue Then
                            Dim zmBottom As Double = 0
                            Dim zmTop As Double = 0
                            ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, zmElem, zmBottom, zmTop)
                            Dim crossLen As Integer = 0
                            ' Elevations are converted by CInt, which rounds (ties go to the even
                            ' integer), before the vertical overlap test, so differences smaller
                            ' than one unit can vanish.
                            If IsCross(CInt(hostBottom), CInt(hostTop), CInt(zmBottom), CInt(zmTop), crossLen) Then
                                Dim zmBox As BoundingBoxXYZ = Nothing
                                GetElementBoundingBox(PubModule.m_doc, zmElem, PubModule.V3D, zmBox)
                                ' As in GetIntersectDc, a missing box keeps the cap rather than
                                ' rejecting it.
                                If zmArrBox Is Nothing OrElse zmBox Is Nothing OrElse IsBoundingBoxCrossXY(zmArrBox, zmBox) Then
                                    colInterZm.Add(zmElem)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 调整计算项目的顺序
    ''' </summary>
    ''' <param name="countItem">计算项目的集合</param>
    ''' <remarks></remarks>
    Public Overrides Sub OrderCountItem(ByRef countItem As Collection)
        ' Builds a new collection that begins with nine fixed class names in a set order, then
        ' appends the caller's items in their original order. Keys stop duplicates. For example,
        ' {CLASS_ZM, CLASS_DC} becomes the nine fixed names followed by CLASS_ZM, and CLASS_DC is
        ' not added twice. The result always holds the nine fixed names, even when the input
        ' lacked them.
        If countItem Is Nothing OrElse countItem.Count = 0 Then Return
        Dim tmpColl As New Collection
        tmpColl.Add(BaseDll.构件对象.CLASS_DBHJ, BaseDll.构件对象.CLASS_DBHJ)
        tmpColl.Add(BaseDll.构件对象.CLASS_JSJ, BaseDll.构件对象.CLASS_JSJ)
        tmpColl.Add(BaseDll.构件对象.CLASS_DJK, BaseDll.构件对象.CLASS_DJK)
        tmpColl.Add(BaseDll.构件对象.CLASS_DC, BaseDll.构件对象.CLASS_DC)
        tmpColl.Add(BaseDll.构件对象.CLASS_ZPC, BaseDll.构件对象.CLASS_ZPC)
        tmpColl.Add(BaseDll.构件对象.CLASS_KJSJC, BaseDll.构件对象.CLASS_KJSJC)
        tmpColl.Add(BaseDll.构件对象.CLASS_KJRJCJSJC, BaseDll.构件对象.CLASS_KJRJCJSJC)
        tmpColl.Add(BaseDll.构件对象.CLASS_TXJC, BaseDll.构件对象.CLASS_TXJC)
        tmpColl.Add(BaseDll.构件对象.CLASS_DLJC, BaseDll.构件对象.CLASS_DLJC)

        For Each item As String In countItem
            If tmpColl.Contains(item) Then Continue For
            tmpColl.Add(item, item)
        Next
        ' The ByRef argument is replaced, so the caller's original collection object is no longer
        ' referenced.
        countItem = tmpColl
    End Sub

    ''' <summary>
    ''' 设置相交图元集之间的扣减
    ''' </summary>
    ''' <param name="tfDed"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetTFDeduction(ByRef tfDed As TFDeductionSetting)
        ' Any incoming object is discarded; only the two flags set here are on, and the others
        ' keep the defaults of a new TFDeductionSetting.
        tfDed = New TFDeductionSetting
        '墙梁板柱
        tfDed.isJKKW = True


        '栋墩
        tfDed.isMTJ = True

    End Sub

    Public Overrides Sub SetHTTDeduction(ByRef httDed As HTTDeductionSetting)
        ' A new object replaces the caller's, so only the flags switched on below are set and all
        ' others keep their constructor defaults.
        httDed = New HTTDeductionSetting


        httDed.isTF = True

        httDed.isMTJ = True


        '短肢剪力墙、端柱、墙、柱
        httDed.isDLJC = True
        httDed.isJSJ = True
        httDed.isJCL = True


        '砌体墙
        httDed.isTXJC = True
        httDed.isPole = True

        httDed.isDC = True
        httDed.isZM = True
        httDed.isZJ = True
        httDed.isKJZ = True
        httDed.isQZ = True

        '筏板
        httDed.isGirder = True
        httDed.isLL = True

        httDed.isTQ = True
        httDed.isXJB = True
    End Sub

    ''' <summary>
    ''' 获取受力模板与筏板相交的基础类型
    ''' </summary>
    ''' <param name="foundationElem"></param>
    ''' <param name="colCrossDc"></param>
    ''' <param name="ply"></param>
    ''' <remarks></remarks>
    Private Sub GetMTJFoundationDcParam(ByVal foundationElem As Element, ByVal colCrossDc As Collection,
                                        ByRef ply As Integer, ByRef colCurDcElem1 As Collection, ByRef colCurDcElem2 As Collection)
        '存储与基础相交但不在受力模板内的基础
        colCurDcElem1 = New Collection

        '存储与受力模板相交但不在基础内的基础
        colCurDcElem2 = New Collection

        ' The foundation stores its intersecting element ids as one string split on ";" below;
        ' each piece is read as an integer id and looked up in the document.
        Dim dcIds As String = RevitLib.RevitDBOClass.GetProperValue(foundationElem, PubModule.m_doc, "基础相交图元")

        Dim dcIdArr() As String = Nothing
        Dim curdcId As String = String.Empty
        Dim dcElemId As ElementId = Nothing
        Dim dcElem As Element = Nothing

        If dcIds IsNot Nothing AndAlso dcIds.Length > 0 Then
            dcIdArr = dcIds.Split(New Char() {";"c})
            For m As Integer = 0 To dcIdArr.Length - 1
                curdcId = dcIdArr(m)
                dcElemId = New ElementId(CInt(curdcId))
                dcElem = PubModule.m_doc.GetElement(dcElemId)

                ' From that list, only existing elements of class KJSJC go into colCurDcElem1.
                If dcElem IsNot Nothing AndAlso RevitLib.RevitDBOClass.GetPropertyValue(dcElem, "构件名称", PubModule.m_doc) = 构件对象.CLASS_KJSJC Then
                    colCurDcElem1.Add(dcElem)
                End If
            Next
        End If

        If colCrossDc IsNot Nothing AndAlso colCrossDc.Count > 0 Then
            Dim dcHostElem As Element = Nothing
            For Each dcE As Element In colCrossDc
                dcHostElem = GetComponentHost(dcE)

                ' colCurDcElem2 keeps only the crossing elements whose host is curEle itself.
                If dcHostElem IsNot Nothing AndAlso dcHostElem.Id = curEle.Id Then
                    colCurDcElem2.Add(dcE)
                End If
            Next
        End If
        '获取基础依附板厚
        If colCurDcElem1.Count > 0 Then
            ' The thickness is read from the first element of colCurDcElem1 (Collection is
            ' 1-based); colCurDcElem2 is used only when the first list is empty. If neither has a
            ' matching parameter, ply keeps the value passed in.
            For Each item2 As Parameter In colCurDcElem1(1).Parameters
                If CType(item2.Definition, InternalDefinition).BuiltInParameter = CType(-1001900, BuiltInParameter) Then
                    ' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres,
                    ' then CInt rounds. For example, 0.5 ft becomes 152.4, which rounds to 152.
                    ply = CInt(item2.AsDouble * 304.8)
                    Return
                End If
            Next
        ElseIf colCurDcElem2.Count > 0 Then
            For Each item2 As Parameter In colCurDcElem2(1).Parameters
                If CType(item2.Definition, InternalDefinition).BuiltInParameter = CType(-1001900, BuiltInParameter) Then
                    ply = CInt(item2.AsDouble * 304.8)
                    Return
                End If
            Next
        End If

    End Sub


End Class
