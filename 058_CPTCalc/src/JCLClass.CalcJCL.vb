' Computes the quantity items for one foundation beam element (curEle) in a Revit model. CalcJCL
' first gathers the beam's geometry and its neighbours once: the united solid, length and section,
' cushions, ZM elements, the ground layer and its top-face boundary solids, intersecting beams and
' strip foundations, and the formwork face arrays. It then walks the ordered count items of
' CurType and dispatches on each item name. Each item writes a DE result into calcResultColl and a
' QD result into calcResultColl1 under that name. Slab volume and backfill items leave volumes,
' flags and intersection collections in variables declared outside the loop, and later backfill
' and TFWY items read them, so the item order is part of the contract. Under isQDDERule the two
' collections are then summarised and compared.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports System.Math

Imports System.Data.SqlClient

Imports System.Collections

Imports System.Collections.ObjectModel
Imports CptLib
Imports CptLib.CommonComponent
Imports CPTCalc.BaseGraphy
Imports CPTCalc.CalcGeometry3D
Imports CPTCalc.CalcGeometry2D
Imports CPTCalc.CommonCalc
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports ComponentProper.TableField
Imports CptLib.DataSwap
Imports CPTCalc.BaseGraphy.Mode
Imports CPTCalc.BasicClass


Partial Public Class JCLClass
    Inherits BasicClass
    ''' <summary>
    ''' Works out every count item of the current foundation beam (curEle). Each item gets a DE
    ''' result into calcResultColl and a QD result into calcResultColl1. Geometry is gathered once
    ''' before the loop and shared by all items.
    ''' </summary>
    Private Sub CalcJCL()
        Dim GroupSolid As Solid
        ' All fine-level solids of curEle are united into one. GroupSolid and uniSolid refer to
        ' the same solid.
        GroupSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        Dim uniSolid As Solid = GroupSolid
        ' GetJCLLength takes the united solid as well as the element. Its result is used as a
        ' length in metres by the volume check below, by CalcJclLen, CalcJclVol and the area
        ' calculations, and as the length term of the side formwork formula.
        Dim m_jcl As Double = GetJCLLength(curEle, GroupSolid)
        '获得长宽高
        GetJCLLengthAndWidth(curEle, width, height)

        ' Both flags start False and are handed to IsRectGirder, which can set them. If either
        ' comes back True, the beam is treated as non-rectangular whatever IsRectGirder returned.
        Dim pbjcl As Boolean = False, xgxl As Boolean = False
        '判断是不是普通矩形结构
        Dim isRectJcl As Boolean = UnregularGirder.IsRectGirder(m_doc, curEle, pbjcl, xgxl)

        ' The beam stays rectangular only when IsRectGirder says so and neither pbjcl nor xgxl is
        ' set.
        If isRectJcl AndAlso (Not pbjcl) AndAlso (Not xgxl) Then
        Else
            ' The empty Then branch keeps isRectJcl True; any other combination of the three
            ' results lands here and clears it.
            isRectJcl = False
        End If
        ' Revit reports Solid.Volume in cubic feet, so multiplying by 0.3048 three times gives m³.
        ' m_jcl is in metres and width and height are in millimetres, hence the two divisions by
        ' 1000. Example: 6 m × 400 mm × 600 mm gives 1.44 m³. The solid must lie within 0.0002 m³
        ' of that (1.4398 to 1.4402) or the beam is treated as non-rectangular.
        If Math.Abs(GroupSolid.Volume * 0.3048 * 0.3048 * 0.3048 - m_jcl * width * height / 1000 / 1000) > 0.0002 Then
            ' Once either test clears isRectJcl, it stays False for the rest of the method and is
            ' passed that way to the volume and area calculations.
            isRectJcl = False
        End If
        '获得基础垫层DC
        Dim fDbChenceng As Integer = 0
        Dim fDcDbs As Collection = Nothing
        ' GetFoundationDcParam fills fDbChenceng and fDcDbs. fDbChenceng then goes to
        ' CreateDCSolid and to the cushion volume and area calculations. The number of cushions in
        ' fDcDbs decides, here and in the slab bottom items, whether geometry is taken from the
        ' single cushion or from the beam itself.
        GetFoundationDcParam(curEle, fDbChenceng, fDcDbs)
        Dim zmCount As Integer = 0, zmHeight As Double = 0, colZM As Collection = Nothing
        ' zmCount, zmHeight and colZM are filled here, and the fourth argument is passed as
        ' Nothing. A zmCount of zero or less sends both ZM items straight to their check-content
        ' branch, and colZM is also the source of JclZmSolid on the next line.
        GetFoundationZMParam(curEle, zmCount, zmHeight, Nothing, colZM)
        ' JclZmSolid is the ZM volume input for CalcJclZmVol and the object that the check-content
        ' call inspects for the ZM volume item when isQDDERule is off.
        Dim JclZmSolid = GetJCLZMSolid(colZM)
        '---交叉的ZM--管廊的时候
        Dim colInterZM2 As Collection = Nothing
        ' colZM2 is class-level state rather than a local. It is handed in together with
        ' colInterZM2, which GetIntersectZm fills and which later reaches CalcJclZmVol as the
        ' crossing ZM elements.
        GetIntersectZm(curEle, colZM2, colInterZM2)
        '获得DH
        Dim itemDH As Single = 0
        Dim dhCount As Integer = 0, fDh As Element = Nothing
        ' fDh is the ground layer element. When it is Nothing, the slab, backfill and TFWY items
        ' skip their calculations and record only check content or unfilled results; otherwise it
        ' is passed into each of them.
        GetFoundationTfParam(curEle, itemDH, dhCount, fDh)
        '地面层厚度
        Dim DmcHeight As Integer = 0
        If fDh IsNot Nothing Then
            ' DmcHeight stays 0 when there is no ground layer. Otherwise GetComponentHeight fills
            ' it, and it reaches the top-face solid builders, the slab and backfill calculations
            ' and the GetWTFHW remark of the TFWY items. IsVarySlopTF is assigned only in this
            ' branch, so without a ground layer it keeps the value it already held.
            GetComponentHeight(m_doc, fDh, DmcHeight)
            '判断底面层如果是叠放上去的则调整上表面
            IsVarySlopTF = IsArrangeFromUpperSurface(fDh)

        End If
        '相交的顶面
        Dim TFLIntersect As TFIntersectCategory = Nothing
        ' GetIntersectTF is called even when fDh is Nothing. The TFLIntersect it fills is shared
        ' by the cross-volume step and by all slab and backfill calculations in the loop.
        GetIntersectTF(fDh, TFLIntersect)

        Dim BoundryhttTFSolid As Solid = Nothing

        ' With exactly one cushion, the top-face boundary is built from that cushion; with none or
        ' several, it is built from the beam itself. Collection indices start at 1.
        If Not fDcDbs Is Nothing AndAlso fDcDbs.Count = 1 Then
            ' Whether BoundryhttTFSolid ends up Nothing matters later. The slab bottom item and
            ' its backfill use CalcQDTFVol and CalcQDHTTVol when it is set, and fall back to the
            ' BoundryTFSolid calculations when it is not.
            BoundryhttTFSolid = CreateQDhttTFSolid(m_doc, m_app, fDcDbs.Item(1), DmcHeight)
        Else
            '自动创建基础顶面找面
            BoundryhttTFSolid = CreateQDhttTFSolid(m_doc, m_app, curEle, DmcHeight)
        End If

        ' BoundryTFSolid is built from the ground layer alone. It is used by the cross-volume
        ' step, by IsStander, by the slab volume item and its backfill, and by the slab bottom
        ' items on their fallback paths.
        Dim BoundryTFSolid As Solid = CreateTFSolid(m_doc, m_app, fDh)
        ' The arrays pair up across DE and QD by role. FDbLs is the DE slab volume output and
        ' FDbZM its QD twin; FDbListYMT is the DE slab bottom output and FDbTF its QD twin. Match
        ' any change to one array on its partner by role, not by name.
        Dim FDbLs As Solid() = Nothing
        Dim FDbListYMT As Solid() = Nothing
        Dim FDbZM As Solid() = Nothing
        Dim FDbTF As Solid() = Nothing
        Dim TFvct As TFDeductionSetting = Nothing
        ' TFvct is filled once here and passed to the cross-volume step, to CalcJclDETFVol and to
        ' CalcJclDEHTTVol; the CalcQDTFVol and CalcQDHTTVol calls do not take it.
        SetTFDeduction(TFvct)

        ' Both methods are read for the same key. Only their modes are compared, to decide whether
        ' DE and QD can share one slab calculation.
        Dim DaZhuangPDMethod = Me.GetMethodValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9248))
        Dim DaZhuangPDMethodQD = Me.GetMethodQDValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9248))


        ' These collections are filled by the slab volume calculations and passed again to the
        ' backfill calculations. On the shared path, the QD names are pointed at the same
        ' collections.
        Dim colInterDc As New Collection

        ' The intersection collections also pair by role. colInterDc (DE) pairs with colInterYMT
        ' (QD) for the slab volume and its backfill, and colInterTF (DE) pairs with colInterZM
        ' (QD) for the slab bottom and its backfill. As with the arrays above, the names do not
        ' show the pairing.
        Dim colInterTF As New Collection

        Dim colInterYMT As New Collection

        Dim colInterZM As New Collection

        ' The cross-volume step is called as a statement before IsStander and before the loop.
        ' Only its effect on the objects it receives, or on class state, reaches the items below,
        ' and with user-defined rules it does not run at all.
        If Not IsUserDefineRule Then '不是用户自定义规则
            GetCommonTFCrossVolume(m_doc, m_app, BoundryTFSolid, TFLIntersect, TFvct)

        End If
        '振捣前的板厚
        Dim thick As Double = 0

        ' IsStander also fills thick, which the slab volume calculations use.
        Dim changTF As Boolean = IsStander(BoundryTFSolid, thick)
        Dim colInterTF1 As New Collection

        ' The -1 values and the empty strings are starting values that GetTQD overwrites from
        ' curEle. The four values then feed AddTQDCharacteristic, which extends the shared
        ' characteristic text, and the TQD remark of the first beam volume item.
        Dim tqdStart = -1
        Dim tqdEnd = -1
        Dim tqdName = String.Empty
        Dim tqdChar = ""
        GetTQD(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(2142), tqdStart, tqdEnd, tqdName, tqdChar)

        ' The flag is computed once and reused by both the characteristic text and the item
        ' remark, so the two always agree on it.
        Dim ismsTQD As Boolean = IsMs(tqdName)

        ' needupFace matters only to the item that calls CalcJclFSXS. When it is False, that item
        ' stores unfilled results without calculating.
        Dim needupFace As Boolean = IsCalcFsItem(curEle)

        Dim jclIntercolJCL As Collection = Nothing
        Dim tempcolInterJCL = FilterIntersectElement(curEle, colJCL, True)
        Dim jclIntercolJCL1 As Collection = Nothing
        Dim jclIntercolJCL2 As Collection = Nothing
        ' Beams from colJCL that intersect curEle are filtered first. GetVolumeIntersectJCL then
        ' returns jcltotalVol and fills the three jclIntercolJCL collections. jcltotalVol goes to
        ' the length, volume and CalcJclFSXS calculations, and the three collections go to the
        ' area calculations and to the side formwork rule filter.
        Dim jcltotalVol = GetVolumeIntersectJCL(curEle, tempcolInterJCL, jclIntercolJCL, jclIntercolJCL1, jclIntercolJCL2)
        Dim jclinterTXJC As Collection = Nothing
        '相交的条形基础
        Dim tempcolInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
        ' Strip foundations from colTXJC that intersect curEle are gathered the same way and
        ' handed to GetVolumeIntersectTXJC together with jclinterTXJC.
        GetVolumeIntersectTXJC(curEle, tempcolInterTXJC, jclinterTXJC)


        Dim UnionDcSolid As Solid = Nothing
        Dim faceDc As Solid = Nothing
        Dim dcIntersectColl As Collection = Nothing
        Dim totalDcArea As Double = 0
        Dim dcComonArea As Double = 0
        Dim JclDc As FaceArray = Nothing
        ' Cushion geometry is built only when at least one cushion exists. Otherwise these stay
        ' Nothing and 0, which is why every cushion item checks fDcDbs before use.
        If Not fDcDbs Is Nothing AndAlso fDcDbs.Count > 0 Then
            ' dcIntersectColl is filled only in this branch. It is read by CalcJclDcVol, which the
            ' cushion volume items call only after confirming that at least one cushion exists.
            GetIntersectDc(fDcDbs, dcIntersectColl)
            ' The first cushion seeds the union of all cushions.
            UnionDcSolid = Intersect.GetUnionSolid(fDcDbs.Item(1), fDcDbs)
            ' totalDcArea is the area taken over all cushions. Besides the cushion volume
            ' calculations, it is handed to GetDCModuleFace, which also receives dcComonArea.
            ' dcComonArea starts at 0 and is read afterwards only by CalcJclDcArea.
            totalDcArea = GetDcArea(fDcDbs)

            ' A single cushion gets its own solid, with the union used as a fallback when that
            ' returns Nothing. Several cushions always use the union.
            If fDcDbs.Count = 1 Then
                ' CreateDCSolid builds from the single cushion and fDbChenceng. A Nothing result
                ' triggers the fallback to the union solid on the following lines.
                faceDc = CreateDCSolid(m_doc, m_app, fDcDbs.Item(1), fDbChenceng)
                If faceDc Is Nothing Then
                    faceDc = UnionDcSolid
                    JclDc = GetNeedCalcModuleFace(UnionDcSolid)
                Else
                    JclDc = GetDCModuleFace(fDcDbs.Item(1), faceDc, totalDcArea, dcComonArea)
                End If
            Else
                faceDc = UnionDcSolid
                JclDc = GetNeedCalcModuleFace(UnionDcSolid)
            End If

        End If
        ' fcSolidSideFace can be Nothing, and then the side face area item reports 0.
        ' GetJCLModuleFaces also receives it when it splits the faces into the three arrays below.
        Dim fcSolidSideFace As Face = GetFamilySymoblSideFace(m_doc, curEle)

        Dim sidefacearr0 As FaceArray = Nothing
        Dim sidefacearr1 As FaceArray = Nothing
        Dim sidefacearr2 As FaceArray = Nothing

        ' interModuleInfo holds the deduction totals of the most recent side formwork item.
        ' GetSideModuleInfo reassigns it each time that item calculates.
        Dim interModuleInfo As VolumeModuleInfo = Nothing

        ' sidefacearr0 feeds the side items, sidefacearr1 feeds the bottom area, and sidefacearr2
        ' goes with the module faces into the formwork area.
        Dim JclModuleFaces As FaceArray = GetJCLModuleFaces(curEle, fcSolidSideFace, sidefacearr0, sidefacearr1, sidefacearr2)

        ' These are declared outside the loop. When both side formwork item names run, the second
        ' pass starts from whatever the first left in colCalcModuleinfo, colModuleInfo and
        ' colInterModuleInfo.
        Dim colCalcModuleinfo As VolumeModuleInfo = Nothing
        Dim colModuleInfo As VolumeModuleInfo = Nothing
        Dim colInterModuleInfo As VolumeModuleInfo = Nothing

        Dim httDeduction As HTTDeductionSetting = Nothing

        SetHTTDeduction(httDeduction)
        ' Item order matters. tfVol, tfpVol, hjcVol and hjcVol1, their QD twins, the required
        ' flags, the FDb arrays and the intersect collections are declared outside the loop. The
        ' slab volume items write them and the backfill and TFWY items read them later. If
        ' OrderCountItem put a reader before its writer, that reader would work on the starting
        ' zero and Nothing values.
        Dim itemCollectionADC As Collection = GetClassnameCount(CurType)
        OrderCountItem(itemCollectionADC)
        Dim tfVol As Double = 0
        Dim tfpVol As Double = 0
        ' The required flags start False and are passed into the slab calculations. The matching
        ' backfill calls then receive the same variables, so what the slab item leaves in them is
        ' the backfill's input.
        Dim required_jcl As Boolean = False
        Dim required_tfp As Boolean = False

        ' hjcVol is the backfill result for the slab volume item, and hjcVol1 is the one for the
        ' slab bottom item. The two TFWY items read them, together with their QD twins below.
        Dim hjcVol As Double = 0
        Dim hjcVol1 As Double = 0

        Dim tfVolQD As Double = 0
        Dim tfpVolQD As Double = 0
        Dim required_jclQD As Boolean = False
        Dim required_tfpQD As Boolean = False

        Dim hjcVolQD As Double = 0
        Dim hjcVol1QD As Double = 0

        ' Both collections are keyed by item name. Most entries are single CalcResult objects, but
        ' the CalcJclFSXS item and the TFWY items can store a Collection of results instead, so
        ' readers of these collections meet both shapes.
        Dim calcResultColl As New Collection
        Dim calcResultColl1 As New Collection
        ' currentMajor is a copy of CurType taken before the loop and is the major key passed to
        ' every GetUserDefineRule call.
        Dim currentMajor As String = CurType
        Dim currentItemName As String = String.Empty
        ' needAddItems lists the applied items. Many cases check it first, and an item missing
        ' from it adds no entry at all, unlike cases such as the volume items that do not check
        ' it.
        Dim needAddItems As Collection = GetAppliedCountItem()
        Dim characteristic As String = ""

        ' AddCharacteristic starts the shared text from curEle. Each result built in the loop
        ' copies the finished string, so the text must be complete before the loop begins.
        AddCharacteristic(curEle, characteristic)
        ' The three calls extend the same string in turn, so their order is the order of the text.
        AddTQDCharacteristic(tqdStart, tqdEnd, ismsTQD, tqdChar, characteristic)
        AddAnnotation(curEle, characteristic)
        ' Each item starts with two fresh results, ceresult for DE and ceresult1 for QD, with the
        ' same characteristic and remark.
        For Each itemstr As String In itemCollectionADC
            ' collRemarkCheck is recreated for each item, so remark numbers collected for one item
            ' do not carry into the next. GetDedectionsCheckContent and the side formwork remark
            ' loop write into it.
            Dim collRemarkCheck As New Collection '放返回的备注

            ' GetRemark is called once for each result, so the two remark strings start equal but
            ' are held separately; the TFWY items append to both in turn.
            Dim ceresult As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemstr)}
            Dim ceresult1 As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemstr)}
            Select Case itemstr
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9284)
                    Dim jclFM As Double = 0
                    If Not fcSolidSideFace Is Nothing Then
                        ' Multiplying by 0.3048² converts ft² to m²; for example, 10 ft² becomes
                        ' 0.929 m². With no side face, the result is 0.
                        jclFM = fcSolidSideFace.Area * 0.3048 * 0.3048
                    End If
                    ' The formula is a fixed prefix followed by the area as formatted by CTDbl.
                    ceresult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9460) & CTDbl(jclFM)
                    ceresult.result = jclFM
                    '增加规则检查返回信息
                    GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)

                    ' Collection.Add with a key throws when that key already exists. Each item
                    ' name can therefore be added only once per collection, and a repeated name in
                    ' itemCollectionADC would stop the whole calculation.
                    calcResultColl.Add(ceresult, itemstr)
                    ' Both collections get the same object, so DE and QD report one identical side
                    ' face area.
                    calcResultColl1.Add(ceresult, itemstr)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9296), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8086)
                    ' With isQDDERule off, this item adds no entry to either collection.
                    If PubModule.isQDDERule = True Then
                        Dim lendeArr As ArrayList = Nothing
                        Dim lenqdArr As ArrayList = Nothing
                        ' On True only the DE rule list is used and one result object goes into
                        ' both collections. The two entries are the same object, so changing one
                        ' changes the other.
                        If GetUserDefineRule(currentMajor, itemstr, lendeArr, lenqdArr) Then
                            ' CalcJclLen fills the passed result from the beam length, the rule
                            ' list and jcltotalVol.
                            CalcJclLen(m_jcl, lendeArr, jcltotalVol, ceresult, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        Else
                            CalcJclLen(m_jcl, lendeArr, jcltotalVol, ceresult, itemstr)
                            ' The QD result goes into ceresult1, the separate object made at the
                            ' top of the loop, so the two sides can differ.
                            CalcJclLen(m_jcl, lenqdArr, jcltotalVol, ceresult1, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult1, itemstr)
                        End If

                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8152)
                    ' The TQD remark is added to both results before the reset on the next line.
                    ' That reset touches only formula and result, so the remark survives it.
                    AddTQDRemark(tqdStart, tqdEnd, ismsTQD, tqdChar, ceresult, ceresult1)
                    ' The result is reset first, so a path that calculates nothing still reports
                    ' zero and an empty formula.
                    ceresult.formula = "" : ceresult.result = 0
                    If PubModule.isQDDERule = True Then
                        Dim volDeArr As ArrayList = Nothing
                        Dim volQDArr As ArrayList = Nothing
                        If GetUserDefineRule(currentMajor, itemstr, volDeArr, volQDArr) = True Then
                            ' GroupSolid and uniSolid are one object passed twice, so CalcJclVol
                            ' sees the same geometry through both parameters. isRectJcl and
                            ' jcltotalVol come from the setup before the loop.
                            CalcJclVol(GroupSolid, uniSolid, m_jcl, isRectJcl, volDeArr, jcltotalVol, ceresult, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        Else
                            CalcJclVol(GroupSolid, uniSolid, m_jcl, isRectJcl, volDeArr, jcltotalVol, ceresult, itemstr)
                            CalcJclVol(GroupSolid, uniSolid, m_jcl, isRectJcl, volQDArr, jcltotalVol, ceresult1, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult1, itemstr)
                        End If

                    Else
                        ' Without isQDDERule, the reset result (zero with an empty formula) goes
                        ' into both collections together with the check content.
                        GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                    End If

                ' This item follows the same flow as the preceding volume item, but no TQD remark
                ' is added to either result.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8166)
                    ceresult.formula = "" : ceresult.result = 0
                    If PubModule.isQDDERule = True Then
                        Dim volDeArr As ArrayList = Nothing
                        Dim volQDArr As ArrayList = Nothing
                        If GetUserDefineRule(currentMajor, itemstr, volDeArr, volQDArr) = True Then
                            CalcJclVol(GroupSolid, uniSolid, m_jcl, isRectJcl, volDeArr, jcltotalVol, ceresult, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        Else
                            CalcJclVol(GroupSolid, uniSolid, m_jcl, isRectJcl, volDeArr, jcltotalVol, ceresult, itemstr)
                            CalcJclVol(GroupSolid, uniSolid, m_jcl, isRectJcl, volQDArr, jcltotalVol, ceresult1, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult1, itemstr)
                        End If

                    Else
                        GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9304), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8184)
                    ' Items not in needAddItems produce no entry in either collection.
                    If needAddItems.Contains(itemstr) Then '新增的项
                        If PubModule.isQDDERule = True Then
                            Dim areaDeArr As ArrayList = Nothing
                            Dim areaQDArr As ArrayList = Nothing
                            If GetUserDefineRule(currentMajor, itemstr, areaDeArr, areaQDArr) = True Then
                                ' On the shared-rule path, one CalcJclArea call serves both
                                ' collections. It takes the module faces, the side faces in
                                ' sidefacearr0, the formwork faces in sidefacearr2 and the three
                                ' collections of intersecting beams.
                                CalcJclArea(GroupSolid, JclModuleFaces, sidefacearr0, sidefacearr2, m_jcl, isRectJcl, areaDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult, itemstr)
                            Else
                                CalcJclArea(GroupSolid, JclModuleFaces, sidefacearr0, sidefacearr2, m_jcl, isRectJcl, areaDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                CalcJclArea(GroupSolid, JclModuleFaces, sidefacearr0, sidefacearr2, m_jcl, isRectJcl, areaQDArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult1, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult1, itemstr)
                            End If

                        Else
                            ' For this item the check content is read from the module faces rather
                            ' than from the element.
                            GetDedectionsCheckContent(JclModuleFaces, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        End If

                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9328), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9352)
                    If needAddItems.Contains(itemstr) Then
                        ' This item tests PubModule.IsUserDefineRule instead of isQDDERule. When
                        ' that flag is off, no deduction is calculated and the result keeps its
                        ' starting values; only the check content is gathered before both
                        ' collections receive the same object.
                        If PubModule.IsUserDefineRule Then
                            ' Only the neighbour categories named in the rule list are searched.
                            ' Unlisted categories stay Nothing in curJclIntersect, so they add no
                            ' deduction.
                            Dim rulelist As ArrayList = GetUserDefineRule(currentMajor, itemstr)
                            Dim curJclIntersect As New JCLInterElem
                            ' A Nothing or empty rule list leaves curJclIntersect as newly
                            ' created. The cover-area calls below still run, but they receive no
                            ' neighbour collections from this filter.
                            If Not rulelist Is Nothing AndAlso rulelist.Count > 0 Then
                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                                    curJclIntersect.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                                End If

                                ' Either of two rule names switches on the same DLJC search, and a
                                ' list holding both still filters colDLJC only once.
                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse
                                    rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                                    curJclIntersect.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                                End If

                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then
                                    curJclIntersect.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                End If

                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8316)) Then
                                    curJclIntersect.colInterDBHJD = FilterIntersectElement(curEle, colDBHJD, True)
                                End If

                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                                    curJclIntersect.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                                End If

                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then
                                    curJclIntersect.colInterPole = FilterIntersectElement(curEle, colPole, True)
                                End If
                                ' The beam rule filters the three collections already prepared by
                                ' GetVolumeIntersectJCL rather than colJCL, and fills three fields
                                ' from them.
                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                                    curJclIntersect.colInterJCL1 = FilterIntersectElement(curEle, jclIntercolJCL1, True)
                                    curJclIntersect.colInterJCL2 = FilterIntersectElement(curEle, jclIntercolJCL2, True)
                                    curJclIntersect.colBottomCrossJcl = FilterIntersectElement(curEle, jclIntercolJCL, True)
                                End If

                                ' As with DLJC, either of two rule names enables one TXJC search
                                ' over colTXJC.
                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse
                                    rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                                    curJclIntersect.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                                End If

                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7626)) Then
                                    ' colDc2 here and colZM1 below come from class state, not from
                                    ' the cushion and ZM collections gathered earlier in this
                                    ' method.
                                    curJclIntersect.colInterDC = FilterIntersectElement(curEle, colDc2, True)
                                End If

                                If rulelist.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7656)) Then
                                    curJclIntersect.colInterZM = FilterIntersectElement(curEle, colZM1, True)
                                End If

                            End If
                            Dim lstUnionDc As New Collection
                            Dim lstUnionZM As New Collection
                            Dim hasDec As Boolean = False
                            ' The cover-area call takes the beam solid, the module faces and the
                            ' selected neighbours. It also receives colModuleInfo,
                            ' colInterModuleInfo, lstUnionDc, lstUnionZM and hasDec, which the
                            ' steps below read.
                            colCalcModuleinfo = GetIndependentFoundationCoverArea(curEle, GroupSolid, JclModuleFaces, curJclIntersect, colModuleInfo, colInterModuleInfo, lstUnionDc, lstUnionZM, itemstr, hasDec)
                            ' When hasDec is set, the first result is replaced by a second pass on
                            ' the solid from CreationClass.CreateGirderSolid.
                            If hasDec Then
                                Dim girSolid = CreationClass.CreateGirderSolid(curEle)
                                ' The second pass reuses lstUnionDc and lstUnionZM and does not
                                ' clear them here. Entries from the first pass therefore remain
                                ' for the second pass and for the remark loop below.
                                colCalcModuleinfo = GetIndependentFoundationCoverArea2(curEle, girSolid, JclModuleFaces, curJclIntersect, colModuleInfo, colInterModuleInfo, lstUnionDc, lstUnionZM, itemstr)
                            End If
                            ' GetSideModuleInfo combines the cover-area result with colModuleInfo
                            ' to produce the deduction totals used by the formula and the result
                            ' below.
                            interModuleInfo = GetSideModuleInfo(colCalcModuleinfo, colModuleInfo)
                            ' The formula text alternates fixed labels with values: the height in
                            ' metres, the length, then the deduction totals, each formatted by
                            ' CTDbl.
                            ceresult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5776) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9022) & CTDbl(m_jcl) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7918) & CTDbl(interModuleInfo.interHJDModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) & CTDbl(interModuleInfo.interMtjModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(interModuleInfo.interDlctModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) & CTDbl(interModuleInfo.interZDModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(interModuleInfo.interJsjModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(interModuleInfo.interPoleModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(interModuleInfo.interJCLModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) & CTDbl(interModuleInfo.interTXJCModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7678) & CTDbl(interModuleInfo.interTXJCModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7890) & CTDbl(interModuleInfo.interDcModule)
                            ' The result is two sides of height × length, less every deduction.
                            ' Example: height 600 mm and length 5 m give 0.6 × 2 × 5 = 6 m² before
                            ' deductions.
                            ceresult.result = height / 1000 * 2 * m_jcl - interModuleInfo.interHJDModule - interModuleInfo.interMtjModule _
                                    - interModuleInfo.interDlctModule - interModuleInfo.interZDModule - interModuleInfo.interJsjModule _
                                    - interModuleInfo.interJCLModule - interModuleInfo.interTXJCModule - interModuleInfo.interDcModule _
                                    - interModuleInfo.interZJModule - interModuleInfo.interPoleModule
                            ' Entries are read as Integer, so lstUnionDc must hold numbers. They
                            ' join the remark list that GetDedectionsCheckContent receives next.
                            For Each combitem As Integer In lstUnionDc
                                ' Entries are keyed by the number's text, so an entry already in
                                ' the remark list is not added twice.
                                If Not collRemarkCheck.Contains(combitem) Then collRemarkCheck.Add(combitem, combitem.ToString)
                            Next
                        End If
                        '增加规则检查返回信息
                        GetDedectionsCheckContent(sidefacearr0, collRemarkCheck, CurType, itemstr, ceresult)
                        ' This Add runs whether or not the rule branch ran, so once the item is in
                        ' needAddItems it always gets an entry.
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9168)
                    Dim tqdsTART1 As Integer = -1, tQDeND1 As Integer = -1
                    Dim ismmsTQD1 As Boolean = False
                    Dim zhanbu1 As String, tqdChar1 As String = ""
                    ' This item needs at least one cushion. Its TQD is read from the first cushion
                    ' only.
                    If Not fDcDbs Is Nothing AndAlso fDcDbs.Count > 0 Then
                        zhanbu1 = String.Empty
                        ' The cushion's TQD is read with a different lookup key from the beam's at
                        ' the top of the method. Its values are kept in separate variables, so the
                        ' beam's TQD values stay untouched.
                        GetTQD(fDcDbs.Item(1), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7424), tqdsTART1, tQDeND1, zhanbu1, tqdChar1)
                        ismmsTQD1 = IsMs(zhanbu1)
                    Else
                        '增加规则检查返回信息
                        GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                        Continue For
                    End If
                    ' Unlike the beam volume item, formula and result are not reset here; they
                    ' keep the values the new CalcResult started with until CalcJclDcVol fills
                    ' them.
                    AddTQDRemark(tqdsTART1, tQDeND1, ismmsTQD1, tqdChar1, ceresult, ceresult1)
                    If PubModule.isQDDERule = True Then
                        Dim volDeArr As ArrayList = Nothing
                        Dim volQDArr As ArrayList = Nothing
                        If GetUserDefineRule(currentMajor, itemstr, volDeArr, volQDArr) = True Then
                            ' CalcJclDcVol receives the cushion list, their union, the total
                            ' cushion area, fDbChenceng and the cushion intersections gathered
                            ' before the loop.
                            CalcJclDcVol(fDcDbs, UnionDcSolid, totalDcArea, fDbChenceng, volDeArr, dcIntersectColl, ceresult, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        Else
                            CalcJclDcVol(fDcDbs, UnionDcSolid, totalDcArea, fDbChenceng, volDeArr, dcIntersectColl, ceresult, itemstr)
                            CalcJclDcVol(fDcDbs, UnionDcSolid, totalDcArea, fDbChenceng, volQDArr, dcIntersectColl, ceresult1, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult1, itemstr)
                        End If


                    Else
                        ' Without isQDDERule, the check content is read from the union of the
                        ' cushions.
                        GetDedectionsCheckContent(UnionDcSolid, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                    End If


                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9376)

                    ' This is the same guard as the item above, written as Count <= 0, and this
                    ' item adds no TQD remark.
                    If fDcDbs Is Nothing OrElse fDcDbs.Count <= 0 Then
                        GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                        Continue For
                    End If
                    If PubModule.isQDDERule = True Then
                        Dim volDeArr As ArrayList = Nothing
                        Dim volQDArr As ArrayList = Nothing
                        If GetUserDefineRule(currentMajor, itemstr, volDeArr, volQDArr) = True Then
                            CalcJclDcVol(fDcDbs, UnionDcSolid, totalDcArea, fDbChenceng, volDeArr, dcIntersectColl, ceresult, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        Else
                            CalcJclDcVol(fDcDbs, UnionDcSolid, totalDcArea, fDbChenceng, volDeArr, dcIntersectColl, ceresult, itemstr)
                            CalcJclDcVol(fDcDbs, UnionDcSolid, totalDcArea, fDbChenceng, volQDArr, dcIntersectColl, ceresult1, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult1, itemstr)
                        End If


                    Else
                        GetDedectionsCheckContent(UnionDcSolid, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                    End If


                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9398)

                    If needAddItems.Contains(itemstr) Then '新增的项

                        ' This item needs both an entry in needAddItems and at least one cushion.
                        ' If the first is missing it adds nothing; if the second is missing it
                        ' adds the unfilled result.
                        If fDcDbs Is Nothing OrElse fDcDbs.Count = 0 Then
                            GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If
                        If PubModule.isQDDERule = True Then
                            Dim volDeArr As ArrayList = Nothing
                            Dim volQDArr As ArrayList = Nothing
                            If GetUserDefineRule(currentMajor, itemstr, volDeArr, volQDArr) = True Then
                                ' CalcJclDcArea uses faceDc and JclDc as chosen before the loop
                                ' (the single-cushion solid or the union), together with
                                ' dcComonArea.
                                CalcJclDcArea(fDcDbs, faceDc, JclDc, dcComonArea, fDbChenceng, volDeArr, ceresult, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult, itemstr)
                            Else
                                CalcJclDcArea(fDcDbs, faceDc, JclDc, dcComonArea, fDbChenceng, volDeArr, ceresult, itemstr)
                                CalcJclDcArea(fDcDbs, faceDc, JclDc, dcComonArea, fDbChenceng, volQDArr, ceresult1, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult1, itemstr)
                            End If
                        Else
                            GetDedectionsCheckContent(JclDc, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        End If
                    End If

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9154)
                    ' With no ZM, only the check content is recorded.
                    If zmCount = 0 Then
                        GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                        Continue For
                    End If
                    ' jcZMjsgc accumulates the curve length of the ZM elements, in metres.
                    Dim jcZMjsgc As Double = 0
                    If Not colZM Is Nothing AndAlso colZM.Count > 0 Then

                        ' Only ZM elements placed along a curve contribute here, and their lengths
                        ' are converted from feet to metres.
                        For Each zm As Element In colZM
                            If TypeOf zm.Location Is LocationCurve Then
                                ' For example, ZM curves of 10 ft and 5 ft give 15 × 0.3048 =
                                ' 4.572 m. A ZM element without a LocationCurve adds nothing.
                                jcZMjsgc += CType(zm.Location, LocationCurve).Curve.Length * 0.3048
                            End If
                        Next
                    End If

                    If PubModule.isQDDERule = True Then
                        Dim volDeArr As ArrayList = Nothing
                        Dim volQDArr As ArrayList = Nothing
                        If GetUserDefineRule(currentMajor, itemstr, volDeArr, volQDArr) = True Then
                            ' CalcJclZmVol takes the ZM list, their solid, zmHeight and zmCount,
                            ' and the crossing ZM elements gathered by GetIntersectZm.
                            CalcJclZmVol(colZM, JclZmSolid, zmHeight, zmCount, volDeArr, colInterZM2, ceresult, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        Else
                            CalcJclZmVol(colZM, JclZmSolid, zmHeight, zmCount, volDeArr, colInterZM2, ceresult, itemstr)
                            CalcJclZmVol(colZM, JclZmSolid, zmHeight, zmCount, volQDArr, colInterZM2, ceresult1, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult1, itemstr)
                        End If


                    Else
                        GetDedectionsCheckContent(JclZmSolid, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7958)
                    If needAddItems.Contains(itemstr) Then '新增的项
                        ' This check comes only after needAddItems. Zero or fewer ZM elements
                        ' record the unfilled result and skip the calculation.
                        If zmCount <= 0 Then
                            GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If

                        If PubModule.isQDDERule = True Then
                            Dim areaDeArr As ArrayList = Nothing
                            Dim areaQDArr As ArrayList = Nothing
                            If GetUserDefineRule(currentMajor, itemstr, areaDeArr, areaQDArr) = True Then
                                ' CalcJclZmArea works from the beam's solid, its module faces and
                                ' the three intersecting-beam collections, not from JclZmSolid.
                                CalcJclZmArea(GroupSolid, JclModuleFaces, m_jcl, areaDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult, itemstr)
                            Else
                                CalcJclZmArea(GroupSolid, JclModuleFaces, m_jcl, areaDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                CalcJclZmArea(GroupSolid, JclModuleFaces, m_jcl, areaQDArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult1, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult1, itemstr)
                            End If

                        Else
                            ' With isQDDERule off, the check content is taken from JclDc, the
                            ' cushion faces prepared before the loop.
                            GetDedectionsCheckContent(JclDc, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        End If

                    End If
                ' The side faces are passed as both face arguments and the third is Nothing, so
                ' only the side faces are measured.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8752), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8766)
                    If needAddItems.Contains(itemstr) Then '新增的项
                        If PubModule.isQDDERule = True Then
                            Dim areaDeArr As ArrayList = Nothing
                            Dim areaQDArr As ArrayList = Nothing
                            If GetUserDefineRule(currentMajor, itemstr, areaDeArr, areaQDArr) = True Then
                                CalcJclArea(GroupSolid, sidefacearr0, sidefacearr0, Nothing, m_jcl, isRectJcl, areaDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult, itemstr)
                            Else
                                CalcJclArea(GroupSolid, sidefacearr0, sidefacearr0, Nothing, m_jcl, isRectJcl, areaDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                CalcJclArea(GroupSolid, sidefacearr0, sidefacearr0, Nothing, m_jcl, isRectJcl, areaQDArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult1, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult1, itemstr)
                            End If
                        Else
                            GetDedectionsCheckContent(sidefacearr0, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        End If
                    End If

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8782)
                    If needAddItems.Contains(itemstr) Then '新增的项
                        If PubModule.isQDDERule = True Then
                            Dim areaDeArr As ArrayList = Nothing
                            Dim areaQDArr As ArrayList = Nothing
                            If GetUserDefineRule(currentMajor, itemstr, areaDeArr, areaQDArr) = True Then
                                ' CalcJclSideAndBottomArea gets the whole module face array,
                                ' whereas the bottom-only item further down uses sidefacearr1.
                                CalcJclSideAndBottomArea(GroupSolid, JclModuleFaces, m_jcl, isRectJcl, areaDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult, itemstr)
                            Else
                                CalcJclSideAndBottomArea(GroupSolid, JclModuleFaces, m_jcl, isRectJcl, areaDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                CalcJclSideAndBottomArea(GroupSolid, JclModuleFaces, m_jcl, isRectJcl, areaQDArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult1, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult1, itemstr)
                            End If
                        Else
                            GetDedectionsCheckContent(JclModuleFaces, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        End If
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8796)

                    If needAddItems.Contains(itemstr) Then '新增的项
                        ' Both results are still unfilled here. Each collection therefore gets an
                        ' entry holding only characteristic and remark.
                        If Not needupFace Then
                            calcResultColl.Add(ceresult1, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If
                        ' For this item, each collection entry is itself a Collection of results
                        ' keyed by the second value of each pair, not a single CalcResult.
                        Dim colFsxsQd As New Collection
                        Dim colFsxsDe As New Collection

                        If PubModule.isQDDERule = True Then
                            Dim fsxsDeArr As ArrayList = Nothing
                            Dim fsxsQdArr As ArrayList = Nothing
                            Dim temp8 As Collection = Nothing
                            Dim temp9 As Collection = Nothing
                            ' temp8 (DE) and temp9 (QD) are flat lists of pairs. Each odd position
                            ' holds the value passed to the calculation and the next position
                            ' holds the key for the stored entry. Both lists must be set and have
                            ' an even count, because reading Item(k1 + 1) past the end throws.
                            ' Example: four items give k1 = 1 and 3, with the keys at positions 2
                            ' and 4.
                            GetItemAddValue(CurType, itemstr, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8922), temp8, temp9)
                            If GetUserDefineRule(currentMajor, itemstr, fsxsDeArr, fsxsQdArr) = True Then
                                ' One cache serves both lists here because the DE and QD rules
                                ' coincide. A value already computed for DE is reused for QD
                                ' instead of being recalculated.
                                Dim calcFsxsColl As New Collection
                                If temp8.Count > 0 Then
                                    For k1 = 1 To temp8.Count Step 2
                                        If calcFsxsColl.Contains(temp8.Item(k1)) Then
                                            ceresult1 = calcFsxsColl.Item(temp8.Item(k1))
                                            ' A copy is stored because ceresult1 is reused and
                                            ' overwritten for the next pair.
                                            colFsxsDe.Add(ceresult1.Copy, temp8.Item(k1 + 1))
                                        Else
                                            ' The pair's first value is converted to Double here.
                                            ' A value that does not convert throws and stops the
                                            ' whole calculation.
                                            Dim tmp9d As Double = temp8.Item(k1)
                                            CalcJclFSXS(GroupSolid, uniSolid, tmp9d, fsxsDeArr, jcltotalVol, ceresult1, itemstr)
                                            colFsxsDe.Add(ceresult1.Copy, temp8.Item(k1 + 1))
                                            ' The cache key is the value itself, so two pairs with
                                            ' the same value share one calculation. For example,
                                            ' values 0.5 and 0.5 with keys P and Q run CalcJclFSXS
                                            ' once and store two copies. Two pairs with the same
                                            ' key, however, would throw on the output Add.
                                            calcFsxsColl.Add(ceresult1.Copy, temp8.Item(k1))
                                        End If
                                    Next
                                End If
                                If temp9.Count > 0 Then
                                    For k1 = 1 To temp9.Count Step 2
                                        If calcFsxsColl.Contains(temp9.Item(k1)) Then
                                            ceresult = calcFsxsColl.Item(temp9.Item(k1))
                                            colFsxsQd.Add(ceresult.Copy, temp9.Item(k1 + 1))
                                        Else
                                            Dim tmp9d As Double = temp9.Item(k1)
                                            ' A QD value not yet cached is calculated with the QD
                                            ' rule list into ceresult and is then cached under
                                            ' that value as well.
                                            CalcJclFSXS(GroupSolid, uniSolid, tmp9d, fsxsQdArr, jcltotalVol, ceresult, itemstr)
                                            colFsxsQd.Add(ceresult.Copy, temp9.Item(k1 + 1))
                                            calcFsxsColl.Add(ceresult.Copy, temp9.Item(k1))
                                        End If
                                    Next
                                End If
                                ' Both pair collections are stored, and Continue For skips the
                                ' separate-rule path below.
                                calcResultColl.Add(colFsxsDe, itemstr)
                                calcResultColl1.Add(colFsxsQd, itemstr)
                                Continue For
                            End If
                            ' Separate caches are used here because the DE and QD rules differ,
                            ' and the same value can give a different result under each.
                            Dim calcDeColl As New Collection
                            If temp8.Count > 0 Then
                                For k1 = 1 To temp8.Count Step 2
                                    If calcDeColl.Contains(temp8.Item(k1)) Then
                                        ceresult1 = calcDeColl.Item(temp8.Item(k1))
                                        colFsxsDe.Add(ceresult1.Copy, temp8.Item(k1 + 1))
                                    Else
                                        Dim tmp9d As Double = temp8.Item(k1)
                                        ' The DE loop uses ceresult1 as its working object and the
                                        ' QD loop uses ceresult. Only the copies stored in
                                        ' colFsxsDe and colFsxsQd reach the output.
                                        CalcJclFSXS(GroupSolid, uniSolid, tmp9d, fsxsDeArr, jcltotalVol, ceresult1, itemstr)
                                        colFsxsDe.Add(ceresult1.Copy, temp8.Item(k1 + 1))
                                        calcDeColl.Add(ceresult1.Copy, temp8.Item(k1))
                                    End If
                                Next
                            End If
                            Dim calcQdColl As New Collection
                            If temp9.Count > 0 Then
                                For k1 = 1 To temp9.Count Step 2
                                    If calcQdColl.Contains(temp9.Item(k1)) Then
                                        ceresult = calcQdColl.Item(temp9.Item(k1))
                                        colFsxsQd.Add(ceresult.Copy, temp9.Item(k1 + 1))
                                    Else
                                        Dim tmp9d As Double = temp9.Item(k1)
                                        CalcJclFSXS(GroupSolid, uniSolid, tmp9d, fsxsQdArr, jcltotalVol, ceresult, itemstr)
                                        colFsxsQd.Add(ceresult.Copy, temp9.Item(k1 + 1))
                                        calcQdColl.Add(ceresult.Copy, temp9.Item(k1))
                                    End If
                                Next
                            End If
                            calcResultColl.Add(colFsxsDe, itemstr)
                            calcResultColl1.Add(colFsxsQd, itemstr)
                            Continue For
                        End If
                        ' With isQDDERule off, both collections receive the same empty collection.
                        calcResultColl.Add(colFsxsDe, itemstr)
                        calcResultColl1.Add(colFsxsDe, itemstr)
                    End If

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8816)
                    If needAddItems.Contains(itemstr) Then '新增的项
                        Dim jsjHeightDe As Double = 0
                        Dim jsjHeightQd As Double = 0
                        Dim conditionName As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8934)
                        ' GetConditionValue fills one threshold for DE and one for QD from the
                        ' named condition. Both start at 0, so a threshold left unfilled lets any
                        ' positive height pass the test below.
                        GetConditionValue(conditionName, jsjHeightDe, jsjHeightQd)
                        If PubModule.isQDDERule = True Then
                            Dim jsjDeArr As ArrayList = Nothing
                            Dim jsjQdArr As ArrayList = Nothing
                            ' GetUserDefineRule is the left operand of AndAlso, so it always runs.
                            ' Both rule lists are filled even when the two heights differ and the
                            ' separate path below is taken.
                            If GetUserDefineRule(currentMajor, itemstr, jsjDeArr, jsjQdArr) = True AndAlso jsjHeightDe = jsjHeightQd Then
                                ' Condition heights are in metres and height is in millimetres.
                                ' With a threshold of 0.5, only beams taller than 500 mm get a
                                ' calculated value; the others keep the empty result.
                                If height > jsjHeightDe * 1000 Then
                                    ' jsjLen starts as a copy of m_jcl and is passed to
                                    ' GetJsjFaceArray and then to CalcJclQZJSJ alongside m_jcl. If
                                    ' the face step changes its length argument, only the copy
                                    ' changes, and later items still see the original m_jcl.
                                    Dim jsjLen As Double = m_jcl
                                    Dim jsjFaces As FaceArray = GetJsjFaceArray(GroupSolid, JclModuleFaces, jsjHeightDe, jsjLen)
                                    CalcJclQZJSJ(GroupSolid, jsjFaces, m_jcl, jsjLen, jsjDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                End If
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult, itemstr)
                                Continue For
                            End If
                            ' On the separate path, DE and QD each test their own threshold. For
                            ' example, thresholds of 0.5 and 0.8 with a 600 mm beam calculate DE
                            ' and leave QD unfilled.
                            If height > jsjHeightDe * 1000 Then
                                Dim jsjLen1 As Double = m_jcl
                                Dim jsjFaces1 As FaceArray = GetJsjFaceArray(GroupSolid, JclModuleFaces, jsjHeightDe, jsjLen1)
                                CalcJclQZJSJ(GroupSolid, jsjFaces1, m_jcl, jsjLen1, jsjDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                            End If
                            If height > jsjHeightQd * 1000 Then
                                Dim jsjLen2 As Double = m_jcl
                                Dim jsjFaces2 As FaceArray = GetJsjFaceArray(GroupSolid, JclModuleFaces, jsjHeightQd, jsjLen2)
                                CalcJclQZJSJ(GroupSolid, jsjFaces2, m_jcl, jsjLen2, jsjQdArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult1, itemstr)
                            End If
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult1, itemstr)
                            Continue For
                        End If
                        ' With isQDDERule off, this item records only the check content read from
                        ' the module faces.
                        GetDedectionsCheckContent(JclModuleFaces, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8830)
                    If needAddItems.Contains(itemstr) Then '新增的项
                        If PubModule.isQDDERule = True Then
                            Dim bottomDeArr As ArrayList = Nothing
                            Dim bottomQdArr As ArrayList = Nothing
                            If GetUserDefineRule(currentMajor, itemstr, bottomDeArr, bottomQdArr) = True Then
                                ' Only sidefacearr1, the bottom faces split off by
                                ' GetJCLModuleFaces, is measured here.
                                CalcJclBottomArea(GroupSolid, sidefacearr1, m_jcl, isRectJcl, bottomDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult, itemstr)
                            Else
                                CalcJclBottomArea(GroupSolid, sidefacearr1, m_jcl, isRectJcl, bottomDeArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult, itemstr)
                                CalcJclBottomArea(GroupSolid, sidefacearr1, m_jcl, isRectJcl, bottomQdArr, jclIntercolJCL1, jclIntercolJCL2, jclIntercolJCL, ceresult1, itemstr)
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult1, itemstr)
                            End If
                        Else
                            GetDedectionsCheckContent(sidefacearr1, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                        End If
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9416), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9186)
                    ' Without a ground layer element, only the check content is recorded and the
                    ' item is skipped.
                    If fDh Is Nothing Then
                        GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                        Continue For
                    End If
                    ceresult.formula = ""
                    ceresult.result = 0

                    ' This is called before either path, so whatever it records for curEle is in
                    ' place for the slab calculations; the slab bottom item calls it again.
                    GetFoundationTfqpHeight(curEle)
                    If PubModule.isQDDERule = True Then

                        Dim k9k0def As ArrayList = Nothing
                        Dim k9k0qd As ArrayList = Nothing
                        ' A single shared calculation runs only when the user rule returns True
                        ' and both DaZhuangPD methods have the same mode. The DE outputs are then
                        ' copied to the QD variables, so the later backfill item that reads the QD
                        ' twins gets the same numbers.
                        If GetUserDefineRule(currentMajor, itemstr, k9k0def, k9k0qd) = True AndAlso DaZhuangPDMethod.mode = DaZhuangPDMethodQD.mode Then
                            ' Besides returning the volume, the call receives required_jcl, FDbLs
                            ' and colInterDc. The backfill item passes these same variables back
                            ' in, so what this call leaves in them becomes that item's input.
                            tfVol = CalcJclDETFVol(BoundryTFSolid, thick, DmcHeight, changTF, TFvct, TFLIntersect, k9k0def, DaZhuangPDMethod.mode, ceresult, required_jcl, FDbLs, colInterDc, itemstr, fDh)
                            ' These four assignments keep tfVolQD, FDbZM, colInterYMT and
                            ' required_jclQD in step for the backfill item. Without them its QD
                            ' calculation would receive zero and empty inputs.
                            tfVolQD = tfVol
                            FDbZM = FDbLs
                            colInterYMT = colInterDc
                            required_jclQD = required_jcl
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If
                        ' On the separate path, the DE call writes the DE set, and the QD call
                        ' writes straight into the twins tfVolQD, required_jclQD, FDbZM and
                        ' colInterYMT, using the QD rule list and mode.
                        tfVol = CalcJclDETFVol(BoundryTFSolid, thick, DmcHeight, changTF, TFvct, TFLIntersect, k9k0def, DaZhuangPDMethod.mode, ceresult, required_jcl, FDbLs, colInterDc, itemstr, fDh)
                        tfVolQD = CalcJclDETFVol(BoundryTFSolid, thick, DmcHeight, changTF, TFvct, TFLIntersect, k9k0qd, DaZhuangPDMethodQD.mode, ceresult1, required_jclQD, FDbZM, colInterYMT, itemstr, fDh)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult1, itemstr)
                        Continue For
                    End If
                    ' Negative values are clamped only on this path. Values from the rule paths
                    ' are kept as returned.
                    If tfVol < 0 Then
                        tfVol = 0
                    End If
                    ' Here the check content is read from the ground layer's top-face solid.
                    GetDedectionsCheckContent(BoundryTFSolid, collRemarkCheck, CurType, itemstr, ceresult)
                    calcResultColl.Add(ceresult, itemstr)
                    calcResultColl1.Add(ceresult, itemstr)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9438), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9216)
                    If fDh Is Nothing Then
                        GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                        Continue For
                    End If
                    ceresult.formula = ""
                    ceresult.result = 0

                    GetFoundationTfqpHeight(curEle)
                    Dim tmpBoardBottomArea As GraphicsBlock = Nothing
                    If Not fDcDbs Is Nothing AndAlso fDcDbs.Count = 1 Then
                        ' With one cushion, the bottom area comes from that cushion; with none or
                        ' several, it comes from the beam's bottom face.
                        tmpBoardBottomArea = GetBoardBottomAreaObj(fDcDbs.Item(1))
                    Else
                        tmpBoardBottomArea = CalcGeometry2D.GetBottomFace(curEle)
                    End If

                    ' When there is no bottom area, this item gets no entry in either collection.
                    If tmpBoardBottomArea Is Nothing Then
                        Continue For
                    End If
                    ' CalcArea gives the bottom area that only CalcQDTFVol receives; the fallback
                    ' CalcJclDETFVol does not take it.
                    Dim BottomDmcArea As Double = tmpBoardBottomArea.CalcArea

                    If PubModule.isQDDERule = True Then

                        Dim a9a0def As ArrayList = Nothing
                        Dim a9a0qd As ArrayList = Nothing
                        If GetUserDefineRule(currentMajor, itemstr, a9a0def, a9a0qd) = True AndAlso DaZhuangPDMethod.mode = DaZhuangPDMethodQD.mode Then

                            If Not BoundryhttTFSolid Is Nothing Then
                                ' When the top-face boundary solid is available, CalcQDTFVol is
                                ' used. Otherwise the DE slab calculation of the slab volume item
                                ' is reused with this item's rule list and outputs.
                                tfpVol = CalcQDTFVol(fDh, BoundryhttTFSolid, tmpBoardBottomArea, BottomDmcArea, DmcHeight, TFLIntersect, a9a0def, ceresult, required_tfp, FDbListYMT, colInterTF, itemstr)
                            Else
                                tfpVol = CalcJclDETFVol(BoundryTFSolid, thick, DmcHeight, changTF, TFvct, TFLIntersect, a9a0def, DaZhuangPDMethod.mode, ceresult, required_tfp, FDbListYMT, colInterTF, itemstr, fDh)
                            End If

                            ' The DE results are mirrored into the QD twins here. The backfill
                            ' case passes tfpVolQD, required_tfpQD, FDbTF and colInterZM to its QD
                            ' calculation, and without these lines it would run on zero and
                            ' Nothing.
                            tfpVolQD = tfpVol
                            required_tfpQD = required_tfp
                            FDbTF = FDbListYMT
                            colInterZM = colInterTF

                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If

                        If Not BoundryhttTFSolid Is Nothing Then
                            tfpVol = CalcQDTFVol(fDh, BoundryhttTFSolid, tmpBoardBottomArea, BottomDmcArea, DmcHeight, TFLIntersect, a9a0def, ceresult, required_tfp, FDbListYMT, colInterTF, itemstr)
                            ' On the separate path, each side calls the same function with its own
                            ' rule list, result object and output variables.
                            tfpVolQD = CalcQDTFVol(fDh, BoundryhttTFSolid, tmpBoardBottomArea, BottomDmcArea, DmcHeight, TFLIntersect, a9a0qd, ceresult1, required_tfpQD, FDbTF, colInterZM, itemstr)
                        Else
                            tfpVol = CalcJclDETFVol(BoundryTFSolid, thick, DmcHeight, changTF, TFvct, TFLIntersect, a9a0def, DaZhuangPDMethod.mode, ceresult, required_tfp, FDbListYMT, colInterTF, itemstr, fDh)
                            tfpVolQD = CalcJclDETFVol(BoundryTFSolid, thick, DmcHeight, changTF, TFvct, TFLIntersect, a9a0qd, DaZhuangPDMethodQD.mode, ceresult1, required_tfpQD, FDbTF, colInterZM, itemstr, fDh)
                        End If
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult1, itemstr)
                        Continue For
                    End If
                    If tfpVol < 0 Then
                        tfpVol = 0
                    End If
                    ' Without isQDDERule, the result reset above (zero with an empty formula) goes
                    ' into both collections.
                    calcResultColl.Add(ceresult, itemstr)
                    calcResultColl1.Add(ceresult, itemstr)
                ' This item reads tfpVol, required_tfp, FDbListYMT and colInterTF, plus their QD
                ' twins, from the slab bottom volume item. It must come after that item in
                ' itemCollectionADC.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8882), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8602)
                    If needAddItems.Contains(itemstr) Then '新增的项
                        If fDh Is Nothing Then
                            GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If
                        Dim tmpBoardBottomArea As GraphicsBlock = Nothing
                        If Not fDcDbs Is Nothing AndAlso fDcDbs.Count = 1 Then
                            ' This is the same area choice as the slab bottom item. If the two
                            ' choices differed, the backfill would rest on a different bottom area
                            ' from the one the slab bottom volume used.
                            tmpBoardBottomArea = GetBoardBottomAreaObj(fDcDbs.Item(1))
                        Else
                            tmpBoardBottomArea = CalcGeometry2D.GetBottomFace(curEle)
                        End If
                        If tmpBoardBottomArea Is Nothing Then
                            ' When there is no bottom area, this item gets no entry in either
                            ' collection.
                            Continue For
                        End If


                        If PubModule.isQDDERule = True Then
                            Dim ababdef As ArrayList = Nothing
                            Dim ababqd As ArrayList = Nothing
                            If GetUserDefineRule(currentMajor, itemstr, ababdef, ababqd) = True AndAlso DaZhuangPDMethod.mode = DaZhuangPDMethodQD.mode Then

                                If Not BoundryhttTFSolid Is Nothing Then
                                    ' tfpVol, required_tfp, FDbListYMT and colInterTF come from
                                    ' the slab bottom item. The choice between CalcQDHTTVol and
                                    ' CalcJclDEHTTVol uses the same test on BoundryhttTFSolid as
                                    ' that item, so both work on the same boundary.
                                    hjcVol1 = CalcQDHTTVol(fDh, tfpVol, BoundryhttTFSolid, tmpBoardBottomArea, DmcHeight, TFLIntersect, ababdef, required_tfp, FDbListYMT, colInterTF, ceresult, itemstr)
                                Else
                                    hjcVol1 = CalcJclDEHTTVol(fDh, tfpVol, BoundryTFSolid, DmcHeight, TFvct, TFLIntersect, ababdef, DaZhuangPDMethod.mode, required_tfp, FDbListYMT, colInterTF, ceresult, itemstr)
                                End If

                                ' hjcVol1QD mirrors the DE value, so the TFWY item that works on
                                ' tfpVolQD and hjcVol1QD gets the same backfill as the DE side.
                                hjcVol1QD = hjcVol1
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult, itemstr)
                                Continue For
                            Else
                                If Not BoundryhttTFSolid Is Nothing Then
                                    hjcVol1 = CalcQDHTTVol(fDh, tfpVol, BoundryhttTFSolid, tmpBoardBottomArea, DmcHeight, TFLIntersect, ababdef, required_tfp, FDbListYMT, colInterTF, ceresult, itemstr)
                                    ' The QD call reads the QD twins tfpVolQD, required_tfpQD,
                                    ' FDbTF and colInterZM left by the slab bottom item.
                                    hjcVol1QD = CalcQDHTTVol(fDh, tfpVolQD, BoundryhttTFSolid, tmpBoardBottomArea, DmcHeight, TFLIntersect, ababqd, required_tfpQD, FDbTF, colInterZM, ceresult1, itemstr)
                                Else
                                    hjcVol1 = CalcJclDEHTTVol(fDh, tfpVol, BoundryTFSolid, DmcHeight, TFvct, TFLIntersect, ababdef, DaZhuangPDMethod.mode, required_tfp, FDbListYMT, colInterTF, ceresult, itemstr)
                                    hjcVol1QD = CalcJclDEHTTVol(fDh, tfpVolQD, BoundryTFSolid, DmcHeight, TFvct, TFLIntersect, ababqd, DaZhuangPDMethodQD.mode, required_tfpQD, FDbTF, colInterZM, ceresult1, itemstr)
                                End If
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult1, itemstr)
                                Continue For
                            End If
                        Else
                            ' Without isQDDERule, no calculation runs. The clamp touches only
                            ' hjcVol1, and the entry added is the result as it was constructed.
                            If hjcVol1 < 0 Then
                                hjcVol1 = 0
                            End If
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If

                    End If
                ' This item reads tfVol, required_jcl, FDbLs and colInterDc, plus their QD twins,
                ' as left by the slab volume item for the same element. It must come after that
                ' item in itemCollectionADC.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8896), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8580)
                    If needAddItems.Contains(itemstr) Then '新增的项
                        If fDh Is Nothing Then
                            GetDedectionsCheckContent(curEle, collRemarkCheck, CurType, itemstr, ceresult)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If
                        If PubModule.isQDDERule = True Then
                            Dim httDeArr As ArrayList = Nothing
                            Dim httQdArr As ArrayList = Nothing
                            If GetUserDefineRule(currentMajor, itemstr, httDeArr, httQdArr) = True AndAlso DaZhuangPDMethod.mode = DaZhuangPDMethodQD.mode Then
                                ' The DE backfill reads tfVol, required_jcl, FDbLs and colInterDc
                                ' from the slab volume item. The result is mirrored into hjcVolQD
                                ' for the QD side of the TFWY item.
                                hjcVol = CalcJclDEHTTVol(fDh, tfVol, BoundryTFSolid, DmcHeight, TFvct, TFLIntersect, httDeArr, DaZhuangPDMethod.mode, required_jcl, FDbLs, colInterDc, ceresult, itemstr)
                                hjcVolQD = hjcVol
                                calcResultColl.Add(ceresult, itemstr)
                                calcResultColl1.Add(ceresult, itemstr)
                                Continue For
                            End If
                            hjcVol = CalcJclDEHTTVol(fDh, tfVol, BoundryTFSolid, DmcHeight, TFvct, TFLIntersect, httDeArr, DaZhuangPDMethod.mode, required_jcl, FDbLs, colInterDc, ceresult, itemstr)
                            ' The QD backfill reads the QD twins left by the slab volume item:
                            ' tfVolQD, required_jclQD, FDbZM and colInterYMT.
                            hjcVolQD = CalcJclDEHTTVol(fDh, tfVolQD, BoundryTFSolid, DmcHeight, TFvct, TFLIntersect, httQdArr, DaZhuangPDMethodQD.mode, required_jclQD, FDbZM, colInterYMT, ceresult1, itemstr)
                            calcResultColl.Add(ceresult, itemstr)
                            calcResultColl1.Add(ceresult1, itemstr)
                            Continue For
                        End If
                        If hjcVol < 0 Then
                            hjcVol = 0
                        End If
                        ' Without isQDDERule, only check content from BoundryTFSolid is gathered,
                        ' and the reset or starting result goes into both collections.
                        GetDedectionsCheckContent(BoundryTFSolid, collRemarkCheck, CurType, itemstr, ceresult)
                        calcResultColl.Add(ceresult, itemstr)
                        calcResultColl1.Add(ceresult, itemstr)
                    End If
                ' In TFWY, the DE pairs in temp8 use tfVol and hjcVol, and the QD pairs in temp9
                ' use tfVolQD and hjcVolQD. Those values come from the slab volume and backfill
                ' items earlier in the loop.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8910), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8626)
                    If needAddItems.Contains(itemstr) Then '新增的项
                        If fDh Is Nothing Then
                            ' Both results are still unfilled here. Each collection therefore gets
                            ' an entry holding only characteristic and remark.
                            calcResultColl.Add(ceresult1, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If

                        ' Only ceresult is reset here; ceresult1 keeps its starting values until
                        ' CalcTFWY fills it.
                        ceresult.formula = ""
                        ceresult.result = 0
                        Dim colpMtm As New Collection
                        Dim colCurTFWY2 As New Collection
                        ' Each remark piece is followed by the same fixed text, and ceresult and
                        ' ceresult1 receive the same pieces in the same order.
                        ceresult.remark += GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                        ceresult1.remark += GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                        ceresult.remark += GetWTFHW(DmcHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult1.remark += GetWTFHW(DmcHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult.remark += GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult.remark += GetTRLB(fDh) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult1.remark += GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult1.remark += GetTRLB(fDh) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                        If PubModule.isQDDERule = True Then
                            Dim daz1qd As ArrayList = Nothing
                            Dim daz1def As ArrayList = Nothing
                            GetUserDefineRule(currentMajor, itemstr, daz1qd, daz1def)
                            Dim temp8 As Collection = Nothing
                            Dim temp9 As Collection = Nothing
                            ' GetItemAddValue fills temp8 with DE pairs and temp9 with QD pairs,
                            ' each value followed by its key, in the same layout as the
                            ' CalcJclFSXS item but under a different lookup key.
                            GetItemAddValue(CurType, itemstr, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8956), temp8, temp9)
                            Dim calcQDColllde As New Collection
                            If temp8.Count > 0 Then
                                For k1 = 1 To temp8.Count Step 2
                                    ' Repeated values in temp8 reuse one CalcTFWY result through
                                    ' this cache. The QD loop keeps its own cache because its
                                    ' inputs are the QD volumes.
                                    If calcQDColllde.Contains(temp8.Item(k1)) Then
                                        ceresult1 = calcQDColllde.Item(temp8.Item(k1))
                                        colCurTFWY2.Add(ceresult1.Copy, temp8.Item(k1 + 1))
                                    Else
                                        Dim tmp9d As Double = temp8.Item(k1)
                                        ' CalcTFWY combines the slab volume, its backfill volume
                                        ' and the pair's value into ceresult1, which serves here
                                        ' as the DE working object.
                                        CalcTFWY(tfVol, hjcVol, tmp9d, ceresult1)
                                        colCurTFWY2.Add(ceresult1.Copy, temp8.Item(k1 + 1))
                                        calcQDColllde.Add(ceresult1.Copy, temp8.Item(k1))
                                    End If

                                Next
                            End If
                            Dim calcdefColllde As New Collection
                            If temp9.Count > 0 Then
                                For k1 = 1 To temp9.Count Step 2
                                    If calcdefColllde.Contains(temp9.Item(k1)) Then
                                        ceresult = calcdefColllde.Item(temp9.Item(k1))
                                        colpMtm.Add(ceresult.Copy, temp9.Item(k1 + 1))
                                    Else
                                        Dim tmp9d As Double = temp9.Item(k1)
                                        CalcTFWY(tfVolQD, hjcVolQD, tmp9d, ceresult)
                                        colpMtm.Add(ceresult.Copy, temp9.Item(k1 + 1))
                                        calcdefColllde.Add(ceresult.Copy, temp9.Item(k1))
                                    End If

                                Next
                            End If
                            ' AddResult receives both result collections together with the DE and
                            ' QD pair collections and the item name. On the path below, the pair
                            ' collections are added directly instead.
                            AddResult(calcResultColl, calcResultColl1, colCurTFWY2, colpMtm, itemstr)
                        Else
                            ' Without isQDDERule, no pairs are read, so both collections receive
                            ' new, empty collections.
                            calcResultColl.Add(colCurTFWY2, itemstr)
                            calcResultColl1.Add(colpMtm, itemstr)
                        End If
                    End If
                ' This is the same pairing as the item above, but on tfpVol/hjcVol1 and
                ' tfpVolQD/hjcVol1QD from the slab bottom and its backfill.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8650)
                    If needAddItems.Contains(itemstr) Then '新增的项
                        If fDh Is Nothing Then
                            ' With no ground layer, each collection gets an unfilled result, just
                            ' as in the TFWY item above.
                            calcResultColl.Add(ceresult1, itemstr)
                            calcResultColl1.Add(ceresult, itemstr)
                            Continue For
                        End If
                        ' Only ceresult is reset, and the remark pieces are appended to both
                        ' results in the same order as in the TFWY item above.
                        ceresult.formula = ""
                        ceresult.result = 0
                        Dim colSideFM As New Collection
                        Dim colCurTFWY1 As New Collection
                        ceresult.remark += GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult1.remark += GetKCKWXS() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                        ceresult.remark += GetWTFHW(DmcHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult1.remark += GetWTFHW(DmcHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult.remark += GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult.remark += GetTRLB(fDh) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult1.remark += GetWTJX() & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                        ceresult1.remark += GetTRLB(fDh) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)

                        If PubModule.isQDDERule = True Then
                            Dim daz1qd As ArrayList = Nothing
                            Dim daz1def As ArrayList = Nothing
                            GetUserDefineRule(currentMajor, itemstr, daz1qd, daz1def)
                            Dim temp8 As Collection = Nothing
                            Dim temp9 As Collection = Nothing
                            ' The same lookup key as in the TFWY item above supplies the pairs for
                            ' this item.
                            GetItemAddValue(CurType, itemstr, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8956), temp8, temp9)
                            Dim calcQDColllde As New Collection
                            If temp8.Count > 0 Then
                                For k1 = 1 To temp8.Count Step 2
                                    If calcQDColllde.Contains(temp8.Item(k1)) Then
                                        ceresult1 = calcQDColllde.Item(temp8.Item(k1))
                                        colCurTFWY1.Add(ceresult1.Copy, temp8.Item(k1 + 1))
                                    Else
                                        Dim tmp9d As Double = temp8.Item(k1)
                                        ' This uses the slab bottom volume and its backfill. If
                                        ' either of those items came later in the order, both
                                        ' values would still be zero here.
                                        CalcTFWY(tfpVol, hjcVol1, tmp9d, ceresult1)
                                        colCurTFWY1.Add(ceresult1.Copy, temp8.Item(k1 + 1))
                                        calcQDColllde.Add(ceresult1.Copy, temp8.Item(k1))
                                    End If

                                Next
                            End If
                            Dim calcdefColllde As New Collection
                            If temp9.Count > 0 Then
                                For k1 = 1 To temp9.Count Step 2
                                    If calcdefColllde.Contains(temp9.Item(k1)) Then
                                        ceresult = calcdefColllde.Item(temp9.Item(k1))
                                        colSideFM.Add(ceresult.Copy, temp9.Item(k1 + 1))
                                    Else
                                        Dim tmp9d As Double = temp9.Item(k1)
                                        ' This is the QD side of the same pairing, taken from the
                                        ' QD twins of the slab bottom item and its backfill.
                                        CalcTFWY(tfpVolQD, hjcVol1QD, tmp9d, ceresult)
                                        colSideFM.Add(ceresult.Copy, temp9.Item(k1 + 1))
                                        calcdefColllde.Add(ceresult.Copy, temp9.Item(k1))
                                    End If

                                Next
                            End If
                            ' The entries go in through AddResult, as in the TFWY item above.
                            AddResult(calcResultColl, calcResultColl1, colCurTFWY1, colSideFM, itemstr)
                        Else
                            calcResultColl.Add(colCurTFWY1, itemstr)
                            calcResultColl1.Add(colSideFM, itemstr)

                        End If
                    End If

                ' Items not listed above are reset but added to neither collection.
                Case Else
                    ceresult.formula = "" : ceresult.result = 0
            End Select
        Next

        ' calcResultColl holds DE results and calcResultColl1 holds QD results. They are
        ' summarised and compared only under isQDDERule, and the enterprise result is taken from
        ' the QD side only.
        If PubModule.isQDDERule Then

            ' ZDYDE goes with the DE collection and ZDYQD with the QD collection. Both summaries
            ' are made before GetQDResult compares the two collections and before
            ' GetEnterpriseResult runs.
            GetItemResult(calcResultColl, ZDYDE)
            GetItemResult(calcResultColl1, ZDYQD)
            GetQDResult(calcResultColl, calcResultColl1)
            GetEnterpriseResult(calcResultColl1)
        End If
    End Sub

End Class
