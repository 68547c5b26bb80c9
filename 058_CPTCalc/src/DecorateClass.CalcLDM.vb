' Computes quantity results for the current element held in class fields (curEle, CurGraphy,
' m_doc) and stores them by item name in two parallel collections: one built mostly from the lower
' value of each condition pair, the other from the upper value. The work runs in two phases.
' First, deduction amounts are measured once per distinct height, reusing a result whenever a
' lower and an upper height coincide: holes, poles, colJBQ items, door shadows, GetSBJCArea items,
' trenches and colLDMQJ parameters. Second, a loop over the item names from GetClassnameCount
' feeds those amounts into the matching area, volume or length routine. Several helpers fill
' arguments passed in as Nothing or empty, so later measuring calls depend on lists filled by
' earlier ones. When isQDDERule is set, the lower collection goes to GetItemResult in mode ZDYDE
' and the upper one in mode ZDYQD, then on to GetQDResult and GetEnterpriseResult.
Imports Autodesk.Revit.DB
Imports CadLib
Imports Autodesk.Revit.UI
Imports CptLib
Imports RevitLib
Imports CommonLib
Imports BaseControlLib
Imports LockClass
Imports ElevationLib
Imports System.Windows
Imports DevExpress.XtraEditors
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
#Region "落地门"
    ''' <summary>
    ''' Takes no parameters and returns nothing; it reads class state throughout, including the col*
    ''' element collections, PRECISION, DedMcmPRECISION, DedMcmPRECISIONQD, isQDDERule and
    ''' IsUserDefineRule. One pattern repeats for each measured quantity: compute for the lower
    ''' height, and compute again for the upper height only when it differs from the lower one by at
    ''' least PRECISION. Otherwise the upper variables are pointed at the lower results, including
    ''' the same collection objects, so editing one side's collection later would also change the
    ''' other.
    ''' </summary>
    Private Sub CalcLDM()
        ' Runs before every later use of CurGraphy. Relation boards, hole and pole areas, colJBQ
        ' areas, trench areas and the arc lengths in the 门窗 case therefore all see the outline
        ' with its collinear segments already merged.
        Call UnionAreaGraphyCollinearLines(CurGraphy)
        ' ldmXS is multiplied into the volume and length results in the item loop. When it lies
        ' within 0.00001 of 1, those formulas use a shorter text form without the factor;
        ' otherwise the factor is appended to the formula text.
        Dim ldmXS As Double = BoardClass.GetBoardXS(m_doc, m_app, curEle)
        ' Solids are read at Fine detail and unioned only when GetSolids returns something. The
        ' bottom-face call runs only when a union solid was actually produced, so an element with
        ' no solids passes through both steps untouched.
        Dim ssolids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        Dim unionSolid As Autodesk.Revit.DB.Solid = Nothing
        If ssolids IsNot Nothing Then
            unionSolid = Intersect.GetUnionSolid(ssolids)
        End If
        If unionSolid IsNot Nothing Then
            Call CalcGeometry3D.GetSolidBottomFace(unionSolid, True)
        End If
        ' ----特殊处理-----
        Dim lstRelationEleLDM = GetLDMRelationBoard(colFloor, curEle, CurGraphy)
        Dim isSpzEqual = False '相同
        Dim spzGd As Double = 0 '室内高
        Dim spzGu As Double = 0 '室内高
        ' Each condition is fetched as a string by numeric ID and split by GetConditionValue into
        ' a lower (…Gd) and an upper (…Gu) value. Both start at 0 and keep that value if the call
        ' does not assign them. Below, the spz pair drives hole, pole and most area work, wqz the
        ' wall-side variant, txz the colLDMQJ step and sbrz the GetSBJCArea step.
        Dim spzGv = LDMSearchString.GetStringByLDMID(16580)
        GetConditionValue(spzGv, spzGd, spzGu)
        Dim wqzGd As Double = 0 '外墙外侧
        Dim wqzGu As Double = 0 '外墙外侧
        Dim wqzGv = LDMSearchString.GetStringByLDMID(16620)
        GetConditionValue(wqzGv, wqzGd, wqzGu)
        Dim txzGd As Double = 0 '特殊柱
        Dim txzGu As Double = 0 '特殊柱
        Dim txzGv = LDMSearchString.GetStringByLDMID(16660)
        GetConditionValue(txzGv, txzGd, txzGu)
        Dim sbrzGd As Double = 0 '凸窗高度
        Dim sbrzGu As Double = 0 '凸窗高度
        Dim sbrzGv = LDMSearchString.GetStringByLDMID(16682)
        GetConditionValue(sbrzGv, sbrzGd, sbrzGu)
        '扣减的门洞
        Dim ldmHoleLst As Collection = Nothing '生成的所有门洞
        Dim ldmHoleLstAfterCal As Collection = Nothing '计算后的所有门洞
        ' GetHoleObj returns the hole list that the formula builders in the item loop receive. It
        ' also fills ldmHoleLstAfterCal, which is the list given to every GetLDMHoleAreaByEntity
        ' call, so the two lists feed different stages.
        ldmHoleLst = GetHoleObj(m_doc, m_app, curEle, ldmHoleLstAfterCal) '获取门洞
        '基础值
        Dim spzGdckBase As Double = 0 '室内高
        ' These base variables are handed to GetLDMAreaFormula after the hole and wall-side
        ' measurements. They are then passed, as they stand after that call, to every area and
        ' volume routine in the loop; nothing reads them earlier.
        Dim spzGuckBase As Double = 0 '室内高
        Dim spzGdckBaseDH As Double = 0 '室内高接头
        Dim spzGdckBaseJM As String = "" '室内高接名-面
        Dim jsjArea As Double = 0
        '基础计算获取

        Dim ldmJsjLst As New Collection
        Dim ldmJsjLstidarea As New Collection
        ' The fixed argument 300000 is passed as is. ldmJsjLst is an input to every hole-area call
        ' below, while jsjArea and ldmJsjLstidarea are passed to the area and volume routines in
        ' the item loop.
        jsjArea = CalcJSJArea(colLDMJSJ, 300000, ldmJsjLst, ldmJsjLstidarea)
        Dim spzGdckLst As Collection = Nothing '室内高具体
        Dim spzGdckLstAC As Collection = Nothing '室内高特殊高
        Dim spzGdckK1 As Double = 0 '室内高
        Dim spzGdkcK2 As Double = 0 '室内高
        Dim spzGdckM As String = ""
        Dim spzGuckM As String = ""
        '-------------实体要素计算----------
        If Math.Abs(spzGd - spzGu) < PRECISION Then '20210226实体相同
            ' Heights are scaled by 1000*1000 before the call, e.g. spzGd 0.3 becomes 300000. In
            ' this equal case only one hole measurement is made, and spzGdkcK2, spzGuckM and
            ' spzGdckLstAC point at the lower results. The hole list returned in spzGdckLst is
            ' reused as input to the pole-area step.
            spzGdckK1 = GetLDMHoleAreaByEntity(curEle, CurGraphy, ldmHoleLstAfterCal, lstRelationEleLDM, spzGd * 1000 * 1000, ldmJsjLst, spzGdckM, spzGdckLst)
            spzGdkcK2 = spzGdckK1
            spzGuckM = spzGdckM
            spzGdckLstAC = spzGdckLst
        Else
            ' With different heights each side gets its own area, formula text and hole list. The
            ' upper list, spzGdckLstAC, is what the upper pole-area call receives later.
            spzGdckK1 = GetLDMHoleAreaByEntity(curEle, CurGraphy, ldmHoleLstAfterCal, lstRelationEleLDM, spzGd * 1000 * 1000, ldmJsjLst, spzGdckM, spzGdckLst)
            spzGdkcK2 = GetLDMHoleAreaByEntity(curEle, CurGraphy, ldmHoleLstAfterCal, lstRelationEleLDM, spzGu * 1000 * 1000, ldmJsjLst, spzGuckM, spzGdckLstAC)
        End If
        '墙面扣减
        Dim wqdckLst As Collection = Nothing
        Dim wqdckLstAC As Collection = Nothing
        Dim wqdckM As String = ""
        Dim wqcurM As String = ""
        Dim wqdckK1 As Double = 0 '外墙外侧
        Dim wqdkcK2 As Double = 0 '共用一个
        '-------------实体要素计算----------
        If Math.Abs(wqzGd - wqzGu) < PRECISION Then
            If Math.Abs(spzGd - wqzGd) < PRECISION Then
                wqdckLst = spzGdckLst
                wqdckM = spzGdckM
                wqdckK1 = spzGdckK1
                wqdckLstAC = spzGdckLst
                wqcurM = spzGdckM
                wqdkcK2 = spzGdckK1
            Else
                wqdckK1 = GetLDMHoleAreaByEntity(curEle, CurGraphy, ldmHoleLstAfterCal, lstRelationEleLDM, wqzGd * 1000 * 1000, ldmJsjLst, wqdckM, wqdckLst)
                wqdckLstAC = wqdckLst
                wqcurM = wqdckM
                wqdkcK2 = wqdckK1
            End If
        Else
            ' With an unequal wall pair, each side is matched on its own: the lower wall value
            ' against spzGd and the upper against spzGu. Example: spz 0.3/0.4 with wq 0.3/0.5
            ' reuses the lower spz result and measures only the upper side, at 500000.
            If Math.Abs(spzGd - wqzGd) < PRECISION Then
                wqdckLst = spzGdckLst
                wqdckM = spzGdckM
                wqdckK1 = spzGdckK1
            Else
                wqdckK1 = GetLDMHoleAreaByEntity(curEle, CurGraphy, ldmHoleLstAfterCal, lstRelationEleLDM, wqzGd * 1000 * 1000, ldmJsjLst, wqdckM, wqdckLst)
            End If
            If Math.Abs(spzGu - wqzGu) < PRECISION Then
                wqdckLstAC = spzGdckLstAC
                wqcurM = spzGuckM
                wqdkcK2 = spzGdkcK2
            Else
                wqdkcK2 = GetLDMHoleAreaByEntity(curEle, CurGraphy, ldmHoleLstAfterCal, lstRelationEleLDM, wqzGu * 1000 * 1000, ldmJsjLst, wqcurM, wqdckLstAC)
            End If
        End If

        ' Receives the generated hole list, ldmXS and the four base variables. The trailing 0 is
        ' passed unchanged. This call must stay before the item loop, which reads the base
        ' variables.
        GetLDMAreaFormula(ldmHoleLst, spzGuckBase, spzGdckBaseDH, spzGdckBase, spzGdckBaseJM, ldmXS, 0)
        Dim jbqM, jbqMAC As String
        jbqM = "" : jbqMAC = ""
        Dim jbqK1, jbqK2 As Double
        jbqK1 = 0 : jbqK2 = 0
        '绘制面扣减
        Dim polelstK1, polelstK2 As Collection
        polelstK1 = Nothing : polelstK2 = Nothing
        Dim polejbqK1, polejbqK2 As Collection
        polejbqK1 = New Collection : polejbqK2 = New Collection
        '-------------实体要素计算
        If Math.Abs(spzGd - spzGu) < PRECISION Then
            ' Pole areas are measured at the spz heights, and each side receives the hole list
            ' measured at its own height (spzGdckLst or spzGdckLstAC). polelstK1/K2 and
            ' polejbqK1/K2 come back from the call. In the equal case, side 2 is pointed at the
            ' side 1 results, collections included.
            jbqK1 = GetLDMPoleAreaByEntity(curEle, CurGraphy, spzGd * 1000 * 1000, colPole, colWallLB, spzGdckLst, jbqM, polelstK1, polejbqK1)
            jbqK2 = jbqK1
            jbqMAC = jbqM
            polelstK2 = polelstK1
            polejbqK2 = polejbqK1
        Else
            jbqK1 = GetLDMPoleAreaByEntity(curEle, CurGraphy, spzGd * 1000 * 1000, colPole, colWallLB, spzGdckLst, jbqM, polelstK1, polejbqK1)
            jbqK2 = GetLDMPoleAreaByEntity(curEle, CurGraphy, spzGu * 1000 * 1000, colPole, colWallLB, spzGdckLstAC, jbqMAC, polelstK2, polejbqK2)
        End If
        Dim lbqJBQK1, lbqJBQK2 As Double
        Dim lbqJBQLst1, lbqJBQLst2 As Collection
        lbqJBQLst1 = New Collection : lbqJBQLst2 = New Collection
        ' Must follow the pole step, because it takes polelstK1 and polelstK2 as inputs. Both
        ' calls always run, even when the two pole lists are the same object; their lists later go
        ' to the area and volume routines together with lbqJBQK1 and lbqJBQK2.
        lbqJBQK1 = GetLDMJBQAreaByEntity(curEle, CurGraphy, colJBQ, polelstK1, lbqJBQLst1)
        lbqJBQK2 = GetLDMJBQAreaByEntity(curEle, CurGraphy, colJBQ, polelstK2, lbqJBQLst2)
        '-------------墙面-实体要素计算
        Dim polelstCQK1, polelstCQK2 As Collection
        Dim jbqCQM, jbqCQMAC As String
        jbqCQM = "" : jbqCQMAC = ""
        Dim jbqCQK1, jbqCQK2 As Double
        jbqCQK1 = 0 : jbqCQK2 = 0
        polelstCQK1 = New Collection : polelstCQK2 = New Collection
        ' Mirrors the wall-side hole logic. Wall pole results reuse the spz pole results when
        ' heights match. Otherwise GetLDMPoleAreaByEntity runs at the wall height, given the wall
        ' hole list of that side (wqdckLst or wqdckLstAC) and the spz pole list of the same side
        ' (polelstK1 or polelstK2).
        If Math.Abs(wqzGd - wqzGu) < PRECISION Then
            If Math.Abs(spzGd - wqzGd) < PRECISION Then
                jbqCQK1 = jbqK1
                jbqCQM = jbqM
                polelstCQK1 = polejbqK1
                jbqCQK2 = jbqK1
                jbqCQMAC = jbqM
                polelstCQK2 = polejbqK1
            Else
                jbqCQK1 = GetLDMPoleAreaByEntity(curEle, CurGraphy, wqzGd * 1000 * 1000, colPole, colWallLB, wqdckLst, jbqCQM, polelstK1, polelstCQK1)
                jbqCQK2 = jbqCQK1
                jbqCQMAC = jbqCQM
                polelstCQK2 = polelstCQK1
            End If
        Else
            ' Unequal wall pair: the lower side is compared with spzGd and the upper with spzGu,
            ' each independently, so one side may reuse the spz pole result while the other is
            ' measured fresh.
            If Math.Abs(spzGd - wqzGd) < PRECISION Then
                jbqCQK1 = jbqK1
                jbqCQM = jbqM
                polelstCQK1 = polejbqK1
            Else
                jbqCQK1 = GetLDMPoleAreaByEntity(curEle, CurGraphy, wqzGd * 1000 * 1000, colPole, colWallLB, wqdckLst, jbqCQM, polelstK1, polelstCQK1)
            End If
            If Math.Abs(spzGu - wqzGu) < PRECISION Then
                jbqCQK2 = jbqK2
                jbqCQMAC = jbqMAC
                polelstCQK2 = polejbqK2
            Else
                jbqCQK2 = GetLDMPoleAreaByEntity(curEle, CurGraphy, wqzGu * 1000 * 1000, colPole, colWallLB, wqdckLstAC, jbqCQMAC, polelstK2, polelstCQK2)
            End If
        End If

        Dim mcdK1 As Double = 0

        Dim lstMcd As New Collection
        ' The door-shadow area from colMCD is a single value that both sides use. lstMcd carries
        ' the matching items for the formula routines in the loop.
        mcdK1 = GetDoorShadowArea(colMCD, lstMcd)
        '扣减斜坡
        Dim jpjK1 As Double = 0
        Dim lstJpj As New Collection
        ' The GetSBJCArea items are measured at both sbrz heights with no shortcut, each scaled by
        ' 1000*1000. The trench area from colTrench, measured next, is single-sided, and both
        ' sides use xCjK1.
        jpjK1 = GetSBJCArea(colSBJC, sbrzGd * 1000 * 1000, lstJpj)
        Dim jpjK2 As Double = 0
        Dim lstJpjAC As New Collection
        jpjK2 = GetSBJCArea(colSBJC, sbrzGu * 1000 * 1000, lstJpjAC)
        '扣减斜槽
        Dim xCjK1 As Double = 0
        Dim lstXCJ As New Collection
        xCjK1 = GetTrenchArea(colTrench, CurGraphy, lstXCJ)
        '-----去掉上下不同-----
        Dim calcQJHJKD As Collection = Nothing
        Dim calcQJHJKDAC As Collection = Nothing
        Dim calcQJResultKD As New Collection
        Dim calcQJResultJB As New Collection
        Dim calcQJResultKDAC As New Collection
        Dim calcQJResultJBAC As New Collection
        ' Exact comparison here, not PRECISION. When both the special-column heights and the
        ' two precision values are equal, only the lower side is measured and the upper
        ' variables point at those same results.
        ' In every other case both sides are measured. Unlike the calls above, the height is
        ' scaled by 1000 only, e.g. 0.3 becomes 300.
        If Math.Abs(txzGd - txzGu) = 0 AndAlso Math.Abs(DedMcmPRECISION - DedMcmPRECISIONQD) = 0 Then
            calcQJHJKD = GetLDMQJParam(m_doc, curEle, colWall, colPole, colLDMQJ, txzGd * 1000, DedMcmPRECISION, calcQJResultKD, calcQJResultJB)
            calcQJHJKDAC = calcQJHJKD
            calcQJResultKDAC = calcQJResultKD
            calcQJResultJBAC = calcQJResultJB
        Else
            calcQJHJKD = GetLDMQJParam(m_doc, curEle, colWall, colPole, colLDMQJ, txzGd * 1000, DedMcmPRECISION, calcQJResultKD, calcQJResultJB)
            calcQJHJKDAC = GetLDMQJParam(m_doc, curEle, colWall, colPole, colLDMQJ, txzGu * 1000, DedMcmPRECISIONQD, calcQJResultKDAC, calcQJResultJBAC)
        End If
        '20211129，需要取上下参数
        Dim qjPxx As New Collection
        Dim qjHeightParam As GraphicsBlock() = Nothing '墙基路径
        Dim qjPyyParam As Collection = Nothing  '墙基位置Y
        ' Fills qjHeightParam, qjPyyParam and qjPxx from colPole, the element and its merged
        ' outline.
        GetFloorGroudPoleLen(colPole, curEle, CurGraphy, qjHeightParam, qjPyyParam, qjPxx)
        '-----------------------------------------------
        '20211202拆分墙垛，需要特殊处理与装修墙面相关的墙垛，宽度取本身宽度
        Dim counst As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        ' xxBackClassnameResultgd gathers the lower-side entries, which are later processed in
        ' mode ZDYDE; xxBackClassnameResultQD gathers the upper side, processed in mode ZDYQD.
        ' Each entry is either a CalcResult or a Collection of CalcResult keyed by a further name.
        Dim xxBackClassnameResultgd As New Collection
        Dim xxBackClassnameResultQD As New Collection
        Dim curType As String = MemoryProperDataClass.CurType
        Dim curQdEmpty As String = String.Empty
        Dim curCandCharacter As String = ""
        ' The characteristic text starts with what AddCharacteristic adds for the element. The
        ' element type's 族类型 value is then added through the string overload. Every result built
        ' in the loop starts from this text.
        Call AddCharacteristic(curEle, curCandCharacter)
        '用非RevitAPI线获取族类型功能
        Dim curTypeStr As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), "族类型", m_doc)
        Call AddCharacteristic("族类型", curTypeStr, curCandCharacter)
        ' A numeric 宽度 value is divided by 1000 for both sides, e.g. "240" gives 内侧宽=0.24米 as
        ' formatted by CTDbl. The literal 不变 instead takes the first value GetItemAddValue returns
        ' for 墙类型/宽度, separately per side (i1 lower, j1 upper). Any other value, including Nothing
        ' or an empty string, leaves both strings empty.
        Dim candCharacterWidWallIn1 As String = RevitDBOClass.GetProperValue(curEle, m_doc, "宽度")  '宽度 10/28新需求 '墙类型——墙宽度
        Dim ckiCharacterWidWall1 As String = ""
        Dim ckoCharacterWidWall1 As String = ""
        If Not candCharacterWidWallIn1 Is Nothing AndAlso candCharacterWidWallIn1.Length > 0 AndAlso IsNumeric(candCharacterWidWallIn1) Then
            ckiCharacterWidWall1 = "内侧宽=" & CTDbl(CDbl(candCharacterWidWallIn1) / 1000) & "米"
            ckoCharacterWidWall1 = "内侧宽=" & CTDbl(CDbl(candCharacterWidWallIn1) / 1000) & "米"
        ElseIf candCharacterWidWallIn1 IsNot Nothing AndAlso candCharacterWidWallIn1 = "不变" Then
            Dim i1 As Collection = Nothing
            Dim j1 As Collection = Nothing
            GetItemAddValue(MemoryProperDataClass.CurType, "墙类型", "宽度", i1, j1)
            If i1.Count > 0 Then
                Dim wrval As Double = i1(1)
                ckiCharacterWidWall1 = "内侧宽=" & CTDbl(wrval / 1000) & "米"
            End If
            If j1.Count > 0 Then
                Dim wrval As Double = j1(1)
                ckoCharacterWidWall1 = "内侧宽=" & CTDbl(wrval / 1000) & "米"
            End If
        End If
        ' Reads the same 宽度 property again under the same rules. The second pair of strings is
        ' appended after the first in each result's characteristic.
        Dim candCharacterWidWallIn2 As String = RevitDBOClass.GetProperValue(curEle, m_doc, "宽度") '宽度 10/28新需求 墙的
        Dim ckiCharacterWidWall2 As String = ""
        Dim ckoCharacterWidWall2 As String = ""
        If Not candCharacterWidWallIn2 Is Nothing AndAlso candCharacterWidWallIn2.Length > 0 AndAlso IsNumeric(candCharacterWidWallIn2) Then
            ckiCharacterWidWall2 = "内侧宽=" & CTDbl(CDbl(candCharacterWidWallIn2) / 1000) & "米"
            ckoCharacterWidWall2 = "内侧宽=" & CTDbl(CDbl(candCharacterWidWallIn2) / 1000) & "米"
        ElseIf candCharacterWidWallIn2 IsNot Nothing AndAlso candCharacterWidWallIn2 = "不变" Then
            Dim i2 As Collection = Nothing
            Dim j2 As Collection = Nothing
            GetItemAddValue(MemoryProperDataClass.CurType, "墙类型", "宽度", i2, j2)
            If i2.Count > 0 Then
                Dim wrval As Double = i2(1)
                ckiCharacterWidWall2 = "内侧宽=" & CTDbl(wrval / 1000) & "米"
            End If
            If j2.Count > 0 Then
                Dim wrval As Double = j2(1)
                ckoCharacterWidWall2 = "内侧宽=" & CTDbl(wrval / 1000) & "米"
            End If
        End If
        ' AddAnnotation receives curCandCharacter only, without the width strings that are
        ' appended per result in the loop.
        Call AddAnnotation(curEle, curCandCharacter)
        '--------------
        For Each itm As String In counst
            Dim checkContentLst As New Collection
            ' Each item starts with fresh CalcResult objects: calcResultgd carries the cki width
            ' strings and calcResultQD the cko strings. Each gets its own pfid from
            ' GetIntWallpfid.
            Dim calcResultgd As New CalcResult With {.characteristic = curCandCharacter & ckiCharacterWidWall1 & ckiCharacterWidWall2}
            calcResultgd.pfid = GetIntWallpfid()
            Dim calcResultQD As New CalcResult With {.characteristic = curCandCharacter & ckoCharacterWidWall1 & ckoCharacterWidWall2}
            calcResultQD.pfid = GetIntWallpfid()
            Select Case itm
                ' 内墙面: with isQDDERule, GetUserDefineRule supplies rule lists i1 (lower) and j1
                ' (upper). If it succeeds and the spz heights match within PRECISION, one
                ' CalcLdmArea result is stored in both collections as the same object. In every
                ' other case, including a failed lookup, the lower result uses the K1 deductions
                ' at spzGd and the upper the K2 deductions at spzGu.
                Case "内墙面"
                    If isSpzEqual Then
                        Call GetDedectionsCheckContent(curEle, checkContentLst, MemoryProperDataClass.CurType, itm, calcResultgd)
                        xxBackClassnameResultgd.Add(calcResultgd, itm)
                        xxBackClassnameResultQD.Add(calcResultgd, itm)
                    Else
                        If isQDDERule Then
                            Dim i1 As ArrayList = Nothing
                            Dim j1 As ArrayList = Nothing
                            If GetUserDefineRule(curType, itm, i1, j1) AndAlso Math.Abs(spzGd - spzGu) < PRECISION Then
                                '面积高度 扣减4个长宽高信息
                                Call CalcLdmArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, spzGd, calcResultgd, itm)
                                xxBackClassnameResultgd.Add(calcResultgd, itm)
                                xxBackClassnameResultQD.Add(calcResultgd, itm)
                            Else
                                Call CalcLdmArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, spzGd, calcResultgd, itm)
                                Call CalcLdmArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, j1, ldmHoleLst, spzGdkcK2, spzGuckM, jbqK2, jbqMAC, polejbqK2, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK2, lstJpjAC, xCjK1, lstXCJ, lbqJBQK2, lbqJBQLst2, spzGu, calcResultQD, itm)
                                xxBackClassnameResultgd.Add(calcResultgd, itm)
                                xxBackClassnameResultQD.Add(calcResultQD, itm)
                            End If
                        Else
                            ' Without isQDDERule, GetDedectionsCheckContent fills the lower
                            ' result, and that same object goes into both collections.
                            Call GetDedectionsCheckContent(curEle, checkContentLst, MemoryProperDataClass.CurType, itm, calcResultgd)
                            xxBackClassnameResultgd.Add(calcResultgd, itm)
                            xxBackClassnameResultQD.Add(calcResultgd, itm)
                        End If
                    End If
                ' Item named by ID 16784: same rule test and CalcLdmArea arguments as 内墙面. In the
                ' equal case, calcResultQD becomes a copy of the lower result rather than the same
                ' object. GetXsPly runs whether or not isQDDERule is set; itmMm2 goes to the lower
                ' collection and itmMm1 to the upper.
                Case LDMSearchString.GetStringByLDMID(16784)
                    Dim itmMm1 As New Collection
                    Dim itmMm2 As New Collection
                    If isQDDERule Then
                        Dim i1 As ArrayList = Nothing
                        Dim j1 As ArrayList = Nothing
                        If GetUserDefineRule(curType, itm, i1, j1) AndAlso Math.Abs(spzGd - spzGu) < PRECISION Then
                            '面积高度 扣减4个长宽高信息
                            Call CalcLdmArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, spzGd, calcResultgd, itm)
                            calcResultQD = calcResultgd.Copy()
                        Else
                            '面积高度 扣减4个长宽高信息
                            Call CalcLdmArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, spzGd, calcResultgd, itm)
                            Call CalcLdmArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, j1, ldmHoleLst, spzGdkcK2, spzGuckM, jbqK2, jbqMAC, polejbqK2, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK2, lstJpjAC, xCjK1, lstXCJ, lbqJBQK2, lbqJBQLst2, spzGu, calcResultQD, itm)
                        End If
                    End If
                    Call GetXsPly(itm, calcResultgd, calcResultQD, itmMm1, itmMm2, curCandCharacter)
                    xxBackClassnameResultgd.Add(itmMm2, itm)
                    xxBackClassnameResultQD.Add(itmMm1, itm)
                ' 室内高: uses CalcLdmKlArea with the wall-side data (the wqdck hole results, the
                ' jbqCQ pole results and the wqz heights). The door-shadow, GetSBJCArea, trench
                ' and colJBQ amounts are the same ones 内墙面 uses.
                Case "室内高"
                    If isSpzEqual Then
                        Call GetDedectionsCheckContent(curEle, checkContentLst, MemoryProperDataClass.CurType, itm, calcResultgd)
                        xxBackClassnameResultgd.Add(calcResultgd, itm)
                        xxBackClassnameResultQD.Add(calcResultgd, itm)
                    Else
                        If isQDDERule Then
                            Dim i1 As ArrayList = Nothing
                            Dim j1 As ArrayList = Nothing
                            ' The shortcut compares wqzGu and wqzGd exactly, not within PRECISION.
                            ' Two heights that differ by less than PRECISION therefore still
                            ' produce two results here, although the wall measurement earlier
                            ' shared one.
                            If GetUserDefineRule(curType, itm, i1, j1) AndAlso wqzGu = wqzGd Then
                                Call CalcLdmKlArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, i1, ldmHoleLst, wqdckK1, wqdckM, jbqCQK1, jbqCQM, polelstCQK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, wqzGd, calcResultgd, itm)
                                xxBackClassnameResultgd.Add(calcResultgd, itm)
                                xxBackClassnameResultQD.Add(calcResultgd, itm)
                            Else
                                Call CalcLdmKlArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, i1, ldmHoleLst, wqdckK1, wqdckM, jbqCQK1, jbqCQM, polelstCQK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, wqzGd, calcResultgd, itm)
                                Call CalcLdmKlArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, j1, ldmHoleLst, wqdkcK2, wqcurM, jbqCQK2, jbqCQMAC, polelstCQK2, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK2, lstJpjAC, xCjK1, lstXCJ, lbqJBQK2, lbqJBQLst2, wqzGu, calcResultQD, itm)
                                xxBackClassnameResultgd.Add(calcResultgd, itm)
                                xxBackClassnameResultQD.Add(calcResultQD, itm)
                            End If
                        Else
                            Call GetDedectionsCheckContent(curEle, checkContentLst, MemoryProperDataClass.CurType, itm, calcResultgd)
                            xxBackClassnameResultgd.Add(calcResultgd, itm)
                            xxBackClassnameResultQD.Add(calcResultgd, itm)
                        End If
                    End If
                ' Items by IDs 16812/16836: CalcLdmFsArea combines the spz hole and pole
                ' deductions with the colLDMQJ results of the same side (calcQJHJKD and
                ' calcQJResultJB lower, the AC pair upper). One result is made only when both the
                ' spz and the txz heights are exactly equal. Without isQDDERule nothing is added,
                ' so these items get no key.
                Case LDMSearchString.GetStringByLDMID(16812), LDMSearchString.GetStringByLDMID(16836)
                    If isSpzEqual Then
                        xxBackClassnameResultgd.Add(calcResultQD, itm)
                        xxBackClassnameResultQD.Add(calcResultgd, itm)
                    Else
                        Dim itmMm1 As New Collection
                        Dim itmMm2 As New Collection
                        If isQDDERule Then
                            Dim i1 As ArrayList = Nothing
                            Dim j1 As ArrayList = Nothing
                            If GetUserDefineRule(curType, itm, i1, j1) AndAlso spzGd = spzGu AndAlso txzGd = txzGu Then
                                '面积
                                Call CalcLdmFsArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, calcQJHJKD, calcQJResultJB, ldmXS, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, spzGd, txzGd, calcResultgd, itm)
                                xxBackClassnameResultgd.Add(calcResultgd, itm)
                                xxBackClassnameResultQD.Add(calcResultgd, itm)
                            Else
                                Call CalcLdmFsArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, calcQJHJKD, calcQJResultJB, ldmXS, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, spzGd, txzGd, calcResultgd, itm)
                                Call CalcLdmFsArea(spzGdckBase, spzGuckBase, spzGdckBaseDH, calcQJHJKDAC, calcQJResultJBAC, ldmXS, j1, ldmHoleLst, spzGdkcK2, spzGuckM, jbqK2, jbqMAC, polejbqK2, jsjArea, ldmJsjLstidarea, jpjK2, lstJpjAC, xCjK1, lstXCJ, spzGu, txzGu, calcResultQD, itm)
                                xxBackClassnameResultgd.Add(calcResultgd, itm)
                                xxBackClassnameResultQD.Add(calcResultQD, itm)
                            End If
                        End If
                    End If
                ' 墙类型: the element's own 宽度 decides the width. A numeric value replaces every
                ' pair's width; 不变 keeps each pair's own width from GetItemAddValue. Anything else
                ' gives width 0, and with it results of 0.
                Case "墙类型"
                    If isSpzEqual Then
                        xxBackClassnameResultgd.Add(calcResultQD, itm)
                        xxBackClassnameResultQD.Add(calcResultgd, itm)
                    Else
                        Dim itmMm1 As New Collection
                        Dim itmMm2 As New Collection
                        Dim poleWidth As String = RevitDBOClass.GetProperValue(curEle, m_doc, "宽度")
                        Dim candheightInt As Double = 0
                        Dim usenot As Boolean = False
                        If poleWidth IsNot Nothing AndAlso poleWidth.Length > 0 AndAlso IsNumeric(poleWidth) Then
                            candheightInt = CDbl(poleWidth)
                        ElseIf poleWidth IsNot Nothing AndAlso poleWidth = "不变" Then
                            usenot = True
                        End If
                        If isQDDERule Then
                            Dim addValues1 As Collection = Nothing
                            Dim addValues2 As Collection = Nothing
                            ' GetItemAddValue returns flat lists of pairs: an odd position holds a
                            ' width and the next position holds the key, hence Step 2 and idx+1.
                            ' addValues1 feeds itmMm2, which goes to the lower collection;
                            ' addValues2 feeds itmMm1, which goes to the upper.
                            GetItemAddValue(MemoryProperDataClass.CurType, itm, "宽度", addValues1, addValues2)
                            Dim i1 As ArrayList = Nothing
                            Dim j1 As ArrayList = Nothing
                            If GetUserDefineRule(curType, itm, i1, j1) AndAlso spzGd = spzGu Then
                                Dim volume As Double = 0
                                Dim volumeFormula As String = ""
                                ' With a rule and exactly equal spz heights, CalcLdmDcVol runs
                                ' once on the lower side. Its volume and volumeFormula serve both
                                ' pair lists. doneLst caches one result per width string across
                                ' both loops, so an upper pair whose width already appeared on the
                                ' lower side reuses that result.
                                Call CalcLdmDcVol(spzGdckBase, spzGuckBase, spzGdckBaseDH, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, spzGd, calcResultgd, volume, volumeFormula, itm)
                                Dim doneLst As New Collection
                                If addValues1.Count > 0 Then
                                    For idx As Integer = 1 To addValues1.Count Step 2
                                        ' Cache hit: the cached result is copied under the new
                                        ' key. The cache key is the width from the pair, even when
                                        ' the element's numeric width replaced it in the
                                        ' calculation.
                                        If doneLst.Contains(CStr(addValues1(idx))) Then
                                            Dim cachedResult As CalcResult = DirectCast(doneLst(addValues1(idx)), CalcResult)
                                            itmMm2.Add(cachedResult.Copy(), CStr(addValues1(idx + 1)))
                                        Else
                                            Dim widthValue As Double = CDbl(addValues1(idx))
                                            If Not usenot Then
                                                widthValue = candheightInt
                                            End If
                                            ' The result is volume * width * ldmXS / 1000.
                                            ' Example: volume 2.5, width 240 and ldmXS 1 give 0.6
                                            ' with the short formula form. With ldmXS 0.8 the
                                            ' formula uses the other prefix and appends the
                                            ' factor, and the result is 0.48.
                                            If Math.Abs(ldmXS - 1) < 0.00001 Then
                                                calcResultQD.formula = LDMSearchString.GetStringByLDMID(6744) & volumeFormula & LDMSearchString.GetStringByLDMID(15834) & CTDbl(widthValue / 1000)
                                            Else
                                                calcResultQD.formula = LDMSearchString.GetStringByLDMID(16956) & volumeFormula & LDMSearchString.GetStringByLDMID(15834) & CTDbl(widthValue / 1000) & LDMSearchString.GetStringByLDMID(9938) & CTDbl(ldmXS)
                                            End If
                                            calcResultQD.result = volume * widthValue * ldmXS / 1000
                                            ' Copies go into itmMm2 and doneLst because
                                            ' calcResultQD is overwritten on the next pair. A
                                            ' repeated key at idx+1 would make itmMm2.Add throw.
                                            itmMm2.Add(calcResultQD.Copy(), CStr(addValues1(idx + 1)))
                                            doneLst.Add(calcResultQD.Copy(), CStr(addValues1(idx)))
                                        End If
                                    Next
                                End If
                                ' The upper pairs write into calcResultgd, the object CalcLdmDcVol
                                ' was given above. The stored copies keep each entry unchanged
                                ' when it is reused.
                                If addValues2.Count > 0 Then
                                    For idx As Integer = 1 To addValues2.Count Step 2
                                        If doneLst.Contains(CStr(addValues2(idx))) Then
                                            Dim cachedResult As CalcResult = DirectCast(doneLst(addValues2(idx)), CalcResult)
                                            itmMm1.Add(cachedResult.Copy(), CStr(addValues2(idx + 1)))
                                        Else
                                            Dim widthValue As Double = CDbl(addValues2(idx))
                                            If Not usenot Then
                                                widthValue = candheightInt
                                            End If
                                            If Math.Abs(ldmXS - 1) < 0.00001 Then
                                                calcResultgd.formula = LDMSearchString.GetStringByLDMID(6744) & volumeFormula & LDMSearchString.GetStringByLDMID(15834) & CTDbl(widthValue / 1000)
                                            Else
                                                calcResultgd.formula = LDMSearchString.GetStringByLDMID(16956) & volumeFormula & LDMSearchString.GetStringByLDMID(15834) & CTDbl(widthValue / 1000) & LDMSearchString.GetStringByLDMID(9938) & CTDbl(ldmXS)
                                            End If
                                            calcResultgd.result = volume * widthValue * ldmXS / 1000
                                            itmMm1.Add(calcResultgd.Copy(), CStr(addValues2(idx + 1)))
                                            doneLst.Add(calcResultgd.Copy(), CStr(addValues2(idx)))
                                        End If
                                    Next
                                End If
                                xxBackClassnameResultgd.Add(itmMm2, itm)
                                xxBackClassnameResultQD.Add(itmMm1, itm)
                            Else
                                ' Otherwise each side computes its own volume: the lower from i1
                                ' and the K1 deductions at spzGd, the upper from j1 and the K2
                                ' deductions at spzGu. Each side has its own cache, and each
                                ' CalcLdmDcVol call runs only when its pair list is non-empty.
                                Dim doneLst1 As New Collection
                                If addValues1.Count > 0 Then
                                    Dim volume1 As Double = 0
                                    Dim volumeFormula1 As String = ""
                                    Call CalcLdmDcVol(spzGdckBase, spzGuckBase, spzGdckBaseDH, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, spzGd, calcResultgd, volume1, volumeFormula1, itm)
                                    For idx As Integer = 1 To addValues1.Count Step 2
                                        If doneLst1.Contains(CStr(addValues1(idx))) Then
                                            Dim cachedResult As CalcResult = DirectCast(doneLst1(addValues1(idx)), CalcResult)
                                            itmMm2.Add(cachedResult.Copy(), CStr(addValues1(idx + 1)))
                                        Else
                                            Dim widthValue As Double = CDbl(addValues1(idx))
                                            If Not usenot Then
                                                widthValue = candheightInt
                                            End If
                                            If Math.Abs(ldmXS - 1) < 0.00001 Then
                                                calcResultQD.formula = LDMSearchString.GetStringByLDMID(6744) & volumeFormula1 & LDMSearchString.GetStringByLDMID(15834) & CTDbl(widthValue / 1000)
                                            Else
                                                calcResultQD.formula = LDMSearchString.GetStringByLDMID(16956) & volumeFormula1 & LDMSearchString.GetStringByLDMID(15834) & CTDbl(widthValue / 1000) & LDMSearchString.GetStringByLDMID(9938) & CTDbl(ldmXS)
                                            End If
                                            calcResultQD.result = volume1 * widthValue * ldmXS / 1000
                                            itmMm2.Add(calcResultQD.Copy(), CStr(addValues1(idx + 1)))
                                            doneLst1.Add(calcResultQD.Copy(), CStr(addValues1(idx)))
                                        End If
                                    Next
                                End If
                                Dim doneLst2 As New Collection
                                If addValues2.Count > 0 Then
                                    Dim volume2 As Double = 0
                                    Dim volumeFormula2 As String = ""
                                    Call CalcLdmDcVol(spzGdckBase, spzGuckBase, spzGdckBaseDH, j1, ldmHoleLst, spzGdkcK2, spzGuckM, jbqK2, jbqMAC, polejbqK2, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK2, lstJpjAC, xCjK1, lstXCJ, lbqJBQK2, lbqJBQLst2, spzGu, calcResultgd, volume2, volumeFormula2, itm)
                                    For idx As Integer = 1 To addValues2.Count Step 2
                                        If doneLst2.Contains(CStr(addValues2(idx))) Then
                                            Dim cachedResult As CalcResult = DirectCast(doneLst2(addValues2(idx)), CalcResult)
                                            itmMm1.Add(cachedResult.Copy(), CStr(addValues2(idx + 1)))
                                        Else
                                            Dim widthValue As Double = CDbl(addValues2(idx))
                                            If Not usenot Then
                                                widthValue = candheightInt
                                            End If
                                            If Math.Abs(ldmXS - 1) < 0.00001 Then
                                                calcResultgd.formula = LDMSearchString.GetStringByLDMID(6744) & volumeFormula2 & LDMSearchString.GetStringByLDMID(15834) & CTDbl(widthValue / 1000)
                                            Else
                                                calcResultgd.formula = LDMSearchString.GetStringByLDMID(16956) & volumeFormula2 & LDMSearchString.GetStringByLDMID(15834) & CTDbl(widthValue / 1000) & LDMSearchString.GetStringByLDMID(9938) & CTDbl(ldmXS)
                                            End If
                                            calcResultgd.result = volume2 * widthValue * ldmXS / 1000
                                            itmMm1.Add(calcResultgd.Copy(), CStr(addValues2(idx + 1)))
                                            doneLst2.Add(calcResultgd.Copy(), CStr(addValues2(idx)))
                                        End If
                                    Next
                                End If
                                xxBackClassnameResultgd.Add(itmMm2, itm)
                                xxBackClassnameResultQD.Add(itmMm1, itm)
                            End If
                        Else
                            ' Without isQDDERule the two empty collections are still added, so the
                            ' item key exists with no entries.
                            xxBackClassnameResultgd.Add(itmMm2, itm)
                            xxBackClassnameResultQD.Add(itmMm1, itm)
                        End If
                    End If
                ' Item by ID 16874: same width and caching scheme as 墙类型. The width property name
                ' comes from ID 16964, the volume from CalcLdmHttVol (which also receives ldmXS)
                ' and the formula separator from ID 16974. The result is still volume * width *
                ' ldmXS / 1000.
                Case LDMSearchString.GetStringByLDMID(16874)
                    If isSpzEqual Then
                        xxBackClassnameResultgd.Add(calcResultQD, itm)
                        xxBackClassnameResultQD.Add(calcResultgd, itm)
                    Else
                        Dim itmMm1 As New Collection
                        Dim itmMm2 As New Collection
                        Dim poleWidth As String = RevitDBOClass.GetProperValue(curEle, m_doc, LDMSearchString.GetStringByLDMID(16964))
                        Dim candheightInt As Double = 0
                        Dim usenot As Boolean = False
                        If poleWidth IsNot Nothing AndAlso poleWidth.Length > 0 AndAlso IsNumeric(poleWidth) Then
                            candheightInt = CDbl(poleWidth)
                        ElseIf poleWidth IsNot Nothing AndAlso poleWidth = "不变" Then
                            usenot = True
                        End If
                        If isQDDERule Then
                            Dim addValues1 As Collection = Nothing
                            Dim addValues2 As Collection = Nothing
                            GetItemAddValue(MemoryProperDataClass.CurType, itm, "宽度", addValues1, addValues2)
                            Dim i1 As ArrayList = Nothing
                            Dim j1 As ArrayList = Nothing
                            If GetUserDefineRule(curType, itm, i1, j1) AndAlso spzGd = spzGu Then
                                Dim volume As Double = 0
                                Dim volumeFormula As String = ""
                                Call CalcLdmHttVol(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, spzGd, calcResultgd, volume, volumeFormula, itm)
                                Dim doneLst As New Collection
                                If addValues1.Count > 0 Then
                                    For idx As Integer = 1 To addValues1.Count Step 2
                                        If doneLst.Contains(CStr(addValues1(idx))) Then
                                            Dim cachedResult As CalcResult = DirectCast(doneLst(addValues1(idx)), CalcResult)
                                            itmMm2.Add(cachedResult.Copy(), CStr(addValues1(idx + 1)))
                                        Else
                                            Dim widthValue As Double = CDbl(addValues1(idx))
                                            If Not usenot Then
                                                widthValue = candheightInt
                                            End If
                                            If Math.Abs(ldmXS - 1) < 0.00001 Then
                                                calcResultQD.formula = LDMSearchString.GetStringByLDMID(6744) & volumeFormula & LDMSearchString.GetStringByLDMID(16974) & CTDbl(widthValue / 1000)
                                            Else
                                                calcResultQD.formula = LDMSearchString.GetStringByLDMID(16956) & volumeFormula & LDMSearchString.GetStringByLDMID(16974) & CTDbl(widthValue / 1000) & LDMSearchString.GetStringByLDMID(9938) & CTDbl(ldmXS)
                                            End If
                                            calcResultQD.result = volume * widthValue * ldmXS / 1000
                                            itmMm2.Add(calcResultQD.Copy(), CStr(addValues1(idx + 1)))
                                            doneLst.Add(calcResultQD.Copy(), CStr(addValues1(idx)))
                                        End If
                                    Next
                                End If
                                ' As in the 墙类型 case, this branch shares one doneLst between the
                                ' lower and upper pair lists, so matching widths reuse the lower
                                ' result.
                                If addValues2.Count > 0 Then
                                    For idx As Integer = 1 To addValues2.Count Step 2
                                        If doneLst.Contains(CStr(addValues2(idx))) Then
                                            Dim cachedResult As CalcResult = DirectCast(doneLst(addValues2(idx)), CalcResult)
                                            itmMm1.Add(cachedResult.Copy(), CStr(addValues2(idx + 1)))
                                        Else
                                            Dim widthValue As Double = CDbl(addValues2(idx))
                                            If Not usenot Then
                                                widthValue = candheightInt
                                            End If
                                            If Math.Abs(ldmXS - 1) < 0.00001 Then
                                                calcResultgd.formula = LDMSearchString.GetStringByLDMID(6744) & volumeFormula & LDMSearchString.GetStringByLDMID(16974) & CTDbl(widthValue / 1000)
                                            Else
                                                calcResultgd.formula = LDMSearchString.GetStringByLDMID(16956) & volumeFormula & LDMSearchString.GetStringByLDMID(16974) & CTDbl(widthValue / 1000) & LDMSearchString.GetStringByLDMID(9938) & CTDbl(ldmXS)
                                            End If
                                            calcResultgd.result = volume * widthValue * ldmXS / 1000
                                            itmMm1.Add(calcResultgd.Copy(), CStr(addValues2(idx + 1)))
                                            doneLst.Add(calcResultgd.Copy(), CStr(addValues2(idx)))
                                        End If
                                    Next
                                End If
                                xxBackClassnameResultgd.Add(itmMm2, itm)
                                xxBackClassnameResultQD.Add(itmMm1, itm)
                            Else
                                ' Separate caches per side: a width seen on the lower side is
                                ' calculated again for the upper side with the upper volume.
                                Dim doneLst1 As New Collection
                                If addValues1.Count > 0 Then
                                    Dim volume1 As Double = 0
                                    Dim volumeFormula1 As String = ""
                                    Call CalcLdmHttVol(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, i1, ldmHoleLst, spzGdckK1, spzGdckM, jbqK1, jbqM, polejbqK1, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK1, lstJpj, xCjK1, lstXCJ, lbqJBQK1, lbqJBQLst1, spzGd, calcResultgd, volume1, volumeFormula1, itm)
                                    For idx As Integer = 1 To addValues1.Count Step 2
                                        If doneLst1.Contains(CStr(addValues1(idx))) Then
                                            Dim cachedResult As CalcResult = DirectCast(doneLst1(addValues1(idx)), CalcResult)
                                            itmMm2.Add(cachedResult.Copy(), CStr(addValues1(idx + 1)))
                                        Else
                                            Dim widthValue As Double = CDbl(addValues1(idx))
                                            If Not usenot Then
                                                widthValue = candheightInt
                                            End If
                                            If Math.Abs(ldmXS - 1) < 0.00001 Then
                                                calcResultQD.formula = LDMSearchString.GetStringByLDMID(6744) & volumeFormula1 & LDMSearchString.GetStringByLDMID(16974) & CTDbl(widthValue / 1000)
                                            Else
                                                calcResultQD.formula = LDMSearchString.GetStringByLDMID(16956) & volumeFormula1 & LDMSearchString.GetStringByLDMID(16974) & CTDbl(widthValue / 1000) & LDMSearchString.GetStringByLDMID(9938) & CTDbl(ldmXS)
                                            End If
                                            calcResultQD.result = volume1 * widthValue * ldmXS / 1000
                                            itmMm2.Add(calcResultQD.Copy(), CStr(addValues1(idx + 1)))
                                            doneLst1.Add(calcResultQD.Copy(), CStr(addValues1(idx)))
                                        End If
                                    Next
                                End If
                                Dim doneLst2 As New Collection
                                If addValues2.Count > 0 Then
                                    Dim volume2 As Double = 0
                                    Dim volumeFormula2 As String = ""
                                    Call CalcLdmHttVol(spzGdckBase, spzGuckBase, spzGdckBaseDH, ldmXS, j1, ldmHoleLst, spzGdkcK2, spzGuckM, jbqK2, jbqMAC, polejbqK2, mcdK1, lstMcd, jsjArea, ldmJsjLstidarea, jpjK2, lstJpjAC, xCjK1, lstXCJ, lbqJBQK2, lbqJBQLst2, spzGu, calcResultgd, volume2, volumeFormula2, itm)
                                    For idx As Integer = 1 To addValues2.Count Step 2
                                        If doneLst2.Contains(CStr(addValues2(idx))) Then
                                            Dim cachedResult As CalcResult = DirectCast(doneLst2(addValues2(idx)), CalcResult)
                                            itmMm1.Add(cachedResult.Copy(), CStr(addValues2(idx + 1)))
                                        Else
                                            Dim widthValue As Double = CDbl(addValues2(idx))
                                            If Not usenot Then
                                                widthValue = candheightInt
                                            End If
                                            If Math.Abs(ldmXS - 1) < 0.00001 Then
                                                calcResultgd.formula = LDMSearchString.GetStringByLDMID(6744) & volumeFormula2 & LDMSearchString.GetStringByLDMID(16974) & CTDbl(widthValue / 1000)
                                            Else
                                                calcResultgd.formula = LDMSearchString.GetStringByLDMID(16956) & volumeFormula2 & LDMSearchString.GetStringByLDMID(16974) & CTDbl(widthValue / 1000) & LDMSearchString.GetStringByLDMID(9938) & CTDbl(ldmXS)
                                            End If
                                            calcResultgd.result = volume2 * widthValue * ldmXS / 1000
                                            itmMm1.Add(calcResultgd.Copy(), CStr(addValues2(idx + 1)))
                                            doneLst2.Add(calcResultgd.Copy(), CStr(addValues2(idx)))
                                        End If
                                    Next
                                End If
                                xxBackClassnameResultgd.Add(itmMm2, itm)
                                xxBackClassnameResultQD.Add(itmMm1, itm)
                            End If
                        Else
                            xxBackClassnameResultgd.Add(itmMm2, itm)
                            xxBackClassnameResultQD.Add(itmMm1, itm)
                        End If
                    End If
                ' Items by IDs 14862, 16888, 14880, 16910: CalcFsQjArea receives the hole list,
                ' the colLDMQJ KD results (not the JB lists CalcLdmFsArea uses), ldmXS, the rule
                ' list and the txz height. The shortcut needs exact txz equality; without
                ' isQDDERule nothing is added.
                Case LDMSearchString.GetStringByLDMID(14862), LDMSearchString.GetStringByLDMID(16888), LDMSearchString.GetStringByLDMID(14880), LDMSearchString.GetStringByLDMID(16910)
                    If isSpzEqual Then
                        xxBackClassnameResultgd.Add(calcResultQD, itm)
                        xxBackClassnameResultQD.Add(calcResultgd, itm)
                    Else
                        Dim itmMm1 As New Collection
                        Dim itmMm2 As New Collection
                        If isQDDERule Then
                            Dim i1 As ArrayList = Nothing
                            Dim j1 As ArrayList = Nothing
                            If GetUserDefineRule(curType, itm, i1, j1) AndAlso txzGd = txzGu Then
                                Call CalcFsQjArea(ldmHoleLst, calcQJHJKD, calcQJResultKD, ldmXS, i1, txzGd, calcResultgd, itm)
                                xxBackClassnameResultgd.Add(calcResultgd, itm)
                                xxBackClassnameResultQD.Add(calcResultgd, itm)
                            Else
                                Call CalcFsQjArea(ldmHoleLst, calcQJHJKD, calcQJResultKD, ldmXS, i1, txzGd, calcResultgd, itm)
                                Call CalcFsQjArea(ldmHoleLst, calcQJHJKDAC, calcQJResultKDAC, ldmXS, j1, txzGu, calcResultQD, itm)
                                xxBackClassnameResultgd.Add(calcResultgd, itm)
                                xxBackClassnameResultQD.Add(calcResultQD, itm)
                            End If
                        End If
                    End If

                ' 门窗: sums the lengths of the ArcBlock members of a UnionBlock outline. A
                ' UnionBlock with no members skips the item via Continue For, so nothing is stored
                ' under 门窗. Any other outline type leaves the length at 0.
                Case "门窗"
                    Dim backshenglvK As Boolean = False
                    Dim backshenglv As Double = 0
                    If TypeOf (CurGraphy) Is UnionBlock Then
                        If DirectCast(CurGraphy, UnionBlock).data.Count = 0 Then
                            Continue For
                        End If
                        ' data is indexed from 1; only ArcBlock members are counted and other
                        ' members are ignored.
                        For ic = 1 To DirectCast(CurGraphy, UnionBlock).data.Count
                            If TypeOf (DirectCast(CurGraphy, UnionBlock).data(ic)) Is ArcBlock Then
                                backshenglv += DirectCast(DirectCast(CurGraphy, UnionBlock).data(ic), ArcBlock).CalcLen()
                                backshenglvK = True
                            End If
                        Next

                    End If
                    ' IsUserDefineRule is a different flag from isQDDERule. With at least one arc,
                    ' the summed length is divided by 1000: arcs of 1570 and 785 give 2.355, or,
                    ' with ldmXS 0.5, the formula "2.355*0.5" and the result 1.1775.
                    If IsUserDefineRule Then
                        If backshenglvK Then
                            '有值 转为米
                            If Math.Abs(ldmXS - 1.0) < 0.00001 Then
                                calcResultgd.formula = CTDbl(backshenglv / 1000)
                            Else
                                calcResultgd.formula = CTDbl(backshenglv / 1000) & "*" & CTDbl(ldmXS)
                            End If
                            calcResultgd.result = backshenglv * ldmXS / 1000
                        End If
                    End If
                    ' GetDedectionsCheckContent runs whether or not a length was set, and the same
                    ' object is stored in both collections.
                    Call GetDedectionsCheckContent(curEle, checkContentLst, MemoryProperDataClass.CurType, itm, calcResultgd)
                    xxBackClassnameResultgd.Add(calcResultgd, itm)
                    xxBackClassnameResultQD.Add(calcResultgd, itm)
                ' An item name matched by no case gets a zeroed lower result that is stored in
                ' neither collection.
                Case Else
                    calcResultgd.formula = ""
                    calcResultgd.result = 0.0
            End Select
        Next
        ' Post-processing happens only under isQDDERule. Each collection first goes through
        ' GetItemResult in its own mode; GetQDResult then receives both, and GetEnterpriseResult
        ' only the upper one. Without the flag, nothing further is done with the collections here.
        If isQDDERule Then
            Call GetItemResult(xxBackClassnameResultgd, BaseGraphy.Mode.ZDYDE)
            Call GetItemResult(xxBackClassnameResultQD, BaseGraphy.Mode.ZDYQD)
            Call GetQDResult(xxBackClassnameResultgd, xxBackClassnameResultQD)
            Call GetEnterpriseResult(xxBackClassnameResultQD)
        End If
    End Sub

#End Region

End Class
