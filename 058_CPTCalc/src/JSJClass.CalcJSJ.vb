' Works out the quantity items for the Revit element curEle. It first gathers the element's solid,
' related foundation parameters and the neighbouring elements that intersect it. It then walks the
' ordered item names from GetClassnameCount and fills one CalcResult pair per item. Each item is
' computed from the rule lists returned by GetUserDefineRule or GetItemAddValue when isQDDERule is
' set, and by GetDedectionsCheckContent otherwise. Results are stored by item name in two
' collections, textQDcjg and textKCjg, which are aggregated at the end only under isQDDERule.
' Several items leave volumes and lengths in locals that later items read, so the order of the
' item names matters.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Exceptions
Imports System.Math
Imports System.Windows.Forms

Partial Public Class JSJClass : Inherits BasicClass

#Region "集水井"
    ''' <summary>
    ''' Works entirely on instance state: curEle, m_doc and m_app, the category collections such as
    ''' colJSJ, colMtj, colDc2 and colZM2, and the flags IsUserDefineRule and isQDDERule. As a Sub
    ''' it returns nothing. Its outcome is what GetItemResult, GetQDResult and GetEnterpriseResult
    ''' do with the two result collections at the end. When isQDDERule is off, the collections are
    ''' built but not aggregated here.
    ''' </summary>
    Private Sub CalcJSJ()
        ' Every later step builds on this solid. When GetJSJSolid yields Nothing the method exits
        ' at once, so no item is added for the element.
        Dim jsjSolid As Solid = GetJSJSolid(curEle)
        If jsjSolid Is Nothing Then
            Exit Sub
        End If

#Region "筏板参数"
        ' GetFoundationDcParam fills nFBDeduction and pFBDcColl through its arguments. pFBDcColl
        ' is a 1-based VB Collection that may stay Nothing, so every later read of pFBDcColl(1) is
        ' guarded by a Nothing check and a Count check.
        Dim nFBDeduction As Integer = 0
        Dim pFBDcColl As Collection = Nothing
        Call GetFoundationDcParam(curEle, nFBDeduction, pFBDcColl)
#End Region

#Region "筏板参数"
        ' GetFoundationTfParam fills the TF height, the formwork area and the TF element. When
        ' pTFFormworkRevitElement stays Nothing, every TF item in the loop (TFWCMKMJ/GLLBMJ,
        ' TFWCMJ/GLCKMJ, TFYDBTJ/GZMKMJ, TFTJ/TFWY, BHHTT/XBHWJX, GBSKMJ) falls back to
        ' GetDedectionsCheckContent on curEle.
        Dim nTfHeight As Single = 0
        Dim nTFFormworkArea As Integer = 0
        Dim pTFFormworkRevitElement As Element = Nothing
        Call GetFoundationTfParam(curEle, nTfHeight, nTFFormworkArea, pTFFormworkRevitElement)
#End Region

#Region "筏板厚度"
        Dim nTHeight As Integer = 0
        ' nTHeight stays 0 unless a TF element exists, because GetComponentHeight writes it back
        ' through its third argument. The value then goes to the lowered-TF solid builder, the TF
        ' and HTT calculators and the GetWTFHW remark. IsVarySlopTF is a class-level flag; it is
        ' left unchanged when there is no TF element.
        If pTFFormworkRevitElement IsNot Nothing Then
            '如果对象是筏板，则计算筏板厚度
            ElevationLib.MemoryProperDataClass.GetComponentHeight(m_doc, pTFFormworkRevitElement, nTHeight)
            IsVarySlopTF = IsArrangeFromUpperSurface(pTFFormworkRevitElement)
        End If
#End Region

#Region "获取筏板与构件求交后的共用的体积"
        Dim pIntersectTfToCategory As TFIntersectCategory = Nothing
        ' pIntersectTfToCategory receives the volumes the TF element shares with other categories.
        ' Every CalcQDTFVol, CalcDETFVol, CalcQDHTTVol and CalcDEHTTVol call in the loop receives
        ' it, so it must exist before the loop starts.
        Call GetIntersectTF(pTFFormworkRevitElement, pIntersectTfToCategory)
#End Region

#Region "获取集水井的降板筏板实体"
        Dim qdTFSolid As Solid = Nothing
        ' With exactly one DC element, the lowered TF solid is built from that element; with none
        ' or several, it is built from curEle. The same one-element rule picks the bottom-face
        ' source in the TF items. A Nothing qdTFSolid later switches those items from
        ' CalcQDTFVol/CalcQDHTTVol to CalcDETFVol/CalcDEHTTVol.
        If pFBDcColl IsNot Nothing AndAlso pFBDcColl.Count = 1 Then
            qdTFSolid = CreateQDhttTFSolid(m_doc, m_app, pFBDcColl(1), nTHeight)
        Else
            qdTFSolid = CreateQDhttTFSolid(m_doc, m_app, curEle, nTHeight)
        End If

        ' htTFSolid is built from the TF element alone. It is the input to GetCommonTFCrossVolume,
        ' IsStander, the CalcDETFVol/CalcDEHTTVol paths and the built-in checks of the TFWCMJ and
        ' TFTJ items.
        Dim htTFSolid As Solid = CreateTFSolid(m_doc, m_app, pTFFormworkRevitElement)
#End Region

#Region "获取筏板共建的体积"
        ' These solid arrays start as Nothing. They are passed to the TF calculators, which may
        ' fill them, and later items hand them on: the WJTJ/DKTJ pair follows the TFWCMKMJ chain
        ' and the EleFoundationTF/StanderTF pair follows the TFWCMJ chain.
        Dim lstSolidCollForEleFoundationTF As Solid() = Nothing
        Dim lstSolidCollForStanderTF As Solid() = Nothing
        Dim lstSolidCollForWJTJ As Solid() = Nothing
        Dim lstSolidCollForDKTJ As Solid() = Nothing
        Dim pTfDeductionSetting As TFDeductionSetting = Nothing
        ' SetTFDeduction fills pTfDeductionSetting once, and GetCommonTFCrossVolume and every
        ' CalcDETFVol/CalcDEHTTVol call share it. The four collections created next start empty
        ' rather than Nothing, so the calculators that receive them always get an object, even
        ' before an earlier item has replaced them.
        Call SetTFDeduction(pTfDeductionSetting)
        Dim lstColeleMtj As New Collection
        Dim lstcolEleDLJC As New Collection
        Dim lstJSJForStanderTF As New Collection
        Dim lstColEleMtjForStanderTF As New Collection
        ' The shared TF cross volume is computed only on the built-in rule path; under
        ' IsUserDefineRule it is skipped entirely.
        If Not IsUserDefineRule Then
            Call GetCommonTFCrossVolume(m_doc, m_app, htTFSolid, pIntersectTfToCategory, pTfDeductionSetting, Nothing)
        End If
        Dim stanHeightForStanderTF As Double = 0
        ' IsStander returns the standard flag and writes the reference height into
        ' stanHeightForStanderTF. Both are used only by CalcDETFVol.
        Dim IsStanderForTF As Boolean = IsStander(htTFSolid, stanHeightForStanderTF)
        Dim lstColeleDLJCForStanderTF As Collection = Nothing
        Dim colZM2ForFoun As Collection = Nothing


        ' GetIntersectDc fills lstColeleDLJCForStanderTF from the DC elements. That collection is
        ' the element list handed to every CalcJsjDcVol call in the DC items.
        Call GetIntersectDc(pFBDcColl, lstColeleDLJCForStanderTF)

#End Region

#Region "获取集水井共同部分"
        Dim nZMDeduction As Integer = 0
        Dim nZMDczHeight As Double = 0
        Dim pZmSolidColl As Collection = Nothing
        ' GetFoundationZMParam returns the ZM deduction value, the ZM height and the ZM solids.
        ' When nZMDeduction is 0, both ZM items (ZMTJVOLUME and ZMDBMJ) fall back to
        ' GetDedectionsCheckContent on curEle, whatever isQDDERule says.
        Call GetFoundationZMParam(curEle, nZMDeduction, nZMDczHeight, Nothing, pZmSolidColl)

        ' GetJSJZMSolid reduces pZmSolidColl to one Solid, which the built-in ZMTJVOLUME path
        ' checks. GetIntersectZm reads the shared colZM2 and writes colZM2ForFoun, which every
        ' CalcJsjZmVol call receives.
        Dim lstZMSolid As Solid = GetJSJZMSolid(pZmSolidColl)
        GetIntersectZm(curEle, colZM2, colZM2ForFoun)

        Dim lstModuleFace As FaceArray = Nothing
        ' lstModuleFace holds the formwork faces of jsjSolid. GetJSJModuleArea, the non-tangent
        ' intersection check, and the ZMFHWCFS and ZMDBMJ items all reuse it.
        Call GetJSJModuleFace(curEle, jsjSolid, lstModuleFace)

        '读取组件高度
        Dim componentHeight As Double = 0
        ' componentHeight is read into a Double and goes only to CalcJsjWCFS and CalcJsjZmArea.
        ' bIsStandJSJ also goes to CalcJsjZmVol and CalcJsjDcArea.
        Call ElevationLib.MemoryProperDataClass.GetComponentHeight(m_doc, curEle, componentHeight)
        Dim bIsStandJSJ As Boolean = IsStandardJSJ(curEle)


        '读取集水井裙边的模板面积
        Dim dQbModuleArea As Double = GetJSJModuleArea(lstModuleFace)
        ' The bottom graphic may be Nothing, in which case dQBArea stays 0; otherwise dQBArea
        ' takes the block's CalcLen result. dQBArea and dQbModuleArea are used only by CalcJsjWCFS
        ' and CalcJsjZmArea.
        Dim pQBGraphy As CadLib.GraphicsBlock = GetJSJBottomAreaGraphy(m_doc, m_app, curEle)
        Dim dQBArea As Double = 0
        If pQBGraphy IsNot Nothing Then
            dQBArea = pQBGraphy.CalcLen()
        End If

        Dim jsjDcSolid As Solid = Nothing
        Dim jsjDeductionSolid As Solid = Nothing


        Dim jsjDeductionFace As FaceArray = Nothing
        Dim dcArea As Double = 0
        Dim dcVolume As Double = 0
        ' Three cases set the DC deduction solid and faces. With no DC element, both stay Nothing;
        ' DCWCMJ leaves early on that same condition, so it never reads them. With one DC element,
        ' CreateDCSolid builds a solid from nFBDeduction: if that fails, jsjSolid and its
        ' calculation faces stand in, otherwise GetDCModuleFace supplies the faces and receives
        ' dcVolume and dcArea. With several, jsjSolid is used directly. jsjDcSolid, the union
        ' seeded with the first DC element, is set whenever the collection is non-empty.
        If pFBDcColl IsNot Nothing AndAlso pFBDcColl.Count > 0 Then
            jsjDcSolid = Intersect.GetUnionSolid(pFBDcColl(1), pFBDcColl) '获取多扣板的实体集合
            dcVolume = GetDcArea(pFBDcColl)
            If pFBDcColl.Count = 1 Then
                jsjDeductionSolid = CreateDCSolid(m_doc, m_app, pFBDcColl(1), nFBDeduction)
                If jsjDeductionSolid Is Nothing Then
                    jsjDeductionSolid = jsjSolid
                    jsjDeductionFace = GetNeedCalcModuleFace(jsjSolid)
                Else
                    jsjDeductionFace = GetDCModuleFace(pFBDcColl(1), jsjDeductionSolid, dcVolume, dcArea)
                End If
            Else
                jsjDeductionSolid = jsjSolid
                jsjDeductionFace = GetNeedCalcModuleFace(jsjSolid)
            End If
        End If

        ' These collections can be reassigned by up to three filtering passes below, and the last
        ' pass that runs decides what later code sees. With IsUserDefineRule off, lstColeleJSJ
        ' ends as the FilterHTTIntersectElement result. With it on, lstColeleJSJ keeps the
        ' FilterIntersectJSJ result computed next.
        Dim lstColeleMtjForDeductionDC As Collection = Nothing
        Dim lstColeleDLJCForDeductionDC As Collection = Nothing
        Dim lstColeleZJForDeductionDC As Collection = Nothing
        Dim lstColeleJSJForDeductionDC As Collection = Nothing
        '筛选相交的集水井
        Dim lstColeleGBJ As Collection = FilterIntersectElement(curEle, colJSJ, True)
        '筛选与当前构件相交的集水井，处理重叠的集水井
        Dim lstColeleJSJ As Collection = FilterIntersectJSJ(curEle, lstColeleGBJ)
        '筛选与当前构件相交的梁

        If Not IsUserDefineRule Then
            ' First pass: the elements of each category that intersect curEle, filtered with True
            ' as the third argument. The Mtj, DLJC, JSJ, Dc2 and ZJ results are the ones passed to
            ' GetIntersectModuleNotTangent.
            lstColeleMtjForDeductionDC = FilterIntersectElement(curEle, colMtj, True)
            lstColeleDLJCForDeductionDC = FilterIntersectElement(curEle, colDLJC, True)
            lstColeleJSJ = FilterIntersectElement(curEle, colJSJ, True)
            lstColeleJSJForDeductionDC = FilterIntersectElement(curEle, colDc2, True)
            lstColeleZJForDeductionDC = FilterIntersectElement(curEle, colZJ, True)
            Dim lstColeleKJZForDeductionDC As Collection = FilterIntersectElement(curEle, colKJZ, True)
            Dim lstColeleQZForDeductionDC As Collection = FilterIntersectElement(curEle, colQZ, True)
            Dim lstColeleLLForDeductionDC As Collection = FilterIntersectElement(curEle, colGirder, True)
            Dim lstColeleTqzForDeductionDC As Collection = FilterIntersectElement(curEle, colLL, True)
            Dim lstColeleTQForDeductionDC As Collection = FilterIntersectElement(curEle, colTQ, True)
            Dim lstColeleXJBForDeductionDC As Collection = FilterIntersectElement(curEle, colXJB, True)

#Region "检查构件是否相交且非相切"
            ' This check runs jsjSolid and lstModuleFace against the filtered neighbours using the
            ' base-class routine. It runs only on the built-in path, after all five lists above
            ' are filled.
            Call MyBase.GetIntersectModuleNotTangent(jsjSolid, lstModuleFace, lstColeleZJForDeductionDC,
                                   lstColeleMtjForDeductionDC, lstColeleDLJCForDeductionDC,
                                   lstColeleJSJ, Nothing, Nothing,
                                   lstColeleJSJForDeductionDC, Nothing)
#End Region
        End If

        If Not IsUserDefineRule Then
            ' Second pass: the same categories are filtered against the ZM solids from
            ' GetFoundationZMParam instead of curEle. The results replace those of the first pass.
            lstColeleMtjForDeductionDC = FilterZMIntersectElement(pZmSolidColl, colMtj)
            lstColeleDLJCForDeductionDC = FilterZMIntersectElement(pZmSolidColl, colDLJC)
            lstColeleJSJ = FilterZMIntersectElement(pZmSolidColl, colJSJ)
            lstColeleJSJForDeductionDC = FilterZMIntersectElement(pZmSolidColl, colDc2)
            lstColeleZJForDeductionDC = FilterZMIntersectElement(pZmSolidColl, colZJ)
            Dim lstColeleKJZForDeductionDC As Collection = FilterZMIntersectElement(pZmSolidColl, colKJZ)
            Dim lstColeleQZForDeductionDC As Collection = FilterZMIntersectElement(pZmSolidColl, colQZ)
            Dim lstColeleLLForDeductionDC As Collection = FilterZMIntersectElement(pZmSolidColl, colGirder)
            Dim lstColeleTqzForDeductionDC As Collection = FilterZMIntersectElement(pZmSolidColl, colLL)
            Dim lstColeleTQForDeductionDC As Collection = FilterZMIntersectElement(pZmSolidColl, colTQ)
            Dim lstColeleXJBForDeductionDC As Collection = FilterZMIntersectElement(pZmSolidColl, colXJB)

        End If

#End Region

#Region "获取集水井的顶面正投影面"
        Dim topFace As CurveArray = Nothing
        Dim holeInfoColl As Collection = Nothing
        Dim holeHeightColl As Double() = Nothing
        ' GetJSJTopFaceAndHole fills the top outline, the hole descriptions and one height per
        ' hole. holeInfoColl feeds GetHoleHeight, GetJSJHoleMtjAndDcPly and every CalcJsjGbArea
        ' call; holeHeightColl goes to CalcNCArea.
        Call GetJSJTopFaceAndHole(jsjSolid, topFace, holeInfoColl, holeHeightColl)

        Dim dJSJHoleHeight As Double = GetHoleHeight(jsjSolid, holeInfoColl)
#End Region

#Region "集水井洞内部分"
        Dim jsjHoleMtjPlyArea As Double = 0
        Dim jsjHoleDcPlyArea As Double = 0
        ' The Mtj and Dc ply areas inside the holes come back through the two Doubles passed in,
        ' which start at 0.
        Call GetJSJHoleMtjAndDcPly(curEle, colMtj, holeInfoColl, jsjHoleMtjPlyArea, jsjHoleDcPlyArea)

        ' fHoleFaceArr starts as an empty FaceArray rather than Nothing, so the NCMKMJ and WCFS
        ' items always receive an object. dHoleLen and sHoleMod come back from the same call.
        Dim fHoleFaceArr As FaceArray = New FaceArray
        Dim dHoleLen As Double = 0
        Dim sHoleMod As String = ""
        Call GetJSJHoleModuleFace(curEle, jsjSolid, fHoleFaceArr, dHoleLen, sHoleMod)
#End Region

#Region "提取外墙特徵描述"
        ' GetTQD reads curEle's values under the CQMC label; -1 and the empty strings are the
        ' starting values it may overwrite. IsMs turns strQDMS into the flag used by
        ' AddTQDCharacteristic and AddTQDRemark.
        Dim qdTG As Integer = -1, qdTHDY As Integer = -1
        Dim strQDMS As String = String.Empty, strKCKMS As String = ""
        Call GetTQD(curEle, ColumnName.CQMC.GetLabel(), qdTG, qdTHDY, strQDMS, strKCKMS)
        Dim bIsMS As Boolean = IsMs(strQDMS)
#End Region

        Dim pHtJsjDeductionSetting As HTTDeductionSetting = Nothing
        ' pHtJsjDeductionSetting is filled here. The third filtering pass below then works on
        ' curEle together with the TF element.
        Call SetHTTDeduction(pHtJsjDeductionSetting)

        ' Third pass, again only without IsUserDefineRule: filtering against curEle and the TF
        ' element. It overwrites the Mtj, DLJC, JSJ, Dc2 and ZJ results of the earlier passes. The
        ' lstColeleJSJ set here is what CalcJsjVol receives in the DJTFMJ and DJTFJ items.
        If Not IsUserDefineRule Then
            lstColeleMtjForDeductionDC = FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colMtj)
            lstColeleDLJCForDeductionDC = FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colDLJC)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colPole)
            lstColeleJSJ = FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colJSJ)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colJCL)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colTXJC)
            lstColeleJSJForDeductionDC = FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colDc2)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colZM2)

            lstColeleZJForDeductionDC = FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colZJ)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colKJZ)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colQZ)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colGirder)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colLL)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colTQ)
            Call FilterHTTIntersectElement(curEle, pTFFormworkRevitElement, colXJB)
        End If

#Region "获取文字列表"
        ' TextColl lists the item names configured for the current type, and OrderCountItem must
        ' sort it before the loop. TFWCMKMJ/GLLBMJ and TFWCMJ/GLCKMJ set volumes that
        ' TFYDBTJ/GZMKMJ and TFTJ/TFWY read, and those in turn feed GBSKMJ and BHHTT/XBHWJX. An
        ' item reached before its producer reads the initial 0 values declared below.
        Dim TextColl As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)

        OrderCountItem(TextColl)
        ' textQDcjg and textKCjg are keyed by item name. VB Collection.Add throws when the key
        ' already exists, so each name in TextColl must be distinct.
        Dim textQDcjg As New Collection
        Dim textKCjg As New Collection
        ' These locals carry results between items. dQdMsVolume and dNoOrgVolume, with their
        ' negative flags, come from TFWCMKMJ/GLLBMJ. dQDVolume and dNoOrgVolume2 come from
        ' TFWCMJ/GLCKMJ. dQDLen and dKCLen come from TFYDBTJ/GZMKMJ, and dQDYXLen and dKCYXLen
        ' from TFTJ/TFWY. In each pair, the QD half follows the QD rule list and the KC half the
        ' KC list.
        Dim dQDVolume As Double = 0
        Dim dQdMsVolume As Double = 0
        Dim bIsQDFormulaNegative As Boolean = False
        Dim bIsQdMsFormulaNegative As Boolean = False
        Dim dQDYXLen As Double = 0
        Dim dQDLen As Double = 0
        Dim dNoOrgVolume2 As Double = 0
        Dim dNoOrgVolume As Double = 0
        Dim bIsNoOrgFormulaNegative2 As Boolean = False
        Dim bIsNoOrgFormulaNegative As Boolean = False
        Dim dKCYXLen As Double = 0
        Dim dKCLen As Double = 0
#End Region
        ' strRuleName is the same CurType string that GetClassnameCount and
        ' GetDedectionsCheckContent receive; it serves as the rule name for every
        ' GetUserDefineRule call.
        Dim strRuleName As String = ElevationLib.MemoryProperDataClass.CurType

#Region "特征列"
        ' strCharacteristic is built by appending, in this order: curEle's own characteristic, the
        ' TQD values, the YSDM value and the annotation. The finished string is copied into every
        ' CalcResult created in the loop.
        Dim strCharacteristic As String = ""
        AddCharacteristic(curEle, strCharacteristic)
        AddTQDCharacteristic(qdTG, qdTHDY, bIsMS, strKCKMS, strCharacteristic)

#Region "要素代码"
        ' The YSDM value is read from the element's type (GetTypeId), not from the instance.
        Dim sMTDM As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), ColumnName.YSDM.GetLabel(), m_doc)
        AddCharacteristic(ColumnName.YSDM.GetLabel(), sMTDM, strCharacteristic)
#End Region

        AddAnnotation(curEle, strCharacteristic)
#End Region

#Region "遍历计算每个项目清单"
        ' Each item starts two results: calcInfoOne for the QD side and calcInfoOneKC for the KC
        ' side, both with the same characteristic and remark. When only one list applies, or the
        ' built-in path runs, only calcInfoOne is filled, and that one object is added to both
        ' collections.
        For Each textname As String In TextColl
            Dim textItemColl As New Collection
            Dim calcInfoOne As New CptLib.CalcResult
            calcInfoOne.characteristic = strCharacteristic
            calcInfoOne.remark = CStr(GetRemark(curEle, curValue.cptClass, textname))
            Dim calcInfoOneKC As New CptLib.CalcResult
            calcInfoOneKC.characteristic = strCharacteristic
            calcInfoOneKC.remark = CStr(GetRemark(curEle, curValue.cptClass, textname))

            ' Item names are matched against RuleProject members turned into strings with
            ' ToString, so the names in TextColl must equal those member names. Several Cases list
            ' two members that share one calculation.
            Select Case textname
                Case RuleProject.DJTFMJ.ToString()
#Region "模板对接墙面积"
                    ' The curEle TQD data is added to the remarks of both results before any
                    ' calculation.
                    AddTQDRemark(qdTG, qdTHDY, bIsMS, strKCKMS, calcInfoOne, calcInfoOneKC)

                    Dim dParentHeight As Double = 0
                    If jsjSolid IsNot Nothing Then
                        ' Converts the solid's volume from Revit's internal cubic feet to cubic
                        ' metres (0.3048³ ≈ 0.0283168); for example, 10 ft³ gives about 0.283 m³.
                        ' dParentHeight therefore carries a volume into CalcJsjVol.
                        dParentHeight = jsjSolid.Volume * 0.3048 * 0.3048 * 0.3048
                    End If
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        ' When GetUserDefineRule returns True, only the QD list is evaluated and
                        ' the same result goes to both collections. When it returns False, the QD
                        ' and KC lists are evaluated into separate results.
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            CalcJsjVol(jsjSolid, dParentHeight, subQdList,
                                       lstColeleJSJ, calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            CalcJsjVol(jsjSolid, dParentHeight, subQdList,
                                       lstColeleJSJ, calcInfoOne, textname)
                            CalcJsjVol(jsjSolid, dParentHeight, subKcList,
                                       lstColeleJSJ, calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
#Region "非用户自定义规则程序"
                        ' Built-in path: GetDedectionsCheckContent receives curEle and fills
                        ' calcInfoOne, and that one object goes into both collections.
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
#End Region
                    End If
#End Region
                ' Same flow as DJTFMJ, except that no TQD remark is added.
                Case RuleProject.DJTFJ.ToString()
#Region "电缆穿墙套管"
                    Dim dParentHeight As Double = 0
                    If jsjSolid IsNot Nothing Then
                        dParentHeight = jsjSolid.Volume * 0.3048 * 0.3048 * 0.3048
                    End If
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            CalcJsjVol(jsjSolid, dParentHeight, subQdList,
                                       lstColeleJSJ, calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            CalcJsjVol(jsjSolid, dParentHeight, subQdList,
                                       lstColeleJSJ, calcInfoOne, textname)
                            CalcJsjVol(jsjSolid, dParentHeight, subKcList,
                                       lstColeleJSJ, calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If

#End Region
                Case RuleProject.ZMFHWCFS.ToString()
#Region "止母板孔洞个数"
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            ' CalcJsjWCFS receives the module faces, their total area, the
                            ' standard flag, the bottom graphic value and the component height,
                            ' plus the rule list for the side being filled.
                            CalcJsjWCFS(jsjSolid, lstModuleFace,
                                        dQbModuleArea, bIsStandJSJ,
                                        dQBArea, componentHeight, subQdList,
                                        calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            CalcJsjWCFS(jsjSolid, lstModuleFace,
                                        dQbModuleArea, bIsStandJSJ,
                                        dQBArea, componentHeight, subQdList,
                                        calcInfoOne, textname)
                            CalcJsjWCFS(jsjSolid, lstModuleFace,
                                        dQbModuleArea, bIsStandJSJ,
                                        dQBArea, componentHeight, subKcList,
                                        calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If

                    Else
                        ' The built-in path passes lstModuleFace, not curEle, to
                        ' GetDedectionsCheckContent.
                        GetDedectionsCheckContent(lstModuleFace, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If
#End Region
                Case RuleProject.ZMTJVOLUME.ToString()
#Region "止母板体积"
                    ' A zero nZMDeduction bypasses the ZM calculation in both rule modes. After
                    ' the fallback result is added, Continue For skips the rest of the Case.
                    If nZMDeduction = 0 Then
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            ' CalcJsjZmVol takes both the ZM solid collection and the single
                            ' reduced solid, plus nZMDczHeight and colZM2ForFoun from
                            ' GetIntersectZm.
                            CalcJsjZmVol(pZmSolidColl, lstZMSolid,
                                            bIsStandJSJ, nZMDczHeight,
                                            subQdList, colZM2ForFoun,
                                            calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            CalcJsjZmVol(pZmSolidColl, lstZMSolid,
                                            bIsStandJSJ, nZMDczHeight,
                                            subQdList, colZM2ForFoun,
                                            calcInfoOne, textname)
                            CalcJsjZmVol(pZmSolidColl, lstZMSolid,
                                            bIsStandJSJ, nZMDczHeight,
                                            subKcList, colZM2ForFoun,
                                            calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
                        ' The built-in path checks the single ZM solid.
                        GetDedectionsCheckContent(lstZMSolid, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If
#End Region
                Case RuleProject.ZMDBMJ.ToString()
#Region "止母板底部面积"
                    ' Same zero-deduction fallback as ZMTJVOLUME. Beyond it, ZMDBMJ works from the
                    ' module faces and areas of jsjSolid, not from the ZM solids.
                    If nZMDeduction = 0 Then
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then

                            CalcJsjZmArea(jsjSolid, lstModuleFace,
                                           dQbModuleArea,
                                           dQBArea, componentHeight,
                                           subQdList, bIsStandJSJ,
                                           calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)

                        Else

                            CalcJsjZmArea(jsjSolid, lstModuleFace,
                                           dQbModuleArea,
                                           dQBArea, componentHeight,
                                           subQdList, bIsStandJSJ,
                                           calcInfoOne, textname)
                            CalcJsjZmArea(jsjSolid, lstModuleFace,
                                           dQbModuleArea,
                                           dQBArea, componentHeight,
                                           subKcList, bIsStandJSJ,
                                           calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
                        GetDedectionsCheckContent(lstModuleFace, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If
#End Region
                Case RuleProject.NCMKMJ.ToString()
#Region "内侧模板面积"
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            ' NCMKMJ and WCFS both call CalcNCArea with the hole faces, the
                            ' per-hole heights, dHoleLen and sHoleMod. They differ only in the
                            ' rule lists GetUserDefineRule returns for each item name.
                            CalcNCArea(jsjSolid, fHoleFaceArr, holeHeightColl,
                                       dHoleLen, sHoleMod,
                                       subQdList, calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            CalcNCArea(jsjSolid, fHoleFaceArr, holeHeightColl,
                                       dHoleLen, sHoleMod,
                                       subQdList, calcInfoOne, textname)
                            CalcNCArea(jsjSolid, fHoleFaceArr, holeHeightColl,
                                       dHoleLen, sHoleMod,
                                       subKcList, calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
                        ' The built-in path checks the hole faces collected before the loop.
                        GetDedectionsCheckContent(fHoleFaceArr, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If
#End Region
                Case RuleProject.WCFS.ToString()
#Region "外侧面积"
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            CalcNCArea(jsjSolid, fHoleFaceArr, holeHeightColl,
                                       dHoleLen, sHoleMod,
                                       subQdList, calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            CalcNCArea(jsjSolid, fHoleFaceArr, holeHeightColl,
                                       dHoleLen, sHoleMod,
                                       subQdList, calcInfoOne, textname)
                            CalcNCArea(jsjSolid, fHoleFaceArr, holeHeightColl,
                                       dHoleLen, sHoleMod,
                                       subKcList, calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
                        GetDedectionsCheckContent(fHoleFaceArr, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If
#End Region
                Case RuleProject.DCTJVOLUME.ToString()
#Region "多扣板体积"
                    ' Without DC elements, the DC items fall back to curEle and skip the rest of
                    ' the Case.
                    If pFBDcColl Is Nothing OrElse pFBDcColl.Count = 0 Then
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If

                    Dim qdTgForDC As Integer = -1, qdTHDYForDC As Integer = -1
                    Dim strQDMSForDC As String = String.Empty, strKCKMSForDC As String = ""
                    ' The TQD data here is read from the first DC element under the DCMC label,
                    ' and its remark is added to both results before the volume is calculated.
                    Call GetTQD(pFBDcColl(1), ColumnName.DCMC.GetLabel(), qdTgForDC, qdTHDYForDC, strQDMSForDC, strKCKMSForDC)
                    Dim bIsMSForDC As Boolean = IsMs(strQDMSForDC)
                    AddTQDRemark(qdTgForDC, qdTHDYForDC, bIsMSForDC, strKCKMSForDC, calcInfoOne, calcInfoOneKC)

                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            ' CalcJsjDcVol receives the DC collection, the union solid, dcVolume,
                            ' nFBDeduction and the DC intersection list built by GetIntersectDc.
                            CalcJsjDcVol(pFBDcColl, jsjDcSolid,
                                         dcVolume, nFBDeduction,
                                         subQdList, lstColeleDLJCForStanderTF,
                                         calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            CalcJsjDcVol(pFBDcColl, jsjDcSolid,
                                         dcVolume, nFBDeduction,
                                         subQdList, lstColeleDLJCForStanderTF,
                                         calcInfoOne, textname)
                            CalcJsjDcVol(pFBDcColl, jsjDcSolid,
                                         dcVolume, nFBDeduction,
                                         subKcList, lstColeleDLJCForStanderTF,
                                         calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If

                    Else
                        ' The built-in path checks the union of the DC solids.
                        GetDedectionsCheckContent(jsjDcSolid, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If
#End Region
                Case RuleProject.DCTJ.ToString()
#Region "多扣板体积"
                    ' DCTJ repeats DCTJVOLUME without the DC TQD remark.
                    If pFBDcColl Is Nothing OrElse pFBDcColl.Count = 0 Then
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            CalcJsjDcVol(pFBDcColl, jsjDcSolid,
                                         dcVolume, nFBDeduction,
                                         subQdList, lstColeleDLJCForStanderTF,
                                         calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            CalcJsjDcVol(pFBDcColl, jsjDcSolid,
                                         dcVolume, nFBDeduction,
                                         subQdList, lstColeleDLJCForStanderTF,
                                         calcInfoOne, textname)
                            CalcJsjDcVol(pFBDcColl, jsjDcSolid,
                                         dcVolume, nFBDeduction,
                                         subKcList, lstColeleDLJCForStanderTF,
                                         calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If

                    Else
                        GetDedectionsCheckContent(jsjDcSolid, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If
#End Region
                Case RuleProject.DCWCMJ.ToString()
#Region "多扣板外侧面积"
                    If pFBDcColl Is Nothing OrElse pFBDcColl.Count = 0 Then
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            ' The deduction solid and faces chosen before the loop are used here.
                            ' dcArea is still 0 unless the single-DC branch passed it to
                            ' GetDCModuleFace.
                            CalcJsjDcArea(pFBDcColl, jsjDeductionSolid, jsjDeductionFace,
                                          bIsStandJSJ, dcArea, nFBDeduction,
                                          subQdList, calcInfoOne, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            CalcJsjDcArea(pFBDcColl, jsjDeductionSolid, jsjDeductionFace,
                                          bIsStandJSJ, dcArea, nFBDeduction,
                                          subQdList, calcInfoOne, textname)
                            CalcJsjDcArea(pFBDcColl, jsjDeductionSolid, jsjDeductionFace,
                                          bIsStandJSJ, dcArea, nFBDeduction,
                                          subKcList, calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If

                    Else
                        ' The built-in path checks the deduction faces, which are set whenever
                        ' this point is reached because the empty case has already left.
                        GetDedectionsCheckContent(jsjDeductionFace, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If
#End Region
                Case RuleProject.GBMJ.ToString()
#Region "洞边长"
                    ' The results for the QD list gather in textKCcjgByHole and those for the KC
                    ' list in textQDcjgByHole. They are then added to textQDcjg and textKCjg
                    ' respectively, so QD results still end up in the QD collection. Both nested
                    ' collections are added even when empty, as in the built-in branch.
                    Dim textQDcjgByHole As New Collection
                    Dim textKCcjgByHole As New Collection
                    If isQDDERule Then
                        Dim subQdList As Collection = Nothing
                        Dim subKcList As Collection = Nothing
                        ' GetItemAddValue returns flat lists of pairs. The odd 1-based positions
                        ' hold the value passed to CalcJsjGbArea, and the even positions hold the
                        ' key the result is stored under, so each list must have an even count.
                        ' Neither list is checked for Nothing before Count is read.
                        Call GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, textname, RuleProject.GBMJ.ToString(), subQdList, subKcList)
                        Dim mergerResultByHole As New Collection
                        If subQdList.Count > 0 Then
                            Dim nQdCount As Integer = subQdList.Count
                            Dim dQdValue As Double = 0
                            ' Pairs with the same value are calculated once, because
                            ' mergerResultByHole caches a copy under the value. For example, with
                            ' {0.5, "A", 0.5, "B"}, index 1 computes 0.5, stores it under "A" and
                            ' caches it; index 3 finds the cache entry and copies it under "B".
                            ' Copy() keeps the stored entries independent of the reused result
                            ' object.
                            For index As Integer = 1 To nQdCount Step 2
                                If mergerResultByHole.Contains(subQdList(index)) Then
                                    calcInfoOneKC = CType(mergerResultByHole(subQdList(index)), CptLib.CalcResult).Copy()
                                    textKCcjgByHole.Add(calcInfoOneKC.Copy(), subQdList(index + 1))
                                Else
                                    dQdValue = subQdList(index)
                                    CalcJsjGbArea(dQdValue, holeInfoColl, calcInfoOneKC)
                                    textKCcjgByHole.Add(calcInfoOneKC.Copy(), subQdList(index + 1))
                                    mergerResultByHole.Add(calcInfoOneKC.Copy(), subQdList(index))
                                End If
                            Next
                        End If

                        ' The KC walk shares the same cache, so a value already computed for the
                        ' QD list is copied instead of recalculated.
                        If subKcList.Count > 0 Then
                            Dim nKcCount As Integer = subKcList.Count
                            Dim dKcValue As Double = 0
                            For index As Integer = 1 To nKcCount Step 2
                                If mergerResultByHole.Contains(subKcList(index)) Then
                                    calcInfoOne = CType(mergerResultByHole(subKcList(index)), CptLib.CalcResult).Copy()
                                    textQDcjgByHole.Add(calcInfoOne.Copy(), subKcList(index + 1))
                                Else
                                    dKcValue = subKcList(index)
                                    CalcJsjGbArea(dKcValue, holeInfoColl, calcInfoOne)
                                    textQDcjgByHole.Add(calcInfoOne.Copy(), subKcList(index + 1))
                                    mergerResultByHole.Add(calcInfoOne.Copy(), subKcList(index))
                                End If
                            Next
                        End If
                        ' The nested per-hole collections, not single results, are stored under
                        ' the item name, so the final aggregation sees a collection for GBMJ.
                        textQDcjg.Add(textKCcjgByHole, textname)
                        textKCjg.Add(textQDcjgByHole, textname)
                    Else
                        textQDcjg.Add(textKCcjgByHole, textname)
                        textKCjg.Add(textQDcjgByHole, textname)
                    End If
#End Region
                Case RuleProject.TFWCMKMJ.ToString(), RuleProject.GLLBMJ.ToString()
#Region "筏板外侧模板面积"
                    ' Without a TF element the result is zeroed and checked against curEle. None
                    ' of the shared TF volumes is set in that case.
                    If pTFFormworkRevitElement Is Nothing Then
                        calcInfoOne.formula = ""
                        calcInfoOne.result = 0

                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If
                    ' The bottom face comes from the single DC element when there is exactly one,
                    ' otherwise from curEle. If no face is found, Continue For skips the item
                    ' without adding anything, so it is missing from both collections and the
                    ' shared volumes keep their earlier values.
                    Dim dBtmFace As CadLib.GraphicsBlock = Nothing
                    If pFBDcColl IsNot Nothing AndAlso pFBDcColl.Count = 1 Then
                        dBtmFace = BaseGraphy.GetBoardBottomAreaObj(pFBDcColl(1))
                    Else
                        dBtmFace = CalcGeometry2D.GetBottomFace(curEle)
                    End If
                    If dBtmFace Is Nothing Then
                        Continue For
                    End If

                    ' dArea is used only by CalcQDTFVol; the CalcDETFVol path takes the standard
                    ' height and standard flag instead.
                    Dim dArea As Double = dBtmFace.CalcArea()
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            ' With a lowered TF solid, CalcQDTFVol runs; otherwise CalcDETFVol
                            ' runs on htTFSolid. The return value lands in dQdMsVolume, which
                            ' TFYDBTJ/GZMKMJ and GBSKMJ read later.
                            If qdTFSolid IsNot Nothing Then
                                dQdMsVolume = CalcQDTFVol(pTFFormworkRevitElement, qdTFSolid, dBtmFace, dArea, nTHeight, pIntersectTfToCategory,
                                              subQdList, calcInfoOne, bIsQdMsFormulaNegative, lstSolidCollForWJTJ, lstcolEleDLJC, textname)
                            Else
                                dQdMsVolume = CalcDETFVol(htTFSolid, stanHeightForStanderTF, nTHeight,
                                                  IsStanderForTF, pTfDeductionSetting, pIntersectTfToCategory,
                                                  subQdList, calcInfoOne, bIsQdMsFormulaNegative, lstSolidCollForWJTJ, lstcolEleDLJC, textname)
                            End If


                            ' With a single rule list, the QD outcome is copied into the KC-side
                            ' variables: volume, negative flag, solid list and element list. Later
                            ' items then see the same inputs on both sides.
                            dNoOrgVolume = dQdMsVolume
                            bIsNoOrgFormulaNegative = bIsQdMsFormulaNegative
                            lstSolidCollForDKTJ = lstSolidCollForWJTJ
                            lstColEleMtjForStanderTF = lstcolEleDLJC

                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            If qdTFSolid IsNot Nothing Then
                                dQdMsVolume = CalcQDTFVol(pTFFormworkRevitElement, qdTFSolid, dBtmFace, dArea, nTHeight, pIntersectTfToCategory,
                                              subQdList, calcInfoOne, bIsQdMsFormulaNegative, lstSolidCollForWJTJ, lstcolEleDLJC, textname)
                                ' Here the KC list is evaluated on its own, and its outputs go to
                                ' dNoOrgVolume, its flag, lstSolidCollForDKTJ and
                                ' lstColEleMtjForStanderTF instead of being copied.
                                dNoOrgVolume = CalcQDTFVol(pTFFormworkRevitElement, qdTFSolid, dBtmFace, dArea, nTHeight, pIntersectTfToCategory,
                                                  subKcList, calcInfoOneKC, bIsNoOrgFormulaNegative, lstSolidCollForDKTJ, lstColEleMtjForStanderTF, textname)
                            Else
                                dQdMsVolume = CalcDETFVol(htTFSolid, stanHeightForStanderTF, nTHeight,
                                                  IsStanderForTF, pTfDeductionSetting, pIntersectTfToCategory,
                                                  subQdList, calcInfoOne, bIsQdMsFormulaNegative, lstSolidCollForWJTJ, lstcolEleDLJC, textname)
                                dNoOrgVolume = CalcDETFVol(htTFSolid, stanHeightForStanderTF, nTHeight,
                                                  IsStanderForTF, pTfDeductionSetting, pIntersectTfToCategory,
                                                  subKcList, calcInfoOneKC, bIsNoOrgFormulaNegative, lstSolidCollForDKTJ, lstColEleMtjForStanderTF, textname)
                            End If
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
                        ' Built-in path: a negative dQdMsVolume is clamped to 0, and calcInfoOne
                        ' is added as it stands to both collections.
                        If dQdMsVolume < 0 Then
                            dQdMsVolume = 0
                        End If
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If

#End Region

                Case RuleProject.TFWCMJ.ToString(), RuleProject.GLCKMJ.ToString()
#Region "筏板外侧面积"
                    If pTFFormworkRevitElement Is Nothing Then
                        calcInfoOne.formula = ""
                        calcInfoOne.result = 0

                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            ' Same pattern as TFWCMKMJ, but always through CalcDETFVol on
                            ' htTFSolid. The QD output goes to dQDVolume, and
                            ' lstSolidCollForEleFoundationTF and lstColeleMtj carry the related
                            ' solids and elements on to TFTJ/TFWY.
                            dQDVolume = CalcDETFVol(htTFSolid, stanHeightForStanderTF,
                             nTHeight, IsStanderForTF,
                             pTfDeductionSetting, pIntersectTfToCategory, subQdList,
                             calcInfoOne, bIsQDFormulaNegative, lstSolidCollForEleFoundationTF, lstColeleMtj, textname)
                            ' With a single rule list, the KC-side set (dNoOrgVolume2,
                            ' bIsNoOrgFormulaNegative2, lstSolidCollForStanderTF,
                            ' lstJSJForStanderTF) mirrors the QD outputs.
                            dNoOrgVolume2 = dQDVolume
                            bIsNoOrgFormulaNegative2 = bIsQDFormulaNegative
                            lstSolidCollForStanderTF = lstSolidCollForEleFoundationTF
                            lstJSJForStanderTF = lstColeleMtj

                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            dQDVolume = CalcDETFVol(htTFSolid, stanHeightForStanderTF,
                             nTHeight, IsStanderForTF,
                             pTfDeductionSetting, pIntersectTfToCategory, subQdList,
                             calcInfoOne, bIsQDFormulaNegative, lstSolidCollForEleFoundationTF, lstColeleMtj, textname)
                            dNoOrgVolume2 = CalcDETFVol(htTFSolid, stanHeightForStanderTF,
                             nTHeight, IsStanderForTF,
                             pTfDeductionSetting, pIntersectTfToCategory, subKcList,
                             calcInfoOneKC, bIsNoOrgFormulaNegative2, lstSolidCollForStanderTF, lstJSJForStanderTF, textname)

                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
                        If dQDVolume < 0 Then
                            dQDVolume = 0
                        End If
                        ' The built-in path passes htTFSolid to GetDedectionsCheckContent after
                        ' clamping dQDVolume at 0.
                        GetDedectionsCheckContent(htTFSolid, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If



#End Region
                Case RuleProject.TFYDBTJ.ToString(), RuleProject.GZMKMJ.ToString()
#Region "台阶部分筏板体积(含底板)"
                    If pTFFormworkRevitElement Is Nothing Then
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If
                    ' Bottom-face selection matches TFWCMKMJ, and a missing face again skips the
                    ' item without adding it.
                    Dim dBtmFace As CadLib.GraphicsBlock = Nothing
                    If pFBDcColl IsNot Nothing AndAlso pFBDcColl.Count = 1 Then
                        dBtmFace = BaseGraphy.GetBoardBottomAreaObj(pFBDcColl(1))
                    Else
                        dBtmFace = CalcGeometry2D.GetBottomFace(curEle)
                    End If
                    If dBtmFace Is Nothing Then
                        Continue For
                    End If
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            ' The chosen HTT calculator receives the TFWCMKMJ/GLLBMJ output
                            ' (dQdMsVolume on the QD side, dNoOrgVolume on the KC side) with its
                            ' negative flag and lists. Its return value is kept in dQDLen/dKCLen
                            ' for GBSKMJ.
                            If qdTFSolid IsNot Nothing Then
                                dQDLen = CalcQDHTTVol(pTFFormworkRevitElement, dQdMsVolume, qdTFSolid, dBtmFace, nTHeight, pIntersectTfToCategory,
                                               subQdList, bIsQdMsFormulaNegative, lstSolidCollForWJTJ, lstcolEleDLJC, calcInfoOne, textname)
                            Else
                                dQDLen = CalcDEHTTVol(pTFFormworkRevitElement, dQdMsVolume, htTFSolid, nTHeight,
                                               pTfDeductionSetting, pIntersectTfToCategory,
                                               subQdList, bIsQdMsFormulaNegative, lstSolidCollForWJTJ, lstcolEleDLJC, calcInfoOne, textname)
                            End If

                            dKCLen = dQDLen
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            If qdTFSolid IsNot Nothing Then
                                dQDLen = CalcQDHTTVol(pTFFormworkRevitElement, dQdMsVolume, qdTFSolid, dBtmFace, nTHeight, pIntersectTfToCategory,
                                              subQdList, bIsQdMsFormulaNegative, lstSolidCollForWJTJ, lstcolEleDLJC, calcInfoOne, textname)
                                dKCLen = CalcQDHTTVol(pTFFormworkRevitElement, dNoOrgVolume, qdTFSolid, dBtmFace, nTHeight, pIntersectTfToCategory,
                                                  subKcList, bIsNoOrgFormulaNegative, lstSolidCollForDKTJ, lstColEleMtjForStanderTF, calcInfoOneKC, textname)
                            Else
                                dQDLen = CalcDEHTTVol(pTFFormworkRevitElement, dQdMsVolume, htTFSolid, nTHeight,
                                              pTfDeductionSetting, pIntersectTfToCategory,
                                              subQdList, bIsQdMsFormulaNegative, lstSolidCollForWJTJ, lstcolEleDLJC, calcInfoOne, textname)
                                dKCLen = CalcDEHTTVol(pTFFormworkRevitElement, dNoOrgVolume, htTFSolid, nTHeight,
                                              pTfDeductionSetting, pIntersectTfToCategory,
                                              subKcList, bIsNoOrgFormulaNegative, lstSolidCollForDKTJ, lstColEleMtjForStanderTF, calcInfoOneKC, textname)
                            End If

                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
                        If dQDLen < 0 Then
                            dQDLen = 0
                        End If
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If

#End Region
                Case RuleProject.TFTJ.ToString(), RuleProject.TFWY.ToString()
#Region "台阶部分筏板体积"
                    If pTFFormworkRevitElement Is Nothing Then
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        If GetUserDefineRule(strRuleName, textname, subQdList, subKcList) Then
                            ' This item always uses CalcDEHTTVol, fed by the TFWCMJ/GLCKMJ
                            ' outputs: dQDVolume and its set for QD, dNoOrgVolume2 and its set for
                            ' KC. The results dQDYXLen and dKCYXLen go on to BHHTT/XBHWJX.
                            dQDYXLen = CalcDEHTTVol(pTFFormworkRevitElement, dQDVolume, htTFSolid, nTHeight,
                                                              pTfDeductionSetting, pIntersectTfToCategory,
                                                              subQdList, bIsQDFormulaNegative, lstSolidCollForEleFoundationTF,
                                                              lstColeleMtj, calcInfoOne, textname)

                            dKCYXLen = dQDYXLen

                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOne, textname)
                        Else
                            dQDYXLen = CalcDEHTTVol(pTFFormworkRevitElement, dQDVolume, htTFSolid, nTHeight,
                                                              pTfDeductionSetting, pIntersectTfToCategory,
                                                              subQdList, bIsQDFormulaNegative, lstSolidCollForEleFoundationTF,
                                                              lstColeleMtj, calcInfoOne, textname)
                            dKCYXLen = CalcDEHTTVol(pTFFormworkRevitElement, dNoOrgVolume2, htTFSolid, nTHeight,
                                                              pTfDeductionSetting, pIntersectTfToCategory,
                                                              subKcList, bIsNoOrgFormulaNegative2, lstSolidCollForStanderTF,
                                                              lstJSJForStanderTF, calcInfoOneKC, textname)
                            textQDcjg.Add(calcInfoOne, textname)
                            textKCjg.Add(calcInfoOneKC, textname)
                        End If
                    Else
                        ' On the built-in path dQDYXLen is clamped at 0 and htTFSolid is checked.
                        If dQDYXLen < 0 Then
                            dQDYXLen = 0
                        End If
                        GetDedectionsCheckContent(htTFSolid, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                    End If

#End Region
                Case RuleProject.BHHTT.ToString(), RuleProject.XBHWJX.ToString()
#Region "变厚坑台体"
                    If pTFFormworkRevitElement Is Nothing Then
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If

                    ' Each of GetKCKWXS, GetWTFHW(nTHeight), GetWTJX and GetTRLB is appended to
                    ' both remarks in that order, each followed by ";".
                    calcInfoOne.remark &= GetKCKWXS() & ";"
                    calcInfoOneKC.remark &= GetKCKWXS() & ";"
                    calcInfoOne.remark &= GetWTFHW(nTHeight) & ";"
                    calcInfoOneKC.remark &= GetWTFHW(nTHeight) & ";"
                    calcInfoOne.remark &= GetWTJX() & ";"
                    calcInfoOne.remark &= GetTRLB(pTFFormworkRevitElement) & ";"
                    calcInfoOneKC.remark &= GetWTJX() & ";"
                    calcInfoOneKC.remark &= GetTRLB(pTFFormworkRevitElement) & ";"

                    Dim textQDcjgByHT As New Collection
                    Dim textKJcjgByHT As New Collection
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        GetUserDefineRule(strRuleName, textname, subQdList, subKcList)
                        Dim subQdListByHole As Collection = Nothing
                        Dim subKcListByHole As Collection = Nothing
                        ' The pair lists used here come from GetItemAddValue under the DJTFMJ key,
                        ' with the same odd-value/even-key layout as in GBMJ.
                        Call GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, textname, RuleProject.DJTFMJ.ToString(), subQdListByHole, subKcListByHole)
                        Dim mergerResultByHole As New Collection
                        ' Each QD value goes to CalcTFWY with dQDVolume and dQDYXLen. Unlike GBMJ,
                        ' the KC walk below has its own cache, mergerResultByHtSolid, so a value
                        ' that appears in both lists is computed once per side.
                        If subQdListByHole.Count > 0 Then
                            Dim nQdCount As Integer = subQdListByHole.Count
                            Dim dQdValue As Double = 0
                            For index As Integer = 1 To nQdCount Step 2
                                If mergerResultByHole.Contains(subQdListByHole(index)) Then
                                    calcInfoOneKC = CType(mergerResultByHole(subQdListByHole(index)), CptLib.CalcResult).Copy()
                                    textKJcjgByHT.Add(calcInfoOneKC.Copy(), subQdListByHole(index + 1))
                                Else
                                    dQdValue = subQdListByHole(index)
                                    CalcTFWY(dQDVolume, dQDYXLen, dQdValue, calcInfoOneKC)
                                    textKJcjgByHT.Add(calcInfoOneKC.Copy(), subQdListByHole(index + 1))
                                    mergerResultByHole.Add(calcInfoOneKC.Copy(), subQdListByHole(index))
                                End If
                            Next
                        End If
                        Dim mergerResultByHtSolid As New Collection
                        If subKcListByHole.Count > 0 Then
                            Dim nKcCount As Integer = subKcListByHole.Count
                            Dim dKcValue As Double = 0
                            For index As Integer = 1 To nKcCount Step 2
                                If mergerResultByHtSolid.Contains(subKcListByHole(index)) Then
                                    calcInfoOne = CType(mergerResultByHtSolid(subKcListByHole(index)), CptLib.CalcResult).Copy()
                                    textQDcjgByHT.Add(calcInfoOne.Copy(), subKcListByHole(index + 1))
                                Else
                                    dKcValue = subKcListByHole(index)
                                    ' The KC values are computed from dNoOrgVolume2 and dKCYXLen,
                                    ' the KC outputs of TFWCMJ/GLCKMJ and TFTJ/TFWY.
                                    CalcTFWY(dNoOrgVolume2, dKCYXLen, dKcValue, calcInfoOne)
                                    textQDcjgByHT.Add(calcInfoOne.Copy(), subKcListByHole(index + 1))
                                    mergerResultByHtSolid.Add(calcInfoOne.Copy(), subKcListByHole(index))
                                End If
                            Next
                        End If

                        '将子项与主项的结果集合添加到字典中
                        AddResult(textQDcjg, textKCjg, textKJcjgByHT, textQDcjgByHT, textname)

                    Else
                        ' Built-in path: both nested collections are added empty under the item
                        ' name.
                        textQDcjg.Add(textKJcjgByHT, textname)

                        textKCjg.Add(textQDcjgByHT, textname)
                    End If
#End Region
                Case RuleProject.GBSKMJ.ToString()
#Region "挂边沿侧面积"
                    If pTFFormworkRevitElement Is Nothing Then
                        GetDedectionsCheckContent(curEle, textItemColl, ElevationLib.MemoryProperDataClass.CurType, textname, calcInfoOne)
                        textQDcjg.Add(calcInfoOne, textname)
                        textKCjg.Add(calcInfoOne, textname)
                        Continue For
                    End If
                    calcInfoOne.remark &= GetKCKWXS() & ";"
                    calcInfoOneKC.remark &= GetKCKWXS() & ";"
                    calcInfoOne.remark &= GetWTFHW(nTHeight) & ";"
                    calcInfoOneKC.remark &= GetWTFHW(nTHeight) & ";"
                    calcInfoOne.remark &= GetWTJX() & ";"
                    calcInfoOne.remark &= GetTRLB(pTFFormworkRevitElement) & ";"
                    calcInfoOneKC.remark &= GetWTJX() & ";"
                    calcInfoOneKC.remark &= GetTRLB(pTFFormworkRevitElement) & ";"

                    Dim textQDcjgByHT As New Collection
                    Dim textKJcjgByHT As New Collection

                    ' GBSKMJ repeats the BHHTT/XBHWJX flow with the other chain. QD values use
                    ' dQdMsVolume and dQDLen, and KC values use dNoOrgVolume and dKCLen, all left
                    ' by TFWCMKMJ/GLLBMJ and TFYDBTJ/GZMKMJ.
                    If isQDDERule Then
                        Dim subQdList As ArrayList = Nothing
                        Dim subKcList As ArrayList = Nothing
                        GetUserDefineRule(strRuleName, textname, subQdList, subKcList)
                        Dim subQdListByHole As Collection = Nothing
                        Dim subKcListByHole As Collection = Nothing
                        Call GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, textname, RuleProject.DJTFMJ.ToString(), subQdListByHole, subKcListByHole)
                        Dim mergerResultByHole As New Collection
                        If subQdListByHole.Count > 0 Then
                            Dim nQdCount As Integer = subQdListByHole.Count
                            Dim dQdValue As Double = 0
                            For index As Integer = 1 To nQdCount Step 2
                                If mergerResultByHole.Contains(subQdListByHole(index)) Then
                                    calcInfoOneKC = CType(mergerResultByHole(subQdListByHole(index)), CptLib.CalcResult).Copy()
                                    textKJcjgByHT.Add(calcInfoOneKC.Copy(), subQdListByHole(index + 1))
                                Else
                                    dQdValue = subQdListByHole(index)
                                    CalcTFWY(dQdMsVolume, dQDLen, dQdValue, calcInfoOneKC)
                                    textKJcjgByHT.Add(calcInfoOneKC.Copy(), subQdListByHole(index + 1))
                                    mergerResultByHole.Add(calcInfoOneKC.Copy(), subQdListByHole(index))
                                End If
                            Next
                        End If
                        Dim mergerResultByHtSolid As New Collection
                        If subKcListByHole.Count > 0 Then
                            Dim nKcCount As Integer = subKcListByHole.Count
                            Dim dKcValue As Double = 0
                            For index As Integer = 1 To nKcCount Step 2
                                If mergerResultByHtSolid.Contains(subKcListByHole(index)) Then
                                    calcInfoOne = CType(mergerResultByHtSolid(subKcListByHole(index)), CptLib.CalcResult).Copy()
                                    textQDcjgByHT.Add(calcInfoOne.Copy(), subKcListByHole(index + 1))
                                Else
                                    dKcValue = subKcListByHole(index)
                                    CalcTFWY(dNoOrgVolume, dKCLen, dKcValue, calcInfoOne)
                                    textQDcjgByHT.Add(calcInfoOne.Copy(), subKcListByHole(index + 1))
                                    mergerResultByHtSolid.Add(calcInfoOne.Copy(), subKcListByHole(index))
                                End If
                            Next
                        End If

                        AddResult(textQDcjg, textKCjg, textKJcjgByHT, textQDcjgByHT, textname)
                    Else
                        textQDcjg.Add(textKJcjgByHT, textname)
                        textKCjg.Add(textQDcjgByHT, textname)
                    End If
#End Region
                ' Item names not handled above only zero calcInfoOne, which is never added, so
                ' such names appear in neither collection.
                Case Else
                    calcInfoOne.formula = ""
                    calcInfoOne.result = 0
            End Select
        Next
#End Region

        ' Aggregation runs only under isQDDERule. Each collection is first resolved with its own
        ' mode, then GetQDResult combines the two, and GetEnterpriseResult finally works on the KC
        ' collection.
        If isQDDERule Then
            GetItemResult(textQDcjg, BaseGraphy.Mode.ZDYDE)
            GetItemResult(textKCjg, BaseGraphy.Mode.ZDYQD)
            GetQDResult(textQDcjg, textKCjg)
            GetEnterpriseResult(textKCjg)
        End If

    End Sub


#End Region

End Class
