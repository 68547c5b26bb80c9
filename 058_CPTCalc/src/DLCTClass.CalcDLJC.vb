' Works out the quantity results for the current element, curEle, under every rule item of the
' current rule type. It first gathers the element's related caps, column-formwork elements and
' upturn element, builds their solids and face lists, and filters intersecting elements from the
' category collections. It then walks the ordered rule items, filling one CalcResult per item into
' two parallel result collections, QD and DE. The loop keeps running totals: the upturn and fill
' volumes and areas computed by earlier items are read by later ones, so the item order set before
' the loop matters. The collections are consolidated at the end only when isQDDERule is set.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI

Imports CptLib
Imports CptLib.PlaneFace

Partial Public Class DLCTClass
    Inherits BasicClass

#Region "地连墙计算"
#Region "基础计算"
    ''' <summary>
    ''' Reads member state (curEle, m_doc, m_app, CurGraphy, Height, IsUserDefineRule, isQDDERule,
    ''' curValue) and writes only into local result collections plus IsVarySlopTF. Every value later
    ''' cases depend on is prepared before the item loop. Inside the loop, only the accumulator
    ''' variables carry data from one item to the next.
    ''' </summary>
    Private Sub CalcDLJC()
        '获取穿入基础承台厚度、钢筋混凝土承台厚度
        Dim CTDepth As Integer = 0
        ' Dc_Col is a 1-based VB Collection, so Dc_Col(1) below is its first cap. The "exactly one
        ' cap" tests further down pick that cap rather than curEle as the geometry source.
        Dim Dc_Col As Microsoft.VisualBasic.Collection = Nothing
        ' Collects the cap depth and the list of caps linked to curEle; both are consumed by the
        ' cap solid construction and by the cap height, volume and outer-area items.
        Call GetFoundationDcParam(curEle, CTDepth, Dc_Col)

        '获取天沟，防水翻边参数
        Dim ZM_Col As Microsoft.VisualBasic.Collection = Nothing
        ' FoundationThickness doubles as a gate later. When it is still 0, the formwork-area and
        ' column-formwork items emit only the check content for curEle and skip their calculation.
        Dim FoundationThickness As Integer = 0
        ' FoundationArea is handed unchanged to CalcDljcZmArea and CalcDljcZmVol; it stays 0 when
        ' GetFoundationZMParam sets nothing.
        Dim FoundationArea As Double = 0
        ' The fourth argument is passed as Nothing, so only thickness, area and the ZM_Col element
        ' list come back from this call.
        Call GetFoundationZMParam(curEle, FoundationThickness, FoundationArea, Nothing, ZM_Col)

        '获取基础钢筋混凝土承台
        Dim Dc_ForTJ_Col As Microsoft.VisualBasic.Collection = Nothing
        ' DCArea remains 0 and Dc_ForTJ_Col remains Nothing whenever there are no caps. The cap
        ' calculations only run after their own non-empty check, so these defaults never reach
        ' them.
        Dim DCArea As Double = 0
        ' Both the intersecting-cap list used for deductions and the total cap area are derived
        ' only when at least one cap exists.
        If Not Dc_Col Is Nothing AndAlso Dc_Col.Count > 0 Then
            ' Fills Dc_ForTJ_Col with the caps that intersect others; it is later passed to
            ' CalcDljcDCVol and CalcDljcDCArea.
            GetIntersectDc(Dc_Col, Dc_ForTJ_Col)
            ' The summed cap area feeds the cap volume calculation and GetDCModuleFace.
            DCArea = GetDcArea(Dc_Col)
        End If

        '扣减是否考虑与梁柱重叠部分体积
        Dim DeductVolumnFlag As Boolean = False
        ' The overload taking an element decides whether volume and area calculations deduct
        ' overlap with beams and columns. The flag is passed into CalcDljcVol, CalcDLCJArea,
        ' CalcdljcSideAndBottomArea and CalcDljcQZJSJ.
        DeductVolumnFlag = IsStander(curEle)

        '获取防水翻边参数
        Dim TFThickness As Single = 0
        Dim TFBottomHeight As Integer = 0
        ' TF stays Nothing when curEle has no upturn element. Every upturn and fill item tests it
        ' before doing any work.
        Dim TF As Autodesk.Revit.DB.Element = Nothing
        ' Looks up the upturn element attached to curEle together with its thickness and bottom
        ' height.
        Call GetFoundationTfParam(curEle, TFThickness, TFBottomHeight, TF)

        'TFHeight:防水翻边高度
        Dim TFHeight As Integer = 0
        ' Without an upturn element TFHeight stays 0 and IsVarySlopTF is not assigned here, so it
        ' keeps whatever value the member held before this call.
        If Not TF Is Nothing Then
            ' Measures the upturn element's height into TFHeight. This value drives the upturn
            ' solid below and the remark text added by GetWTFHW.
            ElevationLib.MemoryProperDataClass.GetComponentHeight(m_doc, TF, TFHeight)
            ' Records whether the upturn is laid out from the upper surface; the value lives in a
            ' member, so other methods of the class can read it.
            IsVarySlopTF = IsArrangeFromUpperSurface(TF) '是否为变坡防水翻边
        End If

        '获取防水翻边相交部分
        Dim TFIntersectType As TFIntersectCategory = Nothing
        ' Called even when TF is Nothing. TFIntersectType is then whatever GetIntersectTF leaves,
        ' and it is passed to every upturn and fill calculation.
        GetIntersectTF(TF, TFIntersectType)

        '地连墙与室内填土翻起部分相交部分三维模型
        Dim QDTFHttSolid As Solid = Nothing
        ' With exactly one cap, the upturn-fill intersection solid is built from that cap. With no
        ' caps or several caps it is built from curEle itself. The same one-cap rule chooses the
        ' bottom face in the upturn-area items.
        If Not Dc_Col Is Nothing AndAlso Dc_Col.Count = 1 Then
            ' A Nothing result here is meaningful. The upturn-area and fill-area items then fall
            ' back from CalcQDTFVol/CalcQDHTTVol to the CalcDETFVol/CalcDEHTTVol variants.
            QDTFHttSolid = CreateQDhttTFSolid(m_doc, m_app, Dc_Col(1), TFHeight)
        Else
            QDTFHttSolid = CreateQDhttTFSolid(m_doc, m_app, curEle, TFHeight)
        End If

        '三维模型初始化
        '跟随墙的标高和
        Dim DETFSolid As Solid = CreateTFSolid(m_doc, m_app, TF)

        '防水翻边三维模型
        Dim QDHttTFSolid(), DEHttTFSolid() As Solid
        '室内填土模型
        Dim QDHttTianTuSolid(), DEHttTianTuSolid() As Solid

        '获取扣减规则信息
        Dim TFDEduction As TFDeductionSetting = Nothing
        ' Loads the upturn deduction settings once; the same object is shared by every CalcDETFVol
        ' and CalcDEHTTVol call in the loop.
        Call SetTFDeduction(TFDEduction)

        '防水翻边与室内填土翻起部分相交,获取相交信息列表
        Dim QDHttTFModelAndNullArr As New Microsoft.VisualBasic.Collection, DEHttTFModelAndNullArr As New Microsoft.VisualBasic.Collection
        '室内填土模型列表
        Dim QDHttTTModelArr As New Microsoft.VisualBasic.Collection, DEHttTTModelArr As New Microsoft.VisualBasic.Collection
        '是否标准构件
        Dim isStanderDETF As Boolean = False '跟随墙
        ' DETFHeight starts at 0 and is filled by the IsStander overload below; it is then passed
        ' to every CalcDETFVol call.
        Dim DETFHeight As Double = 0 '跟随墙

        ' The overload taking a solid reports whether the upturn solid is standard and also
        ' supplies its height through DETFHeight.
        isStanderDETF = IsStander(DETFSolid, DETFHeight)

        '获取模板内表面积
        Dim DLJC_Module_GraphyList As New Autodesk.Revit.DB.FaceArray
        ' The internal face list is used only by the side-and-bottom area item. The outer
        ' GraphyList feeds the ground-area item.
        Dim DLJC_Module_InternalGraphyList As New Autodesk.Revit.DB.FaceArray
        ' Fills the two FaceArrays passed in and returns a third list of end faces. That returned
        ' list is the one the intersection stages, the generic area items and the anchor count
        ' item work on.
        Dim DLJC_Module_EndPoleFaceList As Autodesk.Revit.DB.FaceArray = GetDLJCModuleFaces(curEle, DLJC_Module_GraphyList, DLJC_Module_InternalGraphyList)

        '相交构件集合
        Dim ZJIntersectList As Microsoft.VisualBasic.Collection = Nothing
        ' All intersection lists stay Nothing when IsUserDefineRule is True, because every
        ' filtering stage below is skipped in that case.
        Dim MtjIntersectList As Microsoft.VisualBasic.Collection = Nothing
        Dim DLIntersectList As Microsoft.VisualBasic.Collection = Nothing
        Dim JSJIntersectList As Microsoft.VisualBasic.Collection = Nothing
        Dim JCLIntersecTList As Microsoft.VisualBasic.Collection = Nothing
        Dim TXJCIntersecTList As Microsoft.VisualBasic.Collection = Nothing
        Dim DcIntersectList As Microsoft.VisualBasic.Collection = Nothing
        Dim ZMIntersecTList As Microsoft.VisualBasic.Collection = Nothing

        '获取地连墙实体
        Dim DLJCSolid As Autodesk.Revit.DB.Solid = GetDLJCSolid(curEle)
        '相交获取地连墙其他信息
        If Not IsUserDefineRule Then
            '柱基
            ZJIntersectList = FilterIntersectElement(curEle, colZJ, True)
            '墙梯柱
            MtjIntersectList = FilterIntersectElement(curEle, colMtj, True)
            '地连墙
            DLIntersectList = FilterIntersectElement(curEle, colDLJC, True)
            '集水井
            JSJIntersectList = FilterIntersectElement(curEle, colJSJ, True)
            '集油槽
            JCLIntersecTList = FilterIntersectElement(curEle, colJCL, True)
            '天沟集水坑
            TXJCIntersecTList = FilterIntersectElement(curEle, colTXJC, True)
            '混凝土承台
            DcIntersectList = FilterIntersectElement(curEle, colDc2, True)
            '主构件继续相交
            MyBase.GetIntersectModuleNotTangent(DLJCSolid, DLJC_Module_EndPoleFaceList, ZJIntersectList, MtjIntersectList,
                                         DLIntersectList, JSJIntersectList, JCLIntersecTList,
                                        TXJCIntersecTList, DcIntersectList, Nothing)
        End If


        '计算地连墙与承台相交部分
        Dim QDDCSolid As Solid = Nothing, DEDCSolid As Solid = Nothing
        ' DC_Module_GraphyList and DCJC_Module keep these defaults when there are no caps. The
        ' only item that reads them, the cap outer-area item, exits early in that case.
        Dim DC_Module_GraphyList As Autodesk.Revit.DB.FaceArray = Nothing
        Dim DCJC_Module As Double = 0
        ' Builds the cap solids only when caps exist; otherwise QDDCSolid and DEDCSolid stay
        ' Nothing.
        If Not Dc_Col Is Nothing AndAlso Dc_Col.Count > 0 Then
            ' Unions every cap, starting from the first, into one solid; this is the solid used
            ' for cap volume in both QD and DE calculations.
            QDDCSolid = Intersect.GetUnionSolid(Dc_Col(1), Dc_Col)
            ' Only a single cap gets a rebuilt DE solid using CTDepth. With several caps the union
            ' solid stands for both sides.
            If Dc_Col.Count = 1 Then
                ' The rebuilt solid reflects the cap depth read at the start; a Nothing return is
                ' handled just below.
                DEDCSolid = CreateDCSolid(m_doc, m_app, Dc_Col(1), CTDepth)

                ' If the rebuild fails, the union solid and its own module faces are used instead,
                ' so DEDCSolid is never left Nothing while caps exist.
                If DEDCSolid Is Nothing Then
                    DEDCSolid = QDDCSolid
                    DC_Module_GraphyList = GetNeedCalcModuleFace(QDDCSolid)
                Else
                    ' With a rebuilt solid the module faces come from the cap, that solid and the
                    ' summed cap area. DCJC_Module is handed along and later passed to
                    ' CalcDljcDCArea.
                    DC_Module_GraphyList = GetDCModuleFace(Dc_Col(1), DEDCSolid, DCArea, DCJC_Module)
                End If
            Else
                ' Several caps: the DE side reuses the union solid, and its faces are taken
                ' directly from it.
                DEDCSolid = QDDCSolid
                DC_Module_GraphyList = GetNeedCalcModuleFace(QDDCSolid)

            End If
        End If


        '扣减柱子
        Dim JCH_Col As Microsoft.VisualBasic.Collection = Nothing
        ' JCH_Col collects the column-formwork elements from colZM2 that intersect curEle; it is
        ' consumed only by CalcDljcZmVol in the column-formwork item.
        GetIntersectZm(curEle, colZM2, JCH_Col)

        '获取地连墙与柱模笔刷端头模板图形
        Dim DLJC_ZMBrushList As Autodesk.Revit.DB.FaceArray = Nothing
        ' DLJC_JCHSolid stays Nothing without formwork elements, and the column-formwork item then
        ' passes Nothing on to its calculations.
        Dim DLJC_JCHSolid As Solid = Nothing
        ' The brush faces, the union solid and the second intersection stage all need at least one
        ' formwork element.
        If Not ZM_Col Is Nothing AndAlso ZM_Col.Count > 0 Then
            ' These brush faces replace the end faces as the list refined by the second
            ' GetIntersectModuleNotTangent call.
            DLJC_ZMBrushList = GetDLJCZMBrushFaces(curEle)

            ' Unions all formwork elements, starting from the first, into the solid used for
            ' column-formwork volume.
            DLJC_JCHSolid = Intersect.GetUnionSolid(ZM_Col(1), ZM_Col)

            ' The second stage reassigns every intersection list, now filtering against ZM_Col
            ' instead of curEle, and adds ZMIntersecTList. Only these newer lists reach this
            ' GetIntersectModuleNotTangent call.
            If Not IsUserDefineRule Then
                '柱基
                ZJIntersectList = FilterZMIntersectElement(ZM_Col, colZJ)
                '墙梯柱
                MtjIntersectList = FilterZMIntersectElement(ZM_Col, colMtj)
                '地连墙
                DLIntersectList = FilterZMIntersectElement(ZM_Col, colDLJC)
                '集水井
                JSJIntersectList = FilterZMIntersectElement(ZM_Col, colJSJ)
                '集油槽
                JCLIntersecTList = FilterZMIntersectElement(ZM_Col, colJCL)
                '天沟集水坑
                TXJCIntersecTList = FilterZMIntersectElement(ZM_Col, colTXJC)
                '混凝土承台
                DcIntersectList = FilterZMIntersectElement(ZM_Col, colDc2)
                '构造柱
                ZMIntersecTList = FilterZMIntersectElement(ZM_Col, colZM2)

                '主构件继续相交
                GetIntersectModuleNotTangent(DLJCSolid, DLJC_ZMBrushList, ZJIntersectList, MtjIntersectList,
                                             DLIntersectList, JSJIntersectList,
                                              JCLIntersecTList, TXJCIntersecTList, DcIntersectList, ZMIntersecTList)
            End If
        End If

        '地连墙与防水翻边相交，获取相交信息列表
        Dim HTTDeduction As HTTDeductionSetting = Nothing
        ' Loads the fill deduction settings once before the third filtering stage.
        Call SetHTTDeduction(HTTDeduction)

        '相交获取地连墙其他信息
        If Not IsUserDefineRule Then
            '柱基
            ZJIntersectList = FilterHTTIntersectElement(curEle, TF, colZJ)
            '墙梯柱
            MtjIntersectList = FilterHTTIntersectElement(curEle, TF, colMtj)
            '地连墙
            DLIntersectList = FilterHTTIntersectElement(curEle, TF, colDLJC)
            '地坪
            Dim DP_Col As Microsoft.VisualBasic.Collection = FilterHTTIntersectElement(curEle, TF, colPole)
            '集水井
            JSJIntersectList = FilterHTTIntersectElement(curEle, TF, colJSJ)
            '集油槽
            JCLIntersecTList = FilterHTTIntersectElement(curEle, TF, colJCL)
            '天沟集水坑
            TXJCIntersecTList = FilterHTTIntersectElement(curEle, TF, colTXJC)
            '混凝土承台
            DcIntersectList = FilterHTTIntersectElement(curEle, TF, colDc2)
            '构造柱
            ZMIntersecTList = FilterHTTIntersectElement(curEle, TF, colZM2)
        End If

        '获取添减项目
        Dim TQDType As Integer = -1
        Dim TQDMode As Integer = -1
        Dim TQDJoinType As String = String.Empty
        Dim TQDOption As String = ""
        ' Reads curEle's add/deduct type, mode, join type and option for the category key returned
        ' by the lookup call.
        GetTQD(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8676), TQDType, TQDMode, TQDJoinType, TQDOption)
        ' The join type string is reduced to a Boolean once here, so the later characteristic and
        ' remark calls take only the flag.
        Dim TQDIsMs As Boolean = IsMs(TQDJoinType)

        '获取当前计算规则类型
        Dim ItemList As Microsoft.VisualBasic.Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        ' The loop depends on the order set here. Upturn volume and area must come before the fill
        ' items, because the fill items read QDCurVolDcDetTF, QDCurVolTFArea and their DE
        ' counterparts. An item met before its source would see 0.
        OrderCountItem(ItemList)
        '初始化计算结果
        Dim QDResult As New Microsoft.VisualBasic.Collection
        ' Both result collections are keyed by item name. Collection.Add throws on a duplicate
        ' key, so each item may reach only one Add per collection, which every case keeps.
        Dim DEResult As New Microsoft.VisualBasic.Collection
        '当前累计规则值
        Dim QDCurVolZJ As Double = 0, QDCurVolZmArea As Double = 0, QDCurVolDc As Double = 0,
            QDCurVolDcDetTF As Double = 0, QDCurVolTFArea As Double = 0
        ' The HasData flags travel with the upturn and fill geometry. They are filled by the
        ' upturn calculations and read again by the fill calculations.
        Dim TFModelAndNullHasData As Boolean = False, TT_ModelHasData As Boolean = False
        ' The QD and DE running totals are kept apart. Under a shared rule the DE values are
        ' copied from QD right after each calculation, so later items see matching numbers.
        Dim QDCurVolJCHTT As Double = 0, QDCurVolHttArea As Double = 0,
            DECurVolDcDetTF As Double = 0, DECurVolTFArea As Double = 0
        Dim DETFModelAndNullHasData As Boolean = False, DETT_ModelHasData As Boolean = False
        Dim DECurVolJCHTT As Double = 0, DECurVolHttArea As Double = 0
        '当前点的计算规则名称
        Dim RuleName As String = ElevationLib.MemoryProperDataClass.CurType '墙型
        Dim ItemName As String = String.Empty
        '获取当前已经勾选的扣减名称
        Dim AppliedCountList As Microsoft.VisualBasic.Collection = GetAppliedCountItem()
        ' One characteristic string is built up from the element's own characteristics, its
        ' add/deduct description, its material and its annotation. It is then copied into every
        ' item's results.
        Dim Characteristics As String = ""
        ' Material is read from the element's type, not the instance, and added under the same
        ' property key it was read with.
        Dim Material As String
        '添加地连墙的特性累加
        Call AddCharacteristic(curEle, Characteristics)
        '添加地连墙的添加项目描述累加
        Call AddTQDCharacteristic(TQDType, TQDMode, TQDIsMs, TQDOption, Characteristics)
        '获取当前地连墙的材质
        Material = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), m_doc)
        '添加材质的特性累加
        Call AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), Material, Characteristics)
        ' The annotation is appended last, after the material; the finished string is what each
        ' CalcResult receives in the loop.
        Call AddAnnotation(curEle, Characteristics)
        '遍历规则 输出准备数据
        For Each item As String In ItemList
            ' QDResultArr is a fresh empty collection each pass, handed only to
            ' GetDedectionsCheckContent.
            Dim QDResultArr As New Microsoft.VisualBasic.Collection
            ' The remark is produced by a separate GetRemark call for each of the two results, so
            ' appending to one remark later does not touch the other string.
            Dim QDCalcResult As New CptLib.CalcResult() With {.characteristic = Characteristics, .remark = GetRemark(curEle, curValue.cptClass, item)}
            Dim DECalcResult As New CptLib.CalcResult() With {.characteristic = Characteristics, .remark = GetRemark(curEle, curValue.cptClass, item)}
            ' Items are matched against names returned by the lookup call. A name that matches no
            ' case reaches Case Else and adds nothing to either collection.
            Select Case item
                ' Cushion case: the add/deduct remark is written into both results before any
                ' calculation, so it is present whichever branch follows.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8482) '基础垫层
                    '添加特征的基础垫层信息
                    Call AddTQDRemark(TQDType, TQDMode, TQDIsMs, TQDOption, QDCalcResult, DECalcResult)
                    ' Common pattern from here on. When GetUserDefineRule returns True, one
                    ' calculation with the QD rules fills QDCalcResult, and that same object is
                    ' added to both collections. When it returns False, the QD and DE rule lists
                    ' are calculated into separate results.
                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' The wall volume is calculated against the solid, using the
                            ' overlap-deduction flag and the QD rules.
                            CalcDljcVol(DLJCSolid, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            ' Separate rule sets: the same solid and flag are used, but each rule
                            ' list writes into its own result object.
                            CalcDljcVol(DLJCSolid, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            CalcDljcVol(DLJCSolid, DeductVolumnFlag, DERuleList, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        ' QDCurVolZJ is clamped at zero before the check-content path; no value is
                        ' assigned to it elsewhere in this method.
                        If QDCurVolZJ < 0 Then
                            QDCurVolZJ = 0
                        End If
                        ' Without QD/DE rules, GetDedectionsCheckContent fills QDCalcResult from
                        ' curEle for the current rule type and item. That one result is stored on
                        ' both sides.
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If

                ' Bottom-shape area case: it follows the cushion pattern and reuses CalcDljcVol,
                ' but without the add/deduct remark.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8688) '底部图形面积
                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            CalcDljcVol(DLJCSolid, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            CalcDljcVol(DLJCSolid, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            CalcDljcVol(DLJCSolid, DeductVolumnFlag, DERuleList, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        If QDCurVolZJ < 0 Then
                            QDCurVolZJ = 0
                        End If
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If

                ' Only items ticked in AppliedCountList produce output here; unticked items are
                ' skipped without any entry in either collection.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8704)
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For
                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' The area is calculated on the wall solid against the end faces,
                            ' which the intersection stages may have adjusted.
                            CalcDLCJArea(DLJCSolid, DLJC_Module_EndPoleFaceList, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            CalcDLCJArea(DLJCSolid, DLJC_Module_EndPoleFaceList, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            CalcDLCJArea(DLJCSolid, DLJC_Module_EndPoleFaceList, DeductVolumnFlag, DERuleList, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        ' The check-content path receives the end-face list instead of curEle, so
                        ' it works on faces rather than on the element.
                        Call GetDedectionsCheckContent(DLJC_Module_EndPoleFaceList, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If
                ' Cap height case: without caps the element-level check content is stored on both
                ' sides and the rest of the case is skipped.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8506) '承台高度
                    '开始符合计算规则
                    If Dc_Col Is Nothing OrElse Dc_Col.Count = 0 Then
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If
                    '获取添减项目
                    Dim DcTQDType As Integer = -1
                    Dim DcTQDMode As Integer = -1
                    Dim DcTQDIsMs As Boolean = False
                    Dim DcTQDOption As String = ""
                    Dim DcTQDJoinType As String
                    If Not Dc_Col Is Nothing AndAlso Dc_Col.Count > 0 Then
                        DcTQDJoinType = String.Empty
                        ' Reads the add/deduct settings from the first cap only, even when several
                        ' caps exist.
                        GetTQD(Dc_Col(1), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7424), DcTQDType, DcTQDMode, DcTQDJoinType, DcTQDOption)
                        DcTQDIsMs = IsMs(DcTQDJoinType)
                    End If
                    '添加特征的承台信息
                    Call AddTQDRemark(DcTQDType, DcTQDMode, DcTQDIsMs, DcTQDOption, QDCalcResult, DECalcResult)

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' Cap volume uses the union solid, the summed area, CTDepth and the
                            ' intersecting-cap list, so multiple caps are measured as one body.
                            CalcDljcDCVol(Dc_Col, QDDCSolid, DCArea, CTDepth, QDRuleList, Dc_ForTJ_Col, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            CalcDljcDCVol(Dc_Col, QDDCSolid, DCArea, CTDepth, QDRuleList, Dc_ForTJ_Col, QDCalcResult, item)
                            CalcDljcDCVol(Dc_Col, QDDCSolid, DCArea, CTDepth, DERuleList, Dc_ForTJ_Col, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        ' QDCurVolDc is clamped before the check content; the check content itself
                        ' is taken from the union cap solid.
                        If QDCurVolDc < 0 Then
                            QDCurVolDc = 0
                        End If
                        Call GetDedectionsCheckContent(QDDCSolid, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If

                ' Second cap case: same flow as the cap height case, but without the cap
                ' add/deduct remark.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8716)
                    '开始符合计算规则
                    If Dc_Col Is Nothing OrElse Dc_Col.Count = 0 Then
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            CalcDljcDCVol(Dc_Col, QDDCSolid, DCArea, CTDepth, QDRuleList, Dc_ForTJ_Col, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            CalcDljcDCVol(Dc_Col, QDDCSolid, DCArea, CTDepth, QDRuleList, Dc_ForTJ_Col, QDCalcResult, item)
                            CalcDljcDCVol(Dc_Col, QDDCSolid, DCArea, CTDepth, DERuleList, Dc_ForTJ_Col, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        If QDCurVolDc < 0 Then
                            QDCurVolDc = 0
                        End If
                        Call GetDedectionsCheckContent(QDDCSolid, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If

                ' Cap outer area: since Dc_Col is non-empty past the guard, DEDCSolid and
                ' DC_Module_GraphyList were both assigned in the cap stage above.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8736) '承台外侧面积
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For
                    '开始符合计算规则
                    If Dc_Col Is Nothing OrElse Dc_Col.Count = 0 Then
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' Outer area uses the DE cap solid, which is the rebuilt solid for a
                            ' single cap and otherwise the union. It also takes the module faces
                            ' and DCJC_Module from that stage.
                            CalcDljcDCArea(Dc_Col, DEDCSolid, DC_Module_GraphyList, DCJC_Module, CTDepth, QDRuleList, Dc_ForTJ_Col, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            CalcDljcDCArea(Dc_Col, DEDCSolid, DC_Module_GraphyList, DCJC_Module, CTDepth, QDRuleList, Dc_ForTJ_Col, QDCalcResult, item)
                            CalcDljcDCArea(Dc_Col, DEDCSolid, DC_Module_GraphyList, DCJC_Module, CTDepth, DERuleList, Dc_ForTJ_Col, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        ' The check-content path works on the cap module faces rather than on the
                        ' cap solid.
                        Call GetDedectionsCheckContent(DC_Module_GraphyList, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If
                ' Formwork area case: requires a ticked item and a non-zero FoundationThickness;
                ' otherwise only the element check content is stored.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7958) '支模面积
                    '开始符合计算规则
                    If Not AppliedCountList.Contains(item) Then Continue For
                    If FoundationThickness = 0 Then
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If
                    ' CTSideLen is the perimeter of the current plan shape, or 0 when there is
                    ' none; it is passed straight into CalcDljcZmArea.
                    Dim CTSideLen As Double = 0
                    If CurGraphy IsNot Nothing Then
                        CTSideLen = CurGraphy.CalcLen
                    End If
                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' Formwork area combines the wall solid, the end faces, the side
                            ' length and FoundationArea under the chosen rules.
                            CalcDljcZmArea(DLJCSolid, DLJC_Module_EndPoleFaceList, CTSideLen, FoundationArea, QDRuleList, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            CalcDljcZmArea(DLJCSolid, DLJC_Module_EndPoleFaceList, CTSideLen, FoundationArea, QDRuleList, QDCalcResult, item)
                            CalcDljcZmArea(DLJCSolid, DLJC_Module_EndPoleFaceList, CTSideLen, FoundationArea, DERuleList, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        Call GetDedectionsCheckContent(DLJC_Module_EndPoleFaceList, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If
                ' Column-formwork case: unlike its neighbours it is not gated by AppliedCountList,
                ' only by a non-zero FoundationThickness.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8494) '柱模面积
                    '开始符合计算规则
                    If FoundationThickness = 0 Then
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If
                    ' DLSideLen sums the lengths of formwork elements placed along a curve and
                    ' ignores point-located ones.
                    Dim DLSideLen As Double = 0
                    If Not ZM_Col Is Nothing AndAlso ZM_Col.Count > 0 Then
                        ' Each element in ZM_Col is cast to Element during iteration, so the
                        ' collection must hold only Revit elements.
                        For Each DLEle As Autodesk.Revit.DB.Element In ZM_Col
                            If TypeOf DLEle.Location Is Autodesk.Revit.DB.LocationCurve Then
                                ' Revit curve lengths are in feet; multiplying by 0.3048 converts
                                ' to metres. Example: curves of 10 ft and 5 ft give 15 × 0.3048 =
                                ' 4.572.
                                DLSideLen += CType(DLEle.Location, Autodesk.Revit.DB.LocationCurve).Curve.Length * 0.3048
                            End If
                        Next
                    End If

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' Only the QD return value is kept in QDCurVolZmArea; the DE
                            ' calculation in the other branch writes only into its result object.
                            QDCurVolZmArea = CalcDljcZmVol(ZM_Col, DLJC_JCHSolid, FoundationArea, FoundationThickness, QDRuleList, JCH_Col, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            QDCurVolZmArea = CalcDljcZmVol(ZM_Col, DLJC_JCHSolid, FoundationArea, FoundationThickness, QDRuleList, JCH_Col, QDCalcResult, item)
                            CalcDljcZmVol(ZM_Col, DLJC_JCHSolid, FoundationArea, FoundationThickness, DERuleList, JCH_Col, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        ' The clamp runs only on the check-content path, and the check content is
                        ' taken from the union formwork solid, which may be Nothing.
                        If QDCurVolZmArea < 0 Then
                            QDCurVolZmArea = 0
                        End If
                        Call GetDedectionsCheckContent(DLJC_JCHSolid, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If
                ' Two item names share this side-area case and both use CalcDLCJArea on the end
                ' faces.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8752), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8766) '侧面积
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For
                    '开始符合计算规则
                    Dim DLJCSidePerimeter As Double = 0
                    ' The perimeter is read here but is not passed into any of this case's
                    ' calculations.
                    If CurGraphy IsNot Nothing Then
                        DLJCSidePerimeter = CurGraphy.CalcLen()
                    End If

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            CalcDLCJArea(DLJCSolid, DLJC_Module_EndPoleFaceList, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            CalcDLCJArea(DLJCSolid, DLJC_Module_EndPoleFaceList, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            CalcDLCJArea(DLJCSolid, DLJC_Module_EndPoleFaceList, DeductVolumnFlag, DERuleList, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        Call GetDedectionsCheckContent(DLJC_Module_EndPoleFaceList, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If
                ' Side-and-bottom area uses the internal face list from GetDLJCModuleFaces rather
                ' than the end faces.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8782) '侧面积算量面积
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For
                    '开始符合计算规则
                    Dim DLJCSidePerimeter As Double = 0, DLJCSideArea As Double = 0
                    ' Perimeter and area of the plan shape are both read, and both stay 0 when
                    ' CurGraphy is Nothing.
                    If CurGraphy IsNot Nothing Then
                        DLJCSidePerimeter = CurGraphy.CalcLen()
                        DLJCSideArea = CurGraphy.CalcArea()
                    End If

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' The calculation runs on the wall solid and the internal faces with
                            ' the overlap-deduction flag.
                            CalcdljcSideAndBottomArea(DLJCSolid, DLJC_Module_InternalGraphyList, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            CalcdljcSideAndBottomArea(DLJCSolid, DLJC_Module_InternalGraphyList, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            CalcdljcSideAndBottomArea(DLJCSolid, DLJC_Module_InternalGraphyList, DeductVolumnFlag, DERuleList, DECalcResult, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        Call GetDedectionsCheckContent(DLJC_Module_InternalGraphyList, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If

                ' Stepped calculation: it stores a collection of results under the item key
                ' instead of a single CalcResult.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8796) '分阶计算
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For
                    ' These collections hold one result for each step key; they are added as whole
                    ' collections under the item name.
                    Dim QDFJJSResultList As New Microsoft.VisualBasic.Collection
                    Dim DEFJJSResultList As New Microsoft.VisualBasic.Collection
                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取预制项目的添加值
                        Dim ZOnlyValueList As Microsoft.VisualBasic.Collection = Nothing
                        Dim ZAddValueList As Microsoft.VisualBasic.Collection = Nothing
                        '地连墙的分阶体积计算
                        '累加单独体积,获取单独设置的分阶计算
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, item, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8922), ZOnlyValueList, ZAddValueList)
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' QDHasCalc caches results by z value. Example: a list of 0.5, "A",
                            ' 0.5, "B" computes once for 0.5, stores it under "A", then copies the
                            ' cached result under "B".
                            Dim QDHasCalc As Microsoft.VisualBasic.Collection
                            QDHasCalc = New Microsoft.VisualBasic.Collection
                            If ZOnlyValueList.Count > 0 Then
                                Dim z As Double
                                ' Step 2 walks the pairs, so i is the z entry and i + 1 its output
                                ' key. An odd Count would make the final i + 1 fall outside the
                                ' collection.
                                For i As Integer = 1 To CInt(ZOnlyValueList.Count) Step 2
                                    '已经计算
                                    If QDHasCalc.Contains(ZOnlyValueList.Item(i)) Then
                                        ' On a cache hit the working result is replaced with a
                                        ' Copy of the cached entry, and another Copy is stored.
                                        ' Each collection therefore holds its own object rather
                                        ' than the working one.
                                        DECalcResult = CType(QDHasCalc.Item(ZOnlyValueList.Item(i)), CptLib.CalcResult).Copy
                                        '累加特征
                                        QDFJJSResultList.Add(DECalcResult.Copy, ZOnlyValueList.Item(i + 1))
                                        '未计算
                                    Else
                                        ' CDbl requires each z entry to parse as a number; the
                                        ' step calculation is then run with the QD rules into the
                                        ' working result.
                                        z = CDbl(ZOnlyValueList.Item(i))
                                        Call CalcDljcFSXS(z, QDRuleList, DECalcResult)
                                        '累加特征
                                        QDFJJSResultList.Add(DECalcResult.Copy, ZOnlyValueList.Item(i + 1))
                                        '添加已计算记录
                                        QDHasCalc.Add(DECalcResult.Copy, ZOnlyValueList.Item(i))
                                    End If
                                Next
                            End If

                            ' In this shared-rule branch the same QDHasCalc cache serves the
                            ' second list. A z already calculated for the first list is reused
                            ' here instead of being recalculated with the DE rules.
                            If ZAddValueList.Count > 0 Then
                                Dim z As Double
                                For i As Integer = 1 To CInt(ZAddValueList.Count) Step 2
                                    '已经计算
                                    If QDHasCalc.Contains(ZAddValueList.Item(i)) Then
                                        QDCalcResult = CType(QDHasCalc.Item(ZAddValueList.Item(i)), CptLib.CalcResult).Copy
                                        '累加特征
                                        DEFJJSResultList.Add(QDCalcResult.Copy, ZAddValueList.Item(i + 1))
                                        '未计算
                                    Else
                                        z = CDbl(ZAddValueList.Item(i))
                                        ' New z values in the second list are calculated with the
                                        ' DE rules into QDCalcResult, which serves here only as a
                                        ' working object.
                                        Call CalcDljcFSXS(z, DERuleList, QDCalcResult)
                                        '累加特征
                                        DEFJJSResultList.Add(QDCalcResult.Copy, ZAddValueList.Item(i + 1))
                                        '添加已计算记录
                                        QDHasCalc.Add(QDCalcResult.Copy, ZAddValueList.Item(i))
                                    End If
                                Next
                            End If

                            '添加分阶计算
                            QDResult.Add(QDFJJSResultList, item)
                            DEResult.Add(DEFJJSResultList, item)
                        Else
                            ' With separate rule sets, each list gets its own cache, so a z value
                            ' appearing in both lists is calculated once with each rule list.
                            Dim ZHasCalc As Microsoft.VisualBasic.Collection
                            ZHasCalc = New Microsoft.VisualBasic.Collection

                            If ZOnlyValueList.Count > 0 Then
                                Dim z As Double
                                For i As Integer = 1 To CInt(ZOnlyValueList.Count) Step 2
                                    '已经计算
                                    If ZHasCalc.Contains(ZOnlyValueList.Item(i)) Then
                                        DECalcResult = CType(ZHasCalc.Item(ZOnlyValueList.Item(i)), CptLib.CalcResult).Copy
                                        '累加特征
                                        QDFJJSResultList.Add(DECalcResult.Copy, ZOnlyValueList.Item(i + 1))
                                        '未计算
                                    Else
                                        z = CDbl(ZOnlyValueList.Item(i))
                                        Call CalcDljcFSXS(z, QDRuleList, DECalcResult)
                                        '累加特征
                                        QDFJJSResultList.Add(DECalcResult.Copy, ZOnlyValueList.Item(i + 1))
                                        '添加已计算记录
                                        ZHasCalc.Add(DECalcResult.Copy, ZOnlyValueList.Item(i))
                                    End If
                                Next
                            End If

                            ' The second cache starts empty, so nothing calculated with the QD
                            ' rules leaks into the DE list.
                            Dim ZAddHasCalc As Microsoft.VisualBasic.Collection
                            ZAddHasCalc = New Microsoft.VisualBasic.Collection
                            If ZAddValueList.Count > 0 Then
                                Dim z As Double
                                For i As Integer = 1 To CInt(ZAddValueList.Count) Step 2
                                    '已经计算
                                    If ZAddHasCalc.Contains(ZAddValueList.Item(i)) Then
                                        QDCalcResult = CType(ZAddHasCalc.Item(ZAddValueList.Item(i)), CptLib.CalcResult).Copy
                                        '累加特征
                                        DEFJJSResultList.Add(QDCalcResult.Copy, ZAddValueList.Item(i + 1))
                                        '未计算
                                    Else
                                        z = CDbl(ZAddValueList.Item(i))
                                        Call CalcDljcFSXS(z, DERuleList, QDCalcResult)
                                        '累加特征
                                        DEFJJSResultList.Add(QDCalcResult.Copy, ZAddValueList.Item(i + 1))
                                        '添加已计算记录
                                        ZAddHasCalc.Add(QDCalcResult.Copy, ZAddValueList.Item(i))
                                    End If
                                Next
                            End If

                            '添加分阶计算
                            QDResult.Add(QDFJJSResultList, item)
                            DEResult.Add(DEFJJSResultList, item)
                        End If
                    Else
                        ' Without QD/DE rules both stepped collections stay empty but are still
                        ' added, so the item key exists on both sides.
                        QDResult.Add(QDFJJSResultList, item)
                        DEResult.Add(DEFJJSResultList, item)
                    End If
                ' Anchor count case: the QD result is zeroed first, so it stays at zero when the
                ' height threshold is not exceeded.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8816) '桩锚个数
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For

                    QDCalcResult.formula = ""
                    QDCalcResult.result = 0
                    Dim QZ_JSJ1 As Double = 0, QZ_JSJ2 As Double = 0
                    ' GetConditionValue splits the condition string into two thresholds, one for
                    ' the QD rules and one for the DE rules.
                    Dim QZJSJ_Str As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8934)
                    GetConditionValue(QZJSJ_Str, QZ_JSJ1, QZ_JSJ2)
                    ' The thickest intersecting stair/column cap thickness is subtracted from
                    ' Height before comparing against the thresholds.
                    Dim mtjplyHeight As Double = GetThickestMtjDcPly(curEle, colMtj)
                    If Not CurGraphy Is Nothing Then
                        Dim DLJCSidePerimeter As Double = CurGraphy.CalcLen()
                    End If

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) AndAlso QZ_JSJ1 = QZ_JSJ2 Then
                            ' Thresholds are scaled by 1000 to match Height. Example: threshold
                            ' 2.5 gives 2500; Height 3000 minus 300 is 2700, which exceeds it, so
                            ' the count is calculated.
                            If Height - mtjplyHeight > QZ_JSJ1 * 1000 Then
                                '数量=int(c/n)
                                Call CalcDljcQZJSJ(DLJCSolid, DLJC_Module_EndPoleFaceList, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            End If
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            ' Each side is checked against its own threshold, so QD and DE can
                            ' differ. One may hold a count while the other keeps the zero formula
                            ' set at the top, or an unfilled result.
                            If Height - mtjplyHeight > QZ_JSJ1 * 1000 Then
                                '数量=int(c/n)
                                Call CalcDljcQZJSJ(DLJCSolid, DLJC_Module_EndPoleFaceList, DeductVolumnFlag, QDRuleList, QDCalcResult, item)
                            End If
                            If Height - mtjplyHeight > QZ_JSJ2 * 1000 Then
                                '数量=int(c/n)
                                Call CalcDljcQZJSJ(DLJCSolid, DLJC_Module_EndPoleFaceList, DeductVolumnFlag, DERuleList, DECalcResult, item)
                            End If
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        ' The check-content path ignores the thresholds and works on the end
                        ' faces.
                        Call GetDedectionsCheckContent(DLJC_Module_EndPoleFaceList, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If

                ' Ground-area case: both the area text and the numeric area come from the plan
                ' shape and stay empty and 0 without one.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8830) '地面图形面积
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For
                    Dim BottomArea As Double = 0
                    Dim BottomAreaStr As String = String.Empty
                    If Not CurGraphy Is Nothing Then
                        Call CalcArea(CurGraphy, BottomAreaStr, BottomArea)
                    End If

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' In the shared-rule branch both calculations run, but only the QD
                            ' result is stored, on both sides.
                            CalcDljcBottomArea(DLJCSolid, DLJC_Module_GraphyList, BottomAreaStr, BottomArea, QDRuleList, QDCalcResult, item)
                            CalcDljcBottomArea(DLJCSolid, DLJC_Module_GraphyList, BottomAreaStr, BottomArea, DERuleList, DECalcResult, item)
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            CalcDljcBottomArea(DLJCSolid, DLJC_Module_GraphyList, BottomAreaStr, BottomArea, QDRuleList, QDCalcResult, item)
                            CalcDljcBottomArea(DLJCSolid, DLJC_Module_GraphyList, BottomAreaStr, BottomArea, DERuleList, DECalcResult, item)
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        Call GetDedectionsCheckContent(DLJC_Module_GraphyList, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If
                ' Upturn volume, two item names: without an upturn element only the element check
                ' content is stored.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8522), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8842)  '防水翻边体积
                    '开始计算规则,判断是否有防水翻边
                    If TF Is Nothing Then
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' The returned volume becomes QDCurVolDcDetTF for the later
                            ' fill-volume and fill-area items. The HasData flag, solid array and
                            ' list handed in here travel on to the fill-volume calculation.
                            QDCurVolDcDetTF = CalcDETFVol(DETFSolid, DETFHeight, TFHeight, isStanderDETF,
                                    TFDEduction, TFIntersectType, QDRuleList, QDCalcResult,
                                    TFModelAndNullHasData, QDHttTFSolid, QDHttTFModelAndNullArr, item)
                            ' Shared rule: the DE total and DE geometry are set to the QD ones, so
                            ' the fill items later read the same data on both sides.
                            DECurVolDcDetTF = QDCurVolDcDetTF
                            DEHttTFSolid = QDHttTFSolid
                            DEHttTFModelAndNullArr = QDHttTFModelAndNullArr
                            DETFModelAndNullHasData = TFModelAndNullHasData
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            QDCurVolDcDetTF = CalcDETFVol(DETFSolid, DETFHeight, TFHeight, isStanderDETF,
                                    TFDEduction, TFIntersectType, QDRuleList, QDCalcResult,
                                    TFModelAndNullHasData, QDHttTFSolid, QDHttTFModelAndNullArr, item)
                            ' Separate rules: the DE run gets its own flag, solid array and list,
                            ' which the DE fill-volume calculation picks up later.
                            DECurVolDcDetTF = CalcDETFVol(DETFSolid, DETFHeight, TFHeight, isStanderDETF,
                                    TFDEduction, TFIntersectType, DERuleList, DECalcResult,
                                    DETFModelAndNullHasData, DEHttTFSolid, DEHttTFModelAndNullArr, item)
                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)

                        End If
                    Else
                        ' The check content comes from the upturn solid; the clamp only affects
                        ' the QD running total.
                        If QDCurVolDcDetTF < 0 Then
                            QDCurVolDcDetTF = 0
                        End If
                        Call GetDedectionsCheckContent(DETFSolid, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If
                ' Upturn area, two item names: it also requires TF, and picks the bottom face from
                ' the single cap or from curEle.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8550), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8862)  '防水翻边面积
                    '开始计算规则,判断是否有防水翻边
                    If TF Is Nothing Then
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If

                    '获取地连墙的底部面图形
                    Dim DoorBottomFace_Col As CadLib.GraphicsBlock = Nothing
                    If Not Dc_Col Is Nothing AndAlso Dc_Col.Count = 1 Then
                        DoorBottomFace_Col = BaseGraphy.GetBoardBottomAreaObj(Dc_Col(1))
                    Else
                        DoorBottomFace_Col = CalcGeometry2D.GetBottomFace(curEle)
                    End If

                    '至少有一个底部面
                    If Not DoorBottomFace_Col Is Nothing Then
                        ' The bottom-face area is computed once and passed to CalcQDTFVol; the
                        ' CalcDETFVol fallback does not use it.
                        Dim DCBottomArea As Double = DoorBottomFace_Col.CalcArea
                        If isQDDERule Then
                            Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                            '获取当前构件的规则
                            If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                                ' With the upturn-fill solid available, the area is measured
                                ' against the bottom face. Without it, the upturn-solid
                                ' calculation is used, but filling the fill-side HasData, solid
                                ' and list variables.
                                If Not QDTFHttSolid Is Nothing Then
                                    QDCurVolTFArea = CalcQDTFVol(TF, QDTFHttSolid, DoorBottomFace_Col,
                                                DCBottomArea, TFHeight, TFIntersectType,
                                                QDRuleList, QDCalcResult,
                                                TT_ModelHasData, QDHttTianTuSolid, QDHttTTModelArr, item)
                                Else
                                    QDCurVolTFArea = CalcDETFVol(DETFSolid, DETFHeight, TFHeight, isStanderDETF,
                                                TFDEduction, TFIntersectType, QDRuleList, QDCalcResult,
                                                TT_ModelHasData, QDHttTianTuSolid, QDHttTTModelArr, item)
                                End If
                                ' The shared path copies the QD total and fill-side data into the
                                ' DE variables, so the later fill-side item sees identical inputs.
                                DECurVolTFArea = QDCurVolTFArea
                                DETT_ModelHasData = TT_ModelHasData
                                DEHttTianTuSolid = QDHttTianTuSolid
                                DEHttTTModelArr = QDHttTTModelArr
                                '本构件符合添加输出的规则
                                QDResult.Add(QDCalcResult, item)
                                DEResult.Add(QDCalcResult, item)
                            Else
                                ' Separate rules: each side calculates with its own rule list and
                                ' fills its own HasData flag, fill solid array and list.
                                If Not QDTFHttSolid Is Nothing Then
                                    QDCurVolTFArea = CalcQDTFVol(TF, QDTFHttSolid, DoorBottomFace_Col,
                                                DCBottomArea, TFHeight, TFIntersectType,
                                                QDRuleList, QDCalcResult,
                                                TT_ModelHasData, QDHttTianTuSolid, QDHttTTModelArr, item)
                                    DECurVolTFArea = CalcQDTFVol(TF, QDTFHttSolid, DoorBottomFace_Col,
                                         DCBottomArea, TFHeight, TFIntersectType,
                                         DERuleList, DECalcResult,
                                         DETT_ModelHasData, DEHttTianTuSolid, DEHttTTModelArr, item)
                                Else
                                    QDCurVolTFArea = CalcDETFVol(DETFSolid, DETFHeight, TFHeight, isStanderDETF,
                                                TFDEduction, TFIntersectType, QDRuleList, QDCalcResult,
                                                TT_ModelHasData, QDHttTianTuSolid, QDHttTTModelArr, item)
                                    DECurVolTFArea = CalcDETFVol(DETFSolid, DETFHeight, TFHeight, isStanderDETF,
                                    TFDEduction, TFIntersectType, DERuleList, DECalcResult,
                                    DETT_ModelHasData, DEHttTianTuSolid, DEHttTTModelArr, item)
                                End If
                                '本构件符合添加输出的规则
                                QDResult.Add(QDCalcResult, item)
                                DEResult.Add(DECalcResult, item)
                            End If
                        Else
                            ' Without QD/DE rules the results are stored unfilled, apart from the
                            ' characteristic and remark set at creation.
                            If QDCurVolTFArea < 0 Then
                                QDCurVolTFArea = 0
                            End If
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        End If

                    End If
                ' Fill-upturn area: it reads QDCurVolTFArea and DECurVolTFArea from the
                ' upturn-area item, so that item must come earlier in the order.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8602), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8882)
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For
                    If TF Is Nothing Then
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If

                    '获取地连墙的底部面图形
                    Dim DoorBottomFace_Col As CadLib.GraphicsBlock = Nothing
                    If Not Dc_Col Is Nothing AndAlso Dc_Col.Count = 1 Then
                        DoorBottomFace_Col = BaseGraphy.GetBoardBottomAreaObj(Dc_Col(1))
                    Else
                        '获取地连墙的底部面图形
                        DoorBottomFace_Col = CalcGeometry2D.GetBottomFace(curEle)
                    End If

                    ' A missing bottom face skips the item entirely, leaving no entry on either
                    ' side.
                    If DoorBottomFace_Col Is Nothing Then
                        Continue For
                    Else
                        If isQDDERule Then
                            Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                            '获取当前构件的规则
                            If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                                If Not QDTFHttSolid Is Nothing Then
                                    ' With the upturn-fill solid, CalcQDHTTVol uses the bottom
                                    ' face. Otherwise CalcDEHTTVol works from the upturn solid and
                                    ' TFDEduction. Both continue from the fill-side data left by
                                    ' the upturn-area item.
                                    QDCurVolHttArea = CalcQDHTTVol(TF, QDCurVolTFArea, QDTFHttSolid, DoorBottomFace_Col,
                                                        TFHeight, TFIntersectType, QDRuleList,
                                                        TT_ModelHasData, QDHttTianTuSolid, QDHttTTModelArr, QDCalcResult, item)
                                Else
                                    QDCurVolHttArea = CalcDEHTTVol(TF, QDCurVolTFArea, DETFSolid, TFHeight, TFDEduction,
                                                        TFIntersectType, QDRuleList,
                                                        TT_ModelHasData, QDHttTianTuSolid, QDHttTTModelArr, QDCalcResult, item)
                                End If
                                ' Only the total is mirrored to DE here; the DE fill-side geometry
                                ' was already copied in the upturn-area item.
                                DECurVolHttArea = QDCurVolHttArea
                                '本构件符合添加输出的规则
                                QDResult.Add(QDCalcResult, item)
                                DEResult.Add(QDCalcResult, item)
                            Else
                                If Not QDTFHttSolid Is Nothing Then
                                    QDCurVolHttArea = CalcQDHTTVol(TF, QDCurVolTFArea, QDTFHttSolid, DoorBottomFace_Col,
                                                        TFHeight, TFIntersectType, QDRuleList,
                                                        TT_ModelHasData, QDHttTianTuSolid, QDHttTTModelArr, QDCalcResult, item)
                                    ' The DE run starts from DECurVolTFArea and the DE fill-side
                                    ' data, keeping its chain separate from QD.
                                    DECurVolHttArea = CalcQDHTTVol(TF, DECurVolTFArea, QDTFHttSolid, DoorBottomFace_Col,
                                                        TFHeight, TFIntersectType, DERuleList,
                                                        DETT_ModelHasData, DEHttTianTuSolid, DEHttTTModelArr, DECalcResult, item)
                                Else
                                    QDCurVolHttArea = CalcDEHTTVol(TF, QDCurVolTFArea, DETFSolid, TFHeight, TFDEduction,
                                                        TFIntersectType, QDRuleList,
                                                        TT_ModelHasData, QDHttTianTuSolid, QDHttTTModelArr, QDCalcResult, item)
                                    DECurVolHttArea = CalcDEHTTVol(TF, DECurVolTFArea, DETFSolid, TFHeight, TFDEduction,
                                                        TFIntersectType, DERuleList,
                                                        DETT_ModelHasData, DEHttTianTuSolid, DEHttTTModelArr, DECalcResult, item)
                                End If
                                '本构件符合添加输出的规则
                                QDResult.Add(QDCalcResult, item)
                                DEResult.Add(DECalcResult, item)
                            End If
                        Else
                            ' As in the upturn-area case, the non-rule path stores unfilled
                            ' results.
                            If QDCurVolHttArea < 0 Then
                                QDCurVolHttArea = 0
                            End If
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        End If
                    End If


                ' Fill volume: it continues from the upturn-volume item, using QDCurVolDcDetTF and
                ' the upturn-side HasData flag, solid array and list that item left behind.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8580), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8896) '室内填土体积
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For
                    If TF Is Nothing Then
                        Call GetDedectionsCheckContent(curEle, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        If GetUserDefineRule(RuleName, item, QDRuleList, DERuleList) Then
                            ' The result becomes QDCurVolJCHTT, which the fill-area item combines
                            ' with the upturn volume.
                            QDCurVolJCHTT = CalcDEHTTVol(TF, QDCurVolDcDetTF,
                                                   DETFSolid, TFHeight, TFDEduction, TFIntersectType,
                                                   QDRuleList, TFModelAndNullHasData, QDHttTFSolid, QDHttTFModelAndNullArr, QDCalcResult, item)
                            DECurVolJCHTT = QDCurVolJCHTT

                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(QDCalcResult, item)
                        Else
                            QDCurVolJCHTT = CalcDEHTTVol(TF, QDCurVolDcDetTF,
                                                   DETFSolid, TFHeight, TFDEduction, TFIntersectType,
                                                   QDRuleList, TFModelAndNullHasData, QDHttTFSolid, QDHttTFModelAndNullArr, QDCalcResult, item)
                            ' The DE run uses the DE upturn volume and the DE upturn-side data
                            ' produced by the DE upturn-volume calculation.
                            DECurVolJCHTT = CalcDEHTTVol(TF, DECurVolDcDetTF,
                                                   DETFSolid, TFHeight, TFDEduction, TFIntersectType,
                                                   DERuleList, DETFModelAndNullHasData, DEHttTFSolid, DEHttTFModelAndNullArr, DECalcResult, item)

                            '本构件符合添加输出的规则
                            QDResult.Add(QDCalcResult, item)
                            DEResult.Add(DECalcResult, item)
                        End If
                    Else
                        If QDCurVolJCHTT < 0 Then
                            QDCurVolJCHTT = 0
                        End If
                        ' The check content is taken from the upturn solid, the same as in the
                        ' upturn-volume item.
                        Call GetDedectionsCheckContent(DETFSolid, QDResultArr, ElevationLib.MemoryProperDataClass.CurType, item, QDCalcResult)
                        '本构件符合添加输出的规则
                        QDResult.Add(QDCalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                    End If

                ' Fill area: it combines the upturn volume and the fill volume for each step
                ' value, so both earlier items must already have run.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8626), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8910) '室内填土面积
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For

                    If TF Is Nothing Then
                        ' Without TF the two fresh results are stored crosswise. Both are still
                        ' unfilled, apart from the same characteristic and remark, so each side
                        ' receives equivalent content.
                        QDResult.Add(DECalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If

                    ' Four remark segments are appended to both results, each followed by the same
                    ' separator, so the QD and DE remarks end in the same order.
                    QDCalcResult.remark &= GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    DECalcResult.remark &= GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    QDCalcResult.remark &= GetWTFHW(TFHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    DECalcResult.remark &= GetWTFHW(TFHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    QDCalcResult.remark &= GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    QDCalcResult.remark &= GetTRLB(TF) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    DECalcResult.remark &= GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    DECalcResult.remark &= GetTRLB(TF) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    Dim QDResultList As New Microsoft.VisualBasic.Collection
                    Dim DEResultList As New Microsoft.VisualBasic.Collection
                    If isQDDERule Then

                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        GetUserDefineRule(RuleName, item, QDRuleList, DERuleList)
                        '获取预制项目的添加值
                        Dim ZOnlyValueList As Microsoft.VisualBasic.Collection = Nothing
                        Dim ZAddValueList As Microsoft.VisualBasic.Collection = Nothing
                        '累加单独体积,获取单独设置的分阶计算
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, item, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8956), ZOnlyValueList, ZAddValueList)
                        ' QD and DE have separate caches here in both rule situations, unlike the
                        ' stepped-calculation item's shared-rule branch.
                        Dim QDHasCalc As New Microsoft.VisualBasic.Collection
                        If ZOnlyValueList.Count > 0 Then
                            Dim z As Double
                            For i As Integer = 1 To CInt(ZOnlyValueList.Count) Step 2
                                '已经计算
                                If QDHasCalc.Contains(ZOnlyValueList.Item(i)) Then
                                    DECalcResult = CType(QDHasCalc.Item(ZOnlyValueList.Item(i)), CptLib.CalcResult).Copy
                                    '累加特征
                                    QDResultList.Add(DECalcResult.Copy, ZOnlyValueList.Item(i + 1))
                                Else
                                    z = CDbl(ZOnlyValueList.Item(i))
                                    ' Each new z is combined with the QD upturn and fill volumes
                                    ' into the working result, and a Copy is stored under the
                                    ' output key.
                                    Call CalcTFWY(QDCurVolDcDetTF, QDCurVolJCHTT, z, DECalcResult)
                                    '累加特征
                                    QDResultList.Add(DECalcResult.Copy, ZOnlyValueList.Item(i + 1))
                                    '添加已计算记录
                                    QDHasCalc.Add(DECalcResult.Copy, ZOnlyValueList.Item(i))
                                End If
                            Next
                        End If

                        Dim DEHasCalc As New Microsoft.VisualBasic.Collection
                        ' The DE list uses the DE running totals, so it differs from QD only when
                        ' the separate-rule path produced different volumes.
                        If ZAddValueList.Count > 0 Then
                            Dim z As Double
                            For i As Integer = 1 To CInt(ZAddValueList.Count) Step 2
                                '已经计算
                                If DEHasCalc.Contains(ZAddValueList.Item(i)) Then
                                    QDCalcResult = CType(DEHasCalc.Item(ZAddValueList.Item(i)), CptLib.CalcResult).Copy
                                    '累加特征
                                    DEResultList.Add(QDCalcResult.Copy, ZAddValueList.Item(i + 1))
                                Else
                                    z = CDbl(ZAddValueList.Item(i))
                                    Call CalcTFWY(DECurVolDcDetTF, DECurVolJCHTT, z, QDCalcResult)
                                    '累加特征
                                    DEResultList.Add(QDCalcResult.Copy, ZAddValueList.Item(i + 1))
                                    '添加已计算记录
                                    DEHasCalc.Add(QDCalcResult.Copy, ZAddValueList.Item(i))
                                End If
                            Next
                        End If
                        '添加结果
                        AddResult(QDResult, DEResult, QDResultList, DEResultList, item)
                    Else
                        ' Without QD/DE rules the empty lists are still stored so the item key
                        ' exists on both sides.
                        QDResult.Add(QDResultList, item)
                        DEResult.Add(DEResultList, item)
                    End If

                ' Fill side area: it mirrors the fill-area item, but combines the upturn area with
                ' the fill-upturn area instead of the two volumes.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8650) '室内填土侧面积
                    '符合添加扣减输出条件
                    If Not AppliedCountList.Contains(item) Then Continue For
                    ' Without TF the fresh results are stored crosswise, as in the fill-area item.
                    If TF Is Nothing Then
                        QDResult.Add(DECalcResult, item)
                        DEResult.Add(QDCalcResult, item)
                        Continue For
                    End If

                    QDCalcResult.remark &= GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    DECalcResult.remark &= GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    QDCalcResult.remark &= GetWTFHW(TFHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    DECalcResult.remark &= GetWTFHW(TFHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    QDCalcResult.remark &= GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    QDCalcResult.remark &= GetTRLB(TF) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    DECalcResult.remark &= GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    DECalcResult.remark &= GetTRLB(TF) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                    ' The lists are named like the stepped-calculation ones, but are filled by
                    ' CalcTFWY from the area totals.
                    Dim DEFJJSResultList As New Microsoft.VisualBasic.Collection
                    Dim QDFJJSResultList As New Microsoft.VisualBasic.Collection
                    If isQDDERule Then
                        Dim QDRuleList As ArrayList = Nothing, DERuleList As ArrayList = Nothing
                        '获取当前构件的规则
                        GetUserDefineRule(RuleName, item, QDRuleList, DERuleList)
                        '获取预制项目的添加值
                        Dim ZOnlyValueList As Microsoft.VisualBasic.Collection = Nothing
                        Dim ZAddValueList As Microsoft.VisualBasic.Collection = Nothing
                        '累加单独体积,获取单独设置的分阶计算
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, item, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8956), ZOnlyValueList, ZAddValueList)
                        Dim QDHasCalc As New Microsoft.VisualBasic.Collection
                        If ZOnlyValueList.Count > 0 Then
                            Dim z As Double
                            For i As Integer = 1 To CInt(ZOnlyValueList.Count) Step 2
                                '已经计算
                                If QDHasCalc.Contains(ZOnlyValueList.Item(i)) Then
                                    DECalcResult = CType(QDHasCalc.Item(ZOnlyValueList.Item(i)), CptLib.CalcResult).Copy
                                    '累加特征
                                    QDFJJSResultList.Add(DECalcResult.Copy, ZOnlyValueList.Item(i + 1))
                                Else
                                    z = CDbl(ZOnlyValueList.Item(i))
                                    ' The QD area totals come from the upturn-area and
                                    ' fill-upturn-area items; both stay 0 if those items were not
                                    ' reached first.
                                    Call CalcTFWY(QDCurVolTFArea, QDCurVolHttArea, z, DECalcResult)
                                    '累加特征
                                    QDFJJSResultList.Add(DECalcResult.Copy, ZOnlyValueList.Item(i + 1))
                                    '添加已计算记录
                                    QDHasCalc.Add(DECalcResult.Copy, ZOnlyValueList.Item(i))
                                End If
                            Next
                        End If

                        Dim DEHasCalc As New Microsoft.VisualBasic.Collection
                        If ZAddValueList.Count > 0 Then
                            Dim z As Double
                            For i As Integer = 1 To CInt(ZAddValueList.Count) Step 2
                                '已经计算
                                If DEHasCalc.Contains(ZAddValueList.Item(i)) Then
                                    QDCalcResult = CType(DEHasCalc.Item(ZAddValueList.Item(i)), CptLib.CalcResult).Copy
                                    '累加特征
                                    DEFJJSResultList.Add(QDCalcResult.Copy, ZAddValueList.Item(i + 1))
                                Else
                                    z = CDbl(ZAddValueList.Item(i))
                                    ' The DE side uses its own area totals, which match QD
                                    ' whenever a shared rule copied them.
                                    Call CalcTFWY(DECurVolTFArea, DECurVolHttArea, z, QDCalcResult)
                                    '累加特征
                                    DEFJJSResultList.Add(QDCalcResult.Copy, ZAddValueList.Item(i + 1))
                                    '添加已计算记录
                                    DEHasCalc.Add(QDCalcResult.Copy, ZAddValueList.Item(i))
                                End If
                            Next
                        End If

                        '添加结果
                        AddResult(QDResult, DEResult, QDFJJSResultList, DEFJJSResultList, item)
                    Else
                        ' Empty lists are stored in the non-rule path so the item key still
                        ' appears on both sides.
                        QDResult.Add(QDFJJSResultList, item)
                        DEResult.Add(DEFJJSResultList, item)

                    End If
                ' Unrecognised items only have their QD formula and result cleared; nothing is
                ' added, so the consolidation below never sees them.
                Case Else
                    QDCalcResult.formula = ""
                    QDCalcResult.result = 0

            End Select
        Next

        '整理自定义规则计算结果
        If isQDDERule Then
            '将累加值添加到结果集合中
            Call GetItemResult(QDResult, BaseGraphy.Mode.ZDYQD)
            ' Consolidation runs only under QD/DE rules. The accumulated values are merged into
            ' each side in its own mode, then the QD and DE results are reconciled, and finally
            ' the DE side alone is processed for the enterprise and traditional libraries.
            Call GetItemResult(DEResult, BaseGraphy.Mode.ZDYDE)

            '整理清单、定额计算结果
            GetQDResult(QDResult, DEResult)

            '整理企业库、传统库计算结果
            Call GetEnterpriseResult(DEResult)

        End If
    End Sub
#End Region
#End Region

End Class
