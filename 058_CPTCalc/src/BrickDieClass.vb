' Computes quantities for one wall or column element, curEle: a solid volume under the "挖槽体积计算规则"
' count item and a face area under the "挖槽面积计算规则" count item, each reduced by overlaps with
' intersecting elements. Calc first resets the shared intersect collections with
' InitIntersectComponent. GetAllZMInterElems then fills them by sorting nearby elements on their
' class name, and CalcZM measures the element and loops over the applied count items. For each
' item, CalcZmVol or CalcZmArea uses the item's rule list to choose which collections to filter
' into a FoundationInterElem. They hand it to the base-class deduction routines and write a
' formula string and a net result into a CalcResult. Two result sets are kept, one per mode (ZDYDE
' and ZDYQD), and both are passed to GetItemResult, GetQDResult and GetEnterpriseResult.
Imports Autodesk.Revit.DB
Imports CptLib
Imports CptLib.Extensions
Imports ElevationLib
Imports LockClass
Imports RevitLib

''' <summary>
''' The shared NeedSubClassNames array holds exactly the class names that the Select Case in
''' GetAllZMInterElems sorts. Keep the array and that Select Case in step when a category is added
''' or renamed.
''' </summary>
Public Class BrickDieClass
    Inherits BasicClass
    '图号
    Public Shared MFno As Integer = 944
    ''' <summary>
    ''' GetAllZMInterElems fills this with elements classed "镶边体积", and InitIntersectComponent
    ''' resets it on each Calc; the deduction paths below read colDG for "镶边体积" instead.
    ''' </summary>
    Dim colDBHJD As Collection


    '子类
    Public Shared NeedSubClassNames As String() = {"挖槽体积", "刚性化防水体积", "梁挖槽体积", "挖孔挖槽", "挖孔体积",
        "填空体积", "门带框", "阴角槽挖槽体积", "框", "墙占位", "工艺孔体积", "V槽体积", "镶边体积", "墙槽体积",
         "墙空体积", "Ⅴ形电池槽", "矩形电池槽", "墙面空铺充体积", "框空体积", "梁空铺充体积", "砌块占位",
          "框槽体积", "挖洞体积", "墙洞", "保温空铺充体积", "柱面空铺充体积"}

    ''' <summary>
    ''' Net block volume for one rule set: the element solid's volume converted to cubic metres,
    ''' minus the seventeen sub-volumes that GetDCAndZMSubVol reports. zmHeight, len and zPly are
    ''' accepted but the body does not read them. calcResult is ByRef, so the caller's object
    ''' receives the formula and result.
    ''' </summary>
    Private Sub CalcZmVol(ByVal zmSolid As Solid, ByVal zmHeight As Double, ByVal len As Double, ByVal zPly As Double,
                          ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)

        ' Starts empty and is passed to both GetDCAndZMSubVol and GetDedectionsCheckContent, so
        ' anything the first adds is seen by the second.
        Dim curDelFaceColl As New Collection
        ' Stays Nothing when arrRule is Nothing or empty, so GetDCAndZMSubVol then receives no
        ' filtered intersect lists at all.
        Dim faInfo As FoundationInterElem = Nothing
        ' Each rule name present in arrRule decides whether one shared collection is narrowed to
        ' the elements that really intersect curEle. A rule name that is not listed here has no
        ' effect on the volume.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            faInfo = New FoundationInterElem
            If arrRule.Contains("砌块占位") Then
                '砌块占位
                faInfo.colInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            ' Either of the two rule names fills the same colInterTXJC list, so having both in
            ' arrRule filters it only once.
            If arrRule.Contains("工艺孔体积") OrElse arrRule.Contains("锅炉挖槽") Then
                '工艺孔体积
                faInfo.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            ' This rule fills two lists, the intersect list for colMtj and the qualifying slab
            ' edges collected in colSlabEdge.
            If arrRule.Contains("底灰槽挖槽体积") Then
                '底灰槽挖槽体积
                faInfo.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                faInfo.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If

            ' "墙洞" and "填空体积" both select the colDLJC elements.
            If arrRule.Contains("墙洞") OrElse arrRule.Contains("填空体积") Then
                '填空体积
                faInfo.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains("Ⅴ形电池槽") Then
                faInfo.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains("矩形电池槽") Then
                faInfo.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains("梁挖槽体积") Then
                '梁挖槽体积
                faInfo.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains("梁空铺充体积") Then
                '梁空铺充体积
                faInfo.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains("墙面空铺充体积") Then
                '墙面空铺充体积
                faInfo.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains("墙槽体积") Then
                '墙槽体积
                faInfo.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains("阴角槽挖槽体积") Then
                '阴角槽挖槽体积
                faInfo.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains("刚性化防水体积") Then
                '刚性化防水体积
                faInfo.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            ' The list filled is colDc2, the one GetAllZMInterElems loads with elements classed
            ' "框", and it is stored in the colInterDC1 slot.
            If arrRule.Contains("墙空体积") Then
                '墙空体积
                faInfo.colInterDC1 = FilterIntersectElement(curEle, colDc2, True)
            End If
            If arrRule.Contains("V槽体积") Then
                faInfo.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains("镶边体积") Then
                faInfo.colInterDG = FilterIntersectElement(curEle, colDG, True)
            End If
            If arrRule.Contains("墙占位") Then
                '墙占位
                faInfo.colInterZM1 = FilterIntersectElement(curEle, colZM1, True)
            End If
            If arrRule.Contains("柱面空铺充体积") Then
                '柱面空铺充体积
                faInfo.colInterPole = FilterIntersectElement(curEle, colPole, True)
            End If

        End If

        ' Must run before the formula and result are built, because every sub-volume read below
        ' comes from this returned module.
        Dim zmModule As VolumeModuleInfo = GetDCAndZMSubVol(zmSolid, faInfo, curDelFaceColl, countItem)

        '计算量
        Dim zmVol As Double = 0

        Dim formula As String = ""

        ' Revit stores lengths in feet; multiplying by 0.3048 three times converts cubic feet to
        ' cubic metres. For example, 10 ft³ × 0.0283168 gives 0.283168 m³.
        formula = "砌块体积" & "" & CTDbl(zmSolid.Volume * 0.3048 * 0.3048 * 0.3048)
        zmVol = zmSolid.Volume * 0.3048 * 0.3048 * 0.3048

        ' The formula is a readable trace of the calculation: the gross volume, then "-label
        ' value" for each deduction, in the same seventeen categories that the result line
        ' subtracts.
        calcResult.formula = formula & "-" &
             "砌块占位" & CTDbl(zmModule.interZJVol) & "-" &
             "底灰槽挖槽体积" & CTDbl(zmModule.interMtjVol) & "-" &
             "墙洞" & CTDbl(zmModule.interDlctVol) & "-" &
             "V槽体积" & CTDbl(zmModule.interZDVol) & "-" &
             "柱面空铺充体积" & CTDbl(zmModule.interPoleVol) & "-" &
             "阴角槽挖槽体积" & CTDbl(zmModule.interJsjVol) & "-" &
             "刚性化防水体积" & CTDbl(zmModule.interJCLVol) & "-" &
             "锅炉挖槽" & CTDbl(zmModule.interTXJCVol) & "-" &
             "Ⅴ形电池槽" & CTDbl(zmModule.interKJZVol) & "-" &
             "矩形电池槽" & CTDbl(zmModule.interQZVol) & "-" &
             "梁挖槽体积" & CTDbl(zmModule.interGirderVol) & "-" &
             "梁空铺充体积" & CTDbl(zmModule.interLLVol) & "-" &
             "墙面空铺充体积" & CTDbl(zmModule.interTQVol) & "-" &
             "墙槽体积" & CTDbl(zmModule.interXJBVol) & "-" &
              "镶边体积" & CTDbl(zmModule.interDGVol) & "-" &
             "墙空体积" & CTDbl(zmModule.interDcVol) & "-" &
             "墙占位" & CTDbl(zmModule.interZMVol)

        ' Example: a gross volume of 0.5 with only interZJVol = 0.02 and interDcVol = 0.03 nonzero
        ' gives 0.45. After this, GetDedectionsCheckContent adds its deduction details using the
        ' solid and the faces collected in curDelFaceColl.
        calcResult.result = zmVol - (zmModule.interZJVol + zmModule.interMtjVol +
                zmModule.interDlctVol + zmModule.interZDVol + zmModule.interPoleVol +
                zmModule.interJsjVol + zmModule.interJCLVol +
                zmModule.interTXJCVol + zmModule.interKJZVol +
                zmModule.interQZVol + zmModule.interGirderVol +
                zmModule.interLLVol + zmModule.interTQVol + zmModule.interXJBVol +
                zmModule.interDGVol + zmModule.interDcVol + zmModule.interZMVol)

        '计算扣减筋等内容
        GetDedectionsCheckContent(zmSolid, curDelFaceColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Area version of CalcZmVol: it starts from interFSModule and subtracts eighteen module areas
    ''' that GetZMIntersectModule computes from the block's side faces. Unlike the volume path,
    ''' several categories go through FilterZMIntersectElement, which also fills the matching
    ''' colDiff* list on faInfo.
    ''' </summary>
    Private Sub CalcZmArea(ByVal zmSolid As Solid, ByVal zmModuleFaceArr As FaceArray, ByVal arrRule As ArrayList,
                           ByVal calcResult As CalcResult, ByVal countItem As String)
        Dim curDelFaceColl As New Collection
        Dim faInfo As FoundationInterElem = Nothing
        ' For a wall this holds its side faces; for a floor, ceiling or roof it holds top faces
        ' then bottom faces; for any other type it is Nothing. The first entry is the reference
        ' face used by ParallelZM below.
        Dim colFace As List(Of Face) = GetZmFsFace(curEle)
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            faInfo = New FoundationInterElem
            If arrRule.Contains("砌块占位") Then
                '砌块占位
                faInfo.colInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            ' FilterZMIntersectElement receives the faInfo.colDiff* list as an extra argument, so
            ' both the intersect list and its companion list are available to
            ' GetZMIntersectModule.
            If arrRule.Contains("工艺孔体积") OrElse arrRule.Contains("锅炉挖槽") Then
                '工艺孔体积
                faInfo.colInterTXJC = FilterZMIntersectElement(curEle, colTXJC, faInfo.colDiffTXJC)
            End If
            If arrRule.Contains("底灰槽挖槽体积") Then
                '底灰槽挖槽体积
                faInfo.colInterMtj = FilterZMIntersectElement(curEle, colMtj, faInfo.colDiffMtj)
                faInfo.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains("墙洞") OrElse arrRule.Contains("填空体积") Then
                '填空体积
                faInfo.colInterDLJC = FilterZMIntersectElement(curEle, colDLJC, faInfo.colDiffDLJC)
            End If
            If arrRule.Contains("阴角槽挖槽体积") Then
                '阴角槽挖槽体积
                faInfo.colInterJSJ = FilterZMIntersectElement(curEle, colJSJ, faInfo.colDiffJSJ)
            End If
            If arrRule.Contains("刚性化防水体积") Then
                '刚性化防水体积
                faInfo.colInterJCL = FilterZMIntersectElement(curEle, colJCL, faInfo.colDiffJCL)
            End If

            If arrRule.Contains("Ⅴ形电池槽") Then
                faInfo.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains("矩形电池槽") Then
                faInfo.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains("梁挖槽体积") Then
                '梁挖槽体积
                faInfo.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains("梁空铺充体积") Then
                '梁空铺充体积
                faInfo.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains("墙面空铺充体积") Then
                '墙面空铺充体积
                faInfo.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains("墙槽体积") Then
                '墙槽体积
                faInfo.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains("墙空体积") Then
                '墙空体积
                faInfo.colInterDC1 = FilterZMIntersectElement(curEle, colDc2, faInfo.colDiffDC)
            End If
            If arrRule.Contains("V槽体积") Then
                faInfo.colInterZD = FilterZMIntersectElement(curEle, colZD, faInfo.colDiffZD)
            End If
            If arrRule.Contains("镶边体积") Then
                faInfo.colInterDG = FilterIntersectElement(curEle, colDG, True)
            End If
            ' Wall occupancy is not found by plain intersection here. ParallelZM keeps only the
            ' neighbours in colZM1 and colZM2 whose face normal matches curEle's first side face
            ' in Y and whose elevation range crosses curEle's.
            If arrRule.Contains("墙占位") Then
                '墙占位
                faInfo.colInterZM1 = ParallelZM(curEle, colZM1, If(colFace IsNot Nothing, colFace(0), Nothing))
                ' colZM2 is filled only in this area path; CalcZmVol reads colZM1 alone for "墙占位".
                faInfo.colInterZM2 = ParallelZM(curEle, colZM2, If(colFace IsNot Nothing, colFace(0), Nothing))
            End If
            If arrRule.Contains("柱面空铺充体积") Then
                '柱面空铺充体积
                faInfo.colInterPole = FilterIntersectElement(curEle, colPole, True)
            End If

        End If

        ' Takes the side faces as well as the solid; curDelFaceColl comes back holding whatever
        ' faces the module routine added, and is then passed to the face-array overload of
        ' GetDedectionsCheckContent.
        Dim zmModule As VolumeModuleInfo = GetZMIntersectModule(zmSolid, colFace, faInfo, curDelFaceColl, countItem)
        '墙/柱
        calcResult.formula = "墙/柱" &
            "填空面积" & CTDbl(zmModule.interFSModule) & "-" &
            "砌块占位" & CTDbl(zmModule.interZJModule) & "-" &
            "砌块占位（菱形填空）" & CTDbl(zmModule.interHJDModule) & "-" &
             "底灰槽挖槽体积" & CTDbl(zmModule.interMtjModule) & "-" &
             "墙洞" & CTDbl(zmModule.interDlctModule) & "-" &
             "V槽体积" & CTDbl(zmModule.interZDModule) & "-" &
             "梁挖槽体积" & CTDbl(zmModule.interGirderModule) & "-" &
            "梁空铺充体积" & CTDbl(zmModule.interLLModule) & "-" &
            "墙面空铺充体积" & CTDbl(zmModule.interTQModule) & "-" &
             "墙槽体积" & CTDbl(zmModule.interXJBModule) & "-" &
            "柱面空铺充体积" & CTDbl(zmModule.interPoleModule) & "-" &
            "Ⅴ形电池槽" & CTDbl(zmModule.interKJZModule) & "-" &
             "矩形电池槽" & CTDbl(zmModule.interQZModule) & "-" &
             "阴角槽挖槽体积" & CTDbl(zmModule.interJsjModule) & "-" &
            "刚性化防水体积" & CTDbl(zmModule.interJCLModule) & "-" &
            "锅炉挖槽" & CTDbl(zmModule.interTXJCModule) & "-" &
            "镶边体积" & CTDbl(zmModule.interDGModule) & "-" &
             "墙空体积" & CTDbl(zmModule.interDcModule) & "-" &
            "墙占位" & CTDbl(zmModule.interZMModule)

        ' Subtracts eighteen terms, one more than the volume path, because interHJDModule
        ' ("砌块占位（菱形填空）") has no volume counterpart. Example: interFSModule = 12 with only
        ' interZJModule = 1.5 nonzero gives 10.5.
        calcResult.result = zmModule.interFSModule -
            (zmModule.interZJModule + zmModule.interHJDModule +
              zmModule.interMtjModule + zmModule.interGirderModule + zmModule.interLLModule +
            zmModule.interKJZModule +
                zmModule.interDlctModule + zmModule.interZDModule + zmModule.interPoleModule +
                zmModule.interJsjModule + zmModule.interJCLModule +
                zmModule.interTQModule + zmModule.interXJBModule +
            zmModule.interTXJCModule +
            zmModule.interDGModule + zmModule.interDcModule + zmModule.interZMModule +
                zmModule.interQZModule)

        '计算扣减筋等内容
        GetDedectionsCheckContent(zmModuleFaceArr, curDelFaceColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' The order of these steps is required. The collections must be reset before
    ''' GetAllZMInterElems adds to them, otherwise they would be Nothing or still hold elements from
    ''' an earlier call. CalcZM then reads the filled collections.
    ''' </summary>
    Public Overrides Sub Calc()
        ' Receives True; what it sets is handled in the base class.
        SetPosValue(True)
        '对于一些基本信息需要计算的，从类集合中获取
        InitIntersectComponent()
        '获取一个砌块挖槽的所有相关相交构件
        GetAllZMInterElems(curEle.Document, curEle)
        '计算墙或者柱相关构件
        CalcZM()

    End Sub

    ''' <summary>
    ''' Replaces every intersect collection with a new empty one, including colDBHJD, which belongs
    ''' to this class, and gs.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()

        colMtj = New Collection()
        colDLJC = New Collection()
        colZD = New Collection()
        colJSJ = New Collection()
        colJCL = New Collection()
        colTXJC = New Collection()
        colZM1 = New Collection()
        colDc2 = New Collection()
        colZM2 = New Collection()
        colSlabEdge = New Collection
        colDBHJD = New Collection
        colDG = New Collection
        colPole = New Collection
        colZJ = New Collection
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection
        gs = New Collection
    End Sub

    ''' <summary>
    ''' 计算墙/柱
    ''' </summary>
    Private Sub CalcZM()
        ' Length and width stay 0 for anything that is not a Wall, so a column reports a design
        ' thickness of 0.
        Dim zmLen As Double = 0
        Dim zmWidth As Double = 0
        Dim zmHeight As Double = 0

        ' All Fine-detail solids of the element are merged into one, so multi-solid elements are
        ' measured once as a union.
        Dim zmSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        ' Computed once and reused for every area count item.
        Dim zmModuleFaceArr As FaceArray = GetZmFaceArr(curEle, zmSolid)
        '长度（size）
        If TypeOf (curEle) Is Wall Then
            ' The location curve length is in feet and becomes millimetres, for example 10 ft ×
            ' 304.8 = 3048 mm.
            zmLen = CType(curEle.Location, LocationCurve).Curve.Length * 304.8
            ' Rounded to whole millimetres: a width of 0.656 ft gives 199.9488, and CInt makes it
            ' 200.
            zmWidth = CInt(CType(curEle, Wall).Width * 304.8)
        End If
        ' zmHeight is filled by this call; it is passed to CalcZmVol, which does not use it.
        MemoryProperDataClass.GetComponentHeight(m_doc, curEle, zmHeight)

        ' The type label shown in the remark comes from the host's class name when there is a
        ' host. Otherwise it comes from the element's own "LD_WallType" parameter.
        Dim host As Element = GetComponentHost(curEle)
        Dim strComType As String = ""
        If host Is Nothing Then
            strComType = RevitDBOClass.GetPropertyValue(curEle, "LD_WallType", m_doc)
        Else
            strComType = MemoryProperDataClass.GetComponentClassName(host, m_doc, "LD_WallType")
        End If
        ' CurType is read once here as the rule key for GetUserDefineRule; CalcZmVol and
        ' CalcZmArea read MemoryProperDataClass.CurType again when they call
        ' GetDedectionsCheckContent.
        Dim curTypeStr As String = MemoryProperDataClass.CurType
        '获取应用的计数项
        GetAppliedCountItem()
        ' GetAppliedCountItem must run before this so that the count items for CurType are
        ' current.
        Dim colCountItem As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        '最终显示的清单项集合
        Dim colAllitemResults As New Collection
        Dim colAllitemResultsQD As New Collection
        '通用属性信息
        Dim strCharacter As String = ""
        ' The same characteristic text is shared by every result, so it is built once before the
        ' loop.
        AddCharacteristic(curEle, strCharacter)
        '砌体强度等级
        Dim strLDQT As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), "砌体强度等级", m_doc)
        ' The strength grade is read from the element's type, not the instance.
        AddCharacteristic("砌体强度等级", strLDQT, strCharacter)
        ' Thickness comes from the width rounded to millimetres, so it is 0 for non-walls.
        AddCharacteristic("设计厚度", CTDbl(zmWidth), strCharacter)
        '附加属性
        AddAnnotation(curEle, strCharacter)
        ' Each count item yields one result for each mode. Collection.Add with an existing key
        ' raises an error, so the count items must be unique.
        For Each countItem As String In colCountItem
            Dim colresult As New Collection
            Dim calcResult As New CalcResult()
            Dim calcResultQD As New CalcResult()
            calcResult.characteristic = strCharacter
            ' Both results get the same base remark; the branches below append the type label
            ' followed by "时,".
            calcResult.remark = GetRemark(curEle, curValue.cptClass, countItem)
            calcResultQD.characteristic = strCharacter
            calcResultQD.remark = GetRemark(curEle, curValue.cptClass, countItem)
            ' Only the two named count items produce quantities; any other item falls to the final
            ' Else and is never added to either result collection.
            If countItem = "挖槽体积计算规则" Then
                '体积
                Dim arrRule As ArrayList = Nothing
                Dim arrRuleQD As ArrayList = Nothing
                calcResult.remark += strComType & "时,"
                calcResultQD.remark += strComType & "时,"
                ' When GetUserDefineRule returns True, only arrRule is used, and the same
                ' CalcResult object goes into both collections. Otherwise arrRule and arrRuleQD
                ' are computed separately.
                If GetUserDefineRule(curTypeStr, countItem, arrRule, arrRuleQD) Then
                    CalcZmVol(zmSolid, zmHeight, zmLen, zmWidth, arrRule, calcResult, countItem)
                    colAllitemResults.Add(calcResult, countItem)
                    colAllitemResultsQD.Add(calcResult, countItem)
                Else
                    ' Two independent runs, so the ZDYDE and ZDYQD results can differ when the two
                    ' rule lists differ.
                    CalcZmVol(zmSolid, zmHeight, zmLen, zmWidth, arrRule, calcResult, countItem)
                    CalcZmVol(zmSolid, zmHeight, zmLen, zmWidth, arrRuleQD, calcResultQD, countItem)
                    colAllitemResults.Add(calcResult, countItem)
                    colAllitemResultsQD.Add(calcResultQD, countItem)
                End If


            ElseIf countItem = "挖槽面积计算规则" Then
                '面积
                Dim arrRule As ArrayList = Nothing
                Dim arrRuleQD As ArrayList = Nothing
                calcResult.remark += strComType & "时,"
                calcResultQD.remark += strComType & "时,"
                ' Same True/False split as the volume branch, applied to the area calculation.
                If GetUserDefineRule(curTypeStr, countItem, arrRule, arrRuleQD) Then
                    CalcZmArea(zmSolid, zmModuleFaceArr, arrRule, calcResult, countItem)
                    colAllitemResults.Add(calcResult, countItem)
                    colAllitemResultsQD.Add(calcResult, countItem)

                Else
                    CalcZmArea(zmSolid, zmModuleFaceArr, arrRule, calcResult, countItem)
                    CalcZmArea(zmSolid, zmModuleFaceArr, arrRuleQD, calcResultQD, countItem)
                    colAllitemResults.Add(calcResult, countItem)
                    colAllitemResultsQD.Add(calcResultQD, countItem)
                End If

            Else
                ' Zeroes the result for an unsupported item; it is not added to either collection,
                ' so it does not appear in the output.
                calcResult.formula = ""
                calcResult.result = 0
            End If

        Next

        '组装计算结果
        GetItemResult(colAllitemResults, Mode.ZDYDE)
        ' Assembles the ZDYQD set after the ZDYDE set. GetQDResult then receives both sets, and
        ' GetEnterpriseResult receives only the QD set.
        GetItemResult(colAllitemResultsQD, Mode.ZDYQD)
        GetQDResult(colAllitemResults, colAllitemResultsQD)
        '获取公司计算结果集合
        GetEnterpriseResult(colAllitemResultsQD)
    End Sub

    ''' <summary>
    ''' 返回与墙相交的平行且长度大于墙的构件集合
    ''' </summary>
    ''' <param name="hostElem">被打断的主体构件</param>
    ''' <param name="colInterElem">墙相交构件集合</param>
    ''' <param name="colFace">墙外表面集合</param>
    ''' <returns>返回集合</returns>
    Private Function ParallelZM(ByVal hostElem As Element, ByVal colInterElem As Collection, ByVal colFace As Face) As Collection
        ' Returns Nothing rather than an empty collection when any input is missing or
        ' colInterElem is empty, and CalcZmArea stores that Nothing directly.
        If hostElem Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse colFace Is Nothing Then Return Nothing
        Dim colFilterElems As New Collection
        Dim zmZc As Double = 0
        Dim zmZd As Double = 0


        ' zmZc and zmZd are filled as the host's two elevation values and are used below to build
        ' the crossing test.
        MemoryProperDataClass.GetComponentElevation(m_doc, hostElem, zmZc, zmZd)
        Dim zmBoxXYZ As BoundingBoxXYZ = Nothing
        GetElementBoundingBox(m_doc, hostElem, V3D, zmBoxXYZ)

        For Each interElem As Element In colInterElem
            Dim interZc As Double = 0
            Dim interZd As Double = 0
            MemoryProperDataClass.GetComponentElevation(m_doc, interElem, interZc, interZd)
            ' Before comparison, the host's range is widened by 50 on each side and all four
            ' values are rounded to integers. Example: zmZc = 3000.4 and zmZd = 0 become 3050 and
            ' -50, so a neighbour spanning 3030 to 3200 still crosses.
            Dim iZmZc As Integer = CInt(zmZc + 50)
            Dim iZmZd As Integer = CInt(zmZd - 50)
            Dim iInterZc As Integer = CInt(interZc)
            Dim iInterZd As Integer = CInt(interZd)
            Dim isx As Integer = 0
            ' isx is passed in as 0; its value after the call is not used here.
            If IsCross(iZmZc, iZmZd, iInterZc, iInterZd, isx) Then
                Dim interBoxXYZ As BoundingBoxXYZ = Nothing
                GetElementBoundingBox(m_doc, interElem, V3D, interBoxXYZ)

                ' Elements of a type GetZmFsFace does not handle, or with fewer than two faces,
                ' are skipped.
                Dim tmpFace As List(Of Face) = GetZmFsFace(interElem)
                ' The check below reads index 1, so fewer than two faces cannot be tested.
                If tmpFace Is Nothing OrElse tmpFace.Count < 2 Then Continue For
                ' Only the Y components of the two normals are compared, with a tolerance of 0.01,
                ' each evaluated at parameter (0.5, 0.5). For a floor-type neighbour, index 1 is
                ' the first bottom face, because GetZmFsFace lists top faces first.
                If Math.Abs(colFace.ComputeNormal(New UV(0.5, 0.5)).Y - tmpFace(1).ComputeNormal(New UV(0.5, 0.5)).Y) > 0.01 Then Continue For
                colFilterElems.Add(interElem)

            End If

        Next
        ' May be empty but not Nothing once the early checks pass.
        Return colFilterElems


    End Function

    ''' <summary>
    ''' Returns the faces that ParallelZM and CalcZmArea treat as the element's main faces, chosen
    ''' by the element's Revit type.
    ''' </summary>
    Private Function GetZmFsFace(ByVal elem As Element) As List(Of Face)
        ' Both Wall and FaceWall use the side-face helper.
        If TypeOf elem Is Wall OrElse TypeOf elem Is FaceWall Then
            Return CalcGeometry3D.GetWallSideFaces1(elem)
        ElseIf TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof OrElse TypeOf elem Is ExtrusionRoof Then
            Dim lstFace As New List(Of Face)
            ' Top faces are added first, so the list is ordered top faces, then bottom faces;
            ' index-based reads depend on that order.
            Dim colRef As List(Of Reference) = HostObjectUtils.GetTopFaces(elem)
            If colRef IsNot Nothing AndAlso colRef.Count > 0 Then
                For Each reff As Reference In colRef
                    Dim refFace As Face = elem.GetGeometryObjectFromReference(reff)
                    If refFace IsNot Nothing Then
                        lstFace.Add(refFace)
                    End If
                Next
            End If
            ' Bottom faces are appended after all top faces, and references that resolve to
            ' Nothing are skipped.
            colRef = HostObjectUtils.GetBottomFaces(elem)
            If colRef IsNot Nothing AndAlso colRef.Count > 0 Then
                For Each reff As Reference In colRef
                    Dim refFace As Face = elem.GetGeometryObjectFromReference(reff)
                    If refFace IsNot Nothing Then
                        lstFace.Add(refFace)
                    End If
                Next
            End If
            ' Can be an empty list if the element has no resolvable top or bottom faces.
            Return lstFace
        Else
            ' Any other element type gives Nothing, which ParallelZM treats as "skip this
            ' element".
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Picks the faces of elemSolid that touch something, for the area deduction. If the element
    ''' has a host, a face is kept when it meets the host's solid. Without a host, it is kept when
    ''' it meets any element in a chain of intersect collections, chosen by the element's
    ''' "LD_WallType".
    ''' </summary>
    Private Function GetZmFaceArr(ByVal elem As Element, ByVal elemSolid As Solid) As FaceArray

        ' Each face is appended at most once: the host branch tests only the host solid, and in
        ' the other branch the isUse flag stops further tests once a face matches.
        Dim zmModuleFaceArr As New FaceArray

        Dim host As Element = GetComponentHost(elem)
        ' Read only by the no-host branch; an empty string there enables every category.
        Dim strCurType As String = RevitDBOClass.GetPropertyValue(elem, "LD_WallType", m_doc)
        ' The host solid is built once, outside the face loop.
        If host IsNot Nothing Then
            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(host, False, ViewDetailLevel.Fine))
            ' A planar face whose normal at UV (0,0) has a Z component larger than PRECISION is
            ' skipped; only vertical planar faces and all non-planar faces are tested.
            For Each curFace As Face In elemSolid.Faces
                If TypeOf curFace Is PlanarFace Then
                    If Math.Abs(curFace.ComputeNormal(New UV).Z) > PRECISION Then
                        '扣减掉顶面和底面
                        Continue For
                    End If
                End If
                '求解host实体与砌块实体是否相交面，并返回
                Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                ' A non-empty result from GetNeedDedctionFace is treated as contact with the host.
                If resultFace.Count > 0 Then
                    zmModuleFaceArr.Append(curFace)
                End If

            Next
        Else
            ' The per-face tests repeat the same sequence for each category. The intersecting
            ' element's merged solid is rebuilt for every face it is tested against.
            For Each curFace As Face In elemSolid.Faces
                ' Reset for each face; once True, every later category block is skipped for that
                ' face.
                Dim isUse As Boolean = False
                If TypeOf curFace Is PlanarFace Then
                    If Math.Abs(curFace.ComputeNormal(New UV).Z) > PRECISION Then
                        '扣减掉顶面和底面
                        Continue For
                    End If
                End If
                ' Six categories run when strCurType is empty or names that category. Example:
                ' "门带框" tests only colDLJC, so a face that misses every door frame is left out.
                If strCurType = "" OrElse strCurType = "门带框" Then
                    '与门框进行相交判断
                    For Each elemInter As Element In colDLJC
                        Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                        '求解host实体与砌块实体是否相交面，并返回
                        Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                        If resultFace.Count > 0 Then
                            zmModuleFaceArr.Append(curFace)
                            '修改变量
                            isUse = True
                            Exit For
                        End If
                    Next
                End If
                ' Category order sets priority. A face that touches both a colDLJC element and a
                ' colTXJC element is kept on the first match, and the remaining categories are not
                ' tested.
                If Not isUse Then
                    '与工艺孔实体是否相交
                    If strCurType = "" OrElse strCurType = "工艺孔体积" Then
                        '与工艺孔进行相交判断
                        For Each elemInter As Element In colTXJC
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If
                End If
                If Not isUse Then
                    '与底灰槽进行相交判断
                    If strCurType = "" OrElse strCurType = "挖槽体积" Then
                        For Each elemInter As Element In colMtj
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If

                End If
                If Not isUse Then
                    '与墙的界面灰浆进行相交判断
                    If strCurType = "" OrElse strCurType = "刚性化防水体积" Then
                        For Each elemInter As Element In colJCL
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If

                End If
                If Not isUse Then
                    If strCurType = "" OrElse strCurType = "阴角槽挖槽体积" Then
                        '与墙的阴角槽灰浆进行相交判断
                        For Each elemInter As Element In colJSJ
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If

                End If
                If Not isUse Then
                    If strCurType = "" OrElse strCurType = "V槽体积" Then
                        For Each elemInter As Element In colZD
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' From here on, each category is tested only when strCurType is empty. A specific
                ' type limits the test to its own category at most.
                If Not isUse Then
                    If strCurType = "" Then
                        '与Ⅴ形电池槽灰浆进行相交判断
                        For Each elemInter As Element In colKJZ
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If
                End If
                If Not isUse Then
                    If strCurType = "" Then
                        '与矩形电池槽灰浆进行相交判断
                        For Each elemInter As Element In colQZ
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If
                End If
                If Not isUse Then
                    If strCurType = "" Then
                        '与梁进行相交判断
                        For Each elemInter As Element In colGirder
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If

                End If
                If Not isUse Then
                    If strCurType = "" Then
                        '与梁面的铺充灰浆进行相交判断
                        For Each elemInter As Element In colLL
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If
                End If

                If Not isUse Then
                    If strCurType = "" Then
                        '与墙面的铺充灰浆进行相交判断
                        For Each elemInter As Element In colXJB
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If

                End If

                If Not isUse Then
                    If strCurType = "" Then
                        '与墙的铺充灰浆进行相交判断
                        For Each elemInter As Element In colTQ
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If

                End If

                ' The gs collection is the last category tried. It is filled in GetAllZMInterElems
                ' with elements classed "保温空铺充体积" or "柱面空铺充体积".
                If Not isUse Then
                    If strCurType = "" Then
                        '与柱的铺充灰浆进行相交判断
                        For Each elemInter As Element In gs
                            Dim hostSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elemInter, False, ViewDetailLevel.Fine))
                            '求解host实体与砌块实体是否相交面，并返回
                            Dim resultFace As List(Of Face) = GetNeedDedctionFace(curFace, hostSolid)
                            If resultFace.Count > 0 Then
                                zmModuleFaceArr.Append(curFace)
                                '修改变量
                                isUse = True
                                Exit For
                            End If
                        Next
                    End If

                End If
            Next
        End If

        ' May be empty, for example when none of the element's faces meet any of the chosen
        ' collections.
        Return zmModuleFaceArr
    End Function


    ''' <summary>
    ''' 获取一个砌块挖槽的所有相关相交构件
    ''' </summary>
    Private Sub GetAllZMInterElems(ByVal doc As Document, ByVal dlct As Element)
        ' Candidates come from a bounding-box search. If the search returns Nothing, the sub exits
        ' early and every collection stays empty.
        Dim lstAllIntersectedElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, dlct, False, False, False)
        If lstAllIntersectedElems Is Nothing Then Exit Sub
        Dim interClassName As String = ""
        For Each interElem As Element In lstAllIntersectedElems
            ' The element itself can come back from the box search and is skipped by Id.
            If interElem.Id.IntegerValue = dlct.Id.IntegerValue Then Continue For

            ' A SlabEdge is kept only if its "LD_WallType" value is one of the two listed. Any
            ' other slab edge is skipped before classification, while a kept one is also
            ' classified below.
            If TypeOf (interElem) Is SlabEdge Then
                '底灰槽的水平灰浆
                Dim strUseType As String = RevitDBOClass.GetProperValue(interElem, doc, "LD_WallType")
                If strUseType Is Nothing OrElse (strUseType <> "墙面底灰槽灰浆" AndAlso strUseType <> "墙面底灰槽镶边砖") Then Continue For
                colSlabEdge.Add(interElem)
            End If
            ' The class name decides the single target collection for each element; names not
            ' listed in the Select Case are ignored.
            interClassName = MemoryProperDataClass.GetComponentClassName(interElem, interElem.Document, "LD_WallType")
            Select Case interClassName
                Case "挖槽体积"
                    '底灰槽的挖槽
                    colMtj.Add(interElem)
                Case "刚性化防水体积"
                    '与砌块挖槽相交的界面灰浆
                    colJCL.Add(interElem)
                ' Several class names can share one collection, as here and in the cases for
                ' colTQ, colZJ and gs below.
                Case "梁挖槽体积", "挖孔挖槽", "挖孔体积"
                    colGirder.Add(interElem)
                Case "填空体积"
                    colLL.Add(interElem)
                Case "门带框"
                    '与砌块挖槽相交的门框
                    colDLJC.Add(interElem)
                Case "阴角槽挖槽体积"
                    '与砌块挖槽相交的阴角槽
                    colJSJ.Add(interElem)
                Case "框"
                    '与砌块挖槽相交的门窗或者空调口，洞
                    colDc2.Add(interElem)
                ' Occupying walls are split by comparing element Ids with curEle. A lower Id goes
                ' to colZM1 and an equal or higher Id goes to colZM2; CalcZmVol reads colZM1,
                ' while CalcZmArea reads both.
                Case "墙占位"
                    '与砌块挖槽相交的墙体，后面需要判断具体是哪一面
                    If interElem.Id.IntegerValue < curEle.Id.IntegerValue Then
                        ' Compared against curEle, not the dlct parameter; Calc passes curEle for
                        ' dlct, so the two are the same there.
                        colZM1.Add(interElem)
                    Else
                        colZM2.Add(interElem)
                    End If
                Case "工艺孔体积"
                    '与砌块挖槽相交的工艺孔
                    colTXJC.Add(interElem)
                Case "V槽体积"
                    colZD.Add(interElem)
                Case "镶边体积"
                    colDBHJD.Add(interElem)
                Case "墙槽体积"
                    colXJB.Add(interElem)
                Case "墙空体积"
                    colPole.Add(interElem)
                ' Battery-slot elements are added to two collections, so the same element can
                ' appear both in its own category and in colPole.
                Case "Ⅴ形电池槽"
                    '与砌块挖槽相交的电池槽
                    '加入柱的集合,判断是否使用过柱的空体积
                    colKJZ.Add(interElem)
                    colPole.Add(interElem)
                Case "矩形电池槽"
                    '与砌块挖槽相交的电池槽
                    '加入柱的集合,判断是否使用过柱的空体积
                    colQZ.Add(interElem)
                    colPole.Add(interElem)
                Case "墙面空铺充体积", "框空体积"
                    colTQ.Add(interElem)
                Case "梁空铺充体积"
                    colDG.Add(interElem)
                ' Four class names all go into colZJ, which feeds the "砌块占位" deduction.
                Case "砌块占位", "框槽体积", "挖洞体积", "墙洞"
                    '砌块占位
                    colZJ.Add(interElem)
                ' Both names fill gs, which only GetZmFaceArr reads, and only when the element has
                ' no host and an empty "LD_WallType".
                Case "保温空铺充体积", "柱面空铺充体积"
                    gs.Add(interElem)
            End Select
        Next
    End Sub
End Class
