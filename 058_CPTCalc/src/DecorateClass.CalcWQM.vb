' Computes wall-surface finish quantities for the current wall element and builds two parallel
' keyed result collections: a left set using DedMcmPRECISION and a right set using
' DedMcmPRECISIONQD. It first gathers shared inputs: rectangle test, related walls, side face and
' solid, sub and TJX deductions, wall heights, bay-window brick area, and a characteristic string.
' It then walks the ordered, filtered count items and sends each one by name to an area or length
' routine. When user-defined rules exist and the left and right settings agree, one calculation
' serves both sides; otherwise the branch calls the routine once per side. Post-processing runs
' only under PubModule.isQDDERule.
Imports Autodesk.Revit.DB
Imports GraphicsMathLib.CGPointClass
Imports CPTCalc.ClsDimension
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports CadLib.CADReadClass
Imports GraphicsMathLib.ClsArcBase
Imports GraphicsMathLib.ClsMath
Imports GraphicsMathLib.propClass
Imports CptLib.propClass
Imports CptLib.ClsCalcCPT
Imports GraphicsMathLib
Imports LockClass.LockClass
Imports Func.Func
Imports Func.YJLFunc
Imports Func
Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib
Imports Autodesk.Revit

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Reads curEle, CurGraphy, colWallLB and colBayWindow from the instance. Through
    ''' GetWallAbsoluteUDHeight it also writes lineDecoUpHeight and lineDecoDownHeight, so calling
    ''' this method changes those fields.
    ''' </summary>
    Private Sub CalcWQM()
        Dim bhgwqmodel2018 As Double = 0
        Dim isC As Boolean = False
        Dim rectWallExtra As Double = 0
        ' IsRectangularWall returns the flag and is also handed bhgwqmodel2018 and rectWallExtra
        ' to fill. isC is later passed to every area routine, and in the wood branch a False value
        ' zeroes the computed result.
        isC = IsRectangularWall(PubModule.m_doc, Me.curEle, bhgwqmodel2018, rectWallExtra)

        Dim llWallLines As List(Of Autodesk.Revit.DB.Wall) = Nothing
        Dim rrWallLine As List(Of Autodesk.Revit.DB.Wall) = Nothing
        ' When both precisions are equal, the relation walls are fetched once and rrWallLine
        ' refers to the same list object as llWallLines. Otherwise each side gets its own list
        ' built with its own precision.
        If Me.DedMcmPRECISION = Me.DedMcmPRECISIONQD Then
            llWallLines = GetRelationWall1(PubModule.m_doc, Me.colWallLB, curEle, Me.CurGraphy, Me.DedMcmPRECISION)
            rrWallLine = llWallLines

        Else
            llWallLines = GetRelationWall1(PubModule.m_doc, Me.colWallLB, curEle, Me.CurGraphy, Me.DedMcmPRECISION)
            rrWallLine = GetRelationWall1(PubModule.m_doc, Me.colWallLB, curEle, Me.CurGraphy, Me.DedMcmPRECISIONQD)

        End If

        Dim llwallside As Face = Nothing
        Dim llwallsolid As Solid = Nothing

        Dim rrwallside As Face = Nothing
        Dim rrwallsolid As Solid = Nothing

        ' GetSideFace returns the face and fills the solid through its second argument. The left
        ' and right face and solid pairs feed the area calls for their own side.
        llwallside = GetSideFace(llWallLines, llwallsolid)
        rrwallside = GetSideFace(rrWallLine, rrwallsolid)

        Dim dcllsubQQ As Collection = Nothing
        Dim dclltjx As Collection = Nothing

        ' The sub and TJX deduction collections are built once and passed to both the left and
        ' right calculations of every item.
        GetSubQQ(dcllsubQQ)
        GetSubTJX(dclltjx)

        Dim llwqmSubColl As Collection = Nothing

        Dim TVS As Integer = 0
        Dim llwqmColl As New Collection
        Dim rrwqmcoll As New Collection

        ' TVS first holds the wall height used in the characteristic at 119. The wood branch
        ' overwrites it at 269, but by then the characteristic string is already built.
        TVS = GetWallHeight(PubModule.m_doc, Me.curEle)

        MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, Me.curEle, Me.lineDecoUpHeight, lineDecoDownHeight) ''墙的上下标高-用于计算

        ' Back-side areas are keyed by integer back keys read from hole, sub and edge records. A
        ' key that is missing counts as a back area of 0.
        Dim llBackSideArea As Dictionary(Of Integer, Double) = New Dictionary(Of Integer, Double)()
        Dim rrBackSideArea As Dictionary(Of Integer, Double) = New Dictionary(Of Integer, Double)()

        Dim edgeQQ As Collection = New Collection()
        Dim edgeCornice As Collection = New Collection()

        Dim IsUserDefine As Boolean = IsUserDefineRule

        Dim metric As Double = 0
        Dim pwdedtype As String = ""
        ' Outer-wall QQ data is loaded into llwqmColl only when no user-defined rule applies.
        ' Otherwise llwqmColl starts empty, and the wood loop at 266 makes no passes unless a
        ' later call fills it.
        If IsUserDefineRule = False Then
            GetOutWallQQ(llwqmColl, True, True, metric, pwdedtype)
        End If
        ' Separate check objects are kept for each side. On the shared paths dcrrqmiCheck is
        ' re-pointed at the left object.
        Dim dcllqmiCheck, dcrrqmiCheck As New QM3DCheckIdClass

        Dim clearBrickArea As Double = 0
        Dim clearBrickType As String = ""

        ' The bay-window brick area and type are computed once and passed unchanged to both sides'
        ' area calculations.
        SubBayWindows(curEle, Me.colBayWindow, clearBrickArea, clearBrickType)

        Dim lllinearqm As Collection = New Collection()
        Dim rrlinearqm As Collection = New Collection()

        ' pfid is stamped on every CalcResult created in the loop.
        Dim pfid As Integer = GetIntWallpfid()

        ' The count items for the current type are reordered in place. That order fixes the order
        ' in which keys are added to both result collections.
        Dim dctjz As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Me.OrderWQMCountItem(dctjz)

        Dim colllresult As New Collection
        Dim colrrresult As New Collection

        Dim type As String = ElevationLib.MemoryProperDataClass.CurType
        Dim subtype As String = ""

        ' csmb holds the applied items; entries of dctjz not in it are skipped at 126.
        Dim csmb = GetAppliedCountItem()


        Dim characteristic As String = ""

        ' The characteristic string is built up by successive AddCharacteristic calls: element
        ' attributes, the type's thickness property, the segment type, TVS/1000, then annotations.
        ' The same finished string goes into every result of this element.
        AddCharacteristic(curEle, characteristic)


        Dim lineTypeT11 As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), "厚度", PubModule.m_doc)
        AddCharacteristic("厚度", lineTypeT11, characteristic)


        ' Only polyline and arc graphics add a segment-type entry; any other graphic type adds
        ' nothing here.
        If TypeOf (Me.CurGraphy) Is CadLib.PolyLineBlock Then
            AddCharacteristic("前段线类型", "多段线", characteristic)
        ElseIf TypeOf (Me.CurGraphy) Is CadLib.ArcBlock Then
            AddCharacteristic("前段线类型", "圆弧线", characteristic)
        End If

        AddCharacteristic("梁保温厚度", CTDbl(TVS / 1000), characteristic)

        AddAnnotation(curEle, characteristic)


        ' Collection.Add with an existing key raises an error, so each item name may appear only
        ' once in dctjz for the Adds below to succeed.
        For Each itemstr As String In dctjz

            If csmb.Contains(itemstr) = False Then
                Continue For
            End If

            ' A new ID collection is created for each item. It stays empty unless the wood branch
            ' fills it, and it is handed to GetDedectionsCheckContent.
            Dim dcbLcbIDsCollnew As New Collection

            ' Two results are made per item, left and right, with the same characteristic, remark
            ' and pfid. Branches either fill both or add the left one under both keys.
            Dim clllresult As New CptLib.CalcResult() With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemstr)}
            clllresult.pfid = pfid

            Dim crrlresult As New CptLib.CalcResult() With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, itemstr)}
            crrlresult.pfid = pfid

            ' Each Case compares itemstr with a string returned by ol99ukmDA for a fixed index.
            Select Case itemstr
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(18200) '墙裙/墙面
                    ' The remark suffix depends on the graphic type and is applied equally to both
                    ' sides.
                    If TypeOf (Me.CurGraphy) Is CadLib.PolyLineBlock Then
                        clllresult.remark = clllresult.remark & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6368)
                        crrlresult.remark = crrlresult.remark & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6368)
                    ElseIf TypeOf (Me.CurGraphy) Is CadLib.ArcBlock Then
                        clllresult.remark = clllresult.remark & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6378)
                        crrlresult.remark = crrlresult.remark & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6378)
                    End If
                    clllresult.formula = ""
                    clllresult.result = 0

                    If PubModule.isQDDERule Then
                        Dim llUserDefinezdy As ArrayList = Nothing
                        Dim llUserDefineqd As ArrayList = Nothing

                        ' AndAlso evaluates GetUserDefineRule first, so both rule lists are filled
                        ' even when the precision or hole-condition test fails and the Else path
                        ' needs them. The shared path requires a found rule, equal precisions and
                        ' equal hole conditions.
                        If GetUserDefineRule(type, itemstr, llUserDefinezdy, llUserDefineqd) AndAlso Me.DedMcmPRECISION = Me.DedMcmPRECISIONQD AndAlso Me.linearDecoHoleCondition = Me.linearDecoHoleConditionQD Then
                            CalcWqmArea(llwallsolid, llwallside, bhgwqmodel2018, llWallLines, isC, llUserDefinezdy, clearBrickArea, clearBrickType, dcllsubQQ, dclltjx, Me.DedMcmPRECISION, clllresult, llwqmColl, edgeQQ, llBackSideArea, dcllqmiCheck, itemstr, True)
                            ' The right-side collections and check object are rebound to the left
                            ' instances. The rebinding lasts for the rest of the loop, so later
                            ' items such as the wood branch read left data on the right side.
                            rrwqmcoll = llwqmColl
                            edgeCornice = edgeQQ
                            dcrrqmiCheck = dcllqmiCheck

                            ' The same CalcResult object goes into both collections, so any later
                            ' change to it shows on both sides.
                            colllresult.Add(clllresult, itemstr)
                            colrrresult.Add(clllresult, itemstr)
                        Else
                            CalcWqmArea(llwallsolid, llwallside, bhgwqmodel2018, llWallLines, isC, llUserDefinezdy, clearBrickArea, clearBrickType, dcllsubQQ, dclltjx, Me.DedMcmPRECISION, clllresult, llwqmColl, edgeQQ, llBackSideArea, dcllqmiCheck, itemstr, True)
                            ' The right-side calculation uses its own solid, face, walls, QD
                            ' precision, QD rule list and collections; the final argument is False
                            ' instead of True.
                            CalcWqmArea(rrwallsolid, rrwallside, bhgwqmodel2018, rrWallLine, isC, llUserDefineqd, clearBrickArea, clearBrickType, dcllsubQQ, dclltjx, Me.DedMcmPRECISIONQD, crrlresult, rrwqmcoll, edgeCornice, rrBackSideArea, dcrrqmiCheck, itemstr, False)
                            colllresult.Add(clllresult, itemstr)
                            colrrresult.Add(crrlresult, itemstr)
                        End If

                    Else

                        ' Without the rule flag no area is computed: the result stays at 0 with an
                        ' empty formula, and the check content is added with an empty ID
                        ' collection.
                        GetDedectionsCheckContent(curEle, dcbLcbIDsCollnew, ElevationLib.MemoryProperDataClass.CurType, itemstr, clllresult)
                        colllresult.Add(clllresult, itemstr)
                        colrrresult.Add(clllresult, itemstr)

                    End If

                ' Results in this branch go through GetXsPly, and the collections it fills are
                ' stored under the item key instead of CalcResult objects. When isQDDERule is off,
                ' both results reach GetXsPly uncomputed.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16784) '墙面
                    Dim dczmlalres As New Collection
                    Dim dczmrarres As New Collection

                    clllresult.formula = ""
                    clllresult.result = 0

                    If PubModule.isQDDERule Then
                        Dim llUserDefinezdy As ArrayList = Nothing
                        Dim llUserDefineqd As ArrayList = Nothing

                        If GetUserDefineRule(type, itemstr, llUserDefinezdy, llUserDefineqd) AndAlso Me.DedMcmPRECISION = Me.DedMcmPRECISIONQD AndAlso Me.linearDecoHoleCondition = Me.linearDecoHoleConditionQD Then
                            CalcWqmArea(llwallsolid, llwallside, bhgwqmodel2018, llWallLines, isC, llUserDefinezdy, clearBrickArea, clearBrickType, dcllsubQQ, dclltjx, Me.DedMcmPRECISION, clllresult, llwqmColl, edgeQQ, llBackSideArea, dcllqmiCheck, itemstr, True)
                            rrwqmcoll = llwqmColl
                            edgeCornice = edgeQQ
                            dcrrqmiCheck = dcllqmiCheck
                            ' Copy gives the right side an independent object, unlike the shared
                            ' reference used in the first branch.
                            crrlresult = clllresult.Copy
                        Else
                            CalcWqmArea(llwallsolid, llwallside, bhgwqmodel2018, llWallLines, isC, llUserDefinezdy, clearBrickArea, clearBrickType, dcllsubQQ, dclltjx, Me.DedMcmPRECISION, clllresult, llwqmColl, edgeQQ, llBackSideArea, dcllqmiCheck, itemstr, True)
                            CalcWqmArea(rrwallsolid, rrwallside, bhgwqmodel2018, rrWallLine, isC, llUserDefineqd, clearBrickArea, clearBrickType, dcllsubQQ, dclltjx, Me.DedMcmPRECISIONQD, crrlresult, rrwqmcoll, edgeCornice, rrBackSideArea, dcrrqmiCheck, itemstr, False)
                        End If

                    End If

                    GetXsPly(itemstr, clllresult, crrlresult, dczmlalres, dczmrarres, characteristic)
                    colllresult.Add(dczmrarres, itemstr)
                    colrrresult.Add(dczmlalres, itemstr)

                ' This branch is not gated by isQDDERule. It takes no QQ collection, edge or
                ' back-side data.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16800) '砖墙面/墙裙砖面块料面层
                    Dim llUserDefinezdy As ArrayList = Nothing
                    Dim llUserDefineqd As ArrayList = Nothing

                    If GetUserDefineRule(type, itemstr, llUserDefinezdy, llUserDefineqd) AndAlso Me.DedMcmPRECISION = Me.DedMcmPRECISIONQD AndAlso Me.linearDecoHoleCondition = Me.linearDecoHoleConditionQD Then
                        CalcWqmKLArea(llwallsolid, llwallside, bhgwqmodel2018, llWallLines, isC, llUserDefinezdy, clearBrickArea, clearBrickType, dcllsubQQ, dclltjx, Me.DedMcmPRECISION, clllresult, itemstr, True)
                        colllresult.Add(clllresult, itemstr)
                        colrrresult.Add(clllresult, itemstr)
                    Else
                        CalcWqmKLArea(llwallsolid, llwallside, bhgwqmodel2018, llWallLines, isC, llUserDefinezdy, clearBrickArea, clearBrickType, dcllsubQQ, dclltjx, Me.DedMcmPRECISION, clllresult, itemstr, True)
                        CalcWqmKLArea(rrwallsolid, rrwallside, bhgwqmodel2018, rrWallLine, isC, llUserDefineqd, clearBrickArea, clearBrickType, dcllsubQQ, dclltjx, Me.DedMcmPRECISIONQD, crrlresult, itemstr, False)
                        colllresult.Add(clllresult, itemstr)
                        colrrresult.Add(crrlresult, itemstr)

                    End If

                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(18212) '木墙面/墙裙
                    clllresult.formula = ""
                    clllresult.result = 0
                    If PubModule.isQDDERule Then
                        Dim llUserDefinezdy As ArrayList = Nothing
                        Dim llUserDefineqd As ArrayList = Nothing

                        ' Unlike 154, the shared path here does not compare hole conditions.
                        If GetUserDefineRule(type, itemstr, llUserDefinezdy, llUserDefineqd) AndAlso Me.DedMcmPRECISION = Me.DedMcmPRECISIONQD Then
                            CalcWqmMcdSideArea(llwallsolid, llwallside, llwqmColl, isC, llUserDefinezdy, edgeQQ, llBackSideArea, dcllqmiCheck, clllresult, itemstr)
                            colllresult.Add(clllresult, itemstr)
                            colrrresult.Add(clllresult, itemstr)
                        Else
                            CalcWqmMcdSideArea(llwallsolid, llwallside, llwqmColl, isC, llUserDefinezdy, edgeQQ, llBackSideArea, dcllqmiCheck, clllresult, itemstr)
                            CalcWqmMcdSideArea(llwallsolid, llwallside, rrwqmcoll, isC, llUserDefineqd, edgeCornice, rrBackSideArea, dcrrqmiCheck, crrlresult, itemstr)
                            colllresult.Add(clllresult, itemstr)
                            colrrresult.Add(crrlresult, itemstr)
                        End If

                    Else
                        ' This overload returns the rule-name list directly. It only decides
                        ' whether QQ IDs are collected.
                        Dim dedRuleList As ArrayList = GetUserDefineRule(type, itemstr)
                        Dim qqArea As Double = 0
                        Dim isDedQQ As Boolean = False
                        Dim halfLen As Double = 0
                        Dim holeFormula As String = String.Empty
                        Dim subFormula As String = String.Empty
                        Dim edgeFormula As String = String.Empty
                        Dim allFormula As String = String.Empty

                        ' When the rule list contains the string fetched at 14938, every QQ ID
                        ' from the left check object is added, keyed by its text. The Contains
                        ' test prevents duplicate-key errors.
                        If dedRuleList IsNot Nothing AndAlso dedRuleList.Count > 0 AndAlso dedRuleList.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14938)) Then
                            isDedQQ = True
                            For Each qqId As Integer In dcllqmiCheck.colQQ
                                If Not dcbLcbIDsCollnew.Contains(CStr(qqId)) Then
                                    dcbLcbIDsCollnew.Add(qqId, qqId.ToString())
                                End If
                            Next
                        End If

                        clllresult.formula = ""
                        clllresult.result = 0
                        holeFormula = String.Empty
                        subFormula = String.Empty
                        allFormula = String.Empty
                        qqArea = 0
                        halfLen = 0

                        ' llwqmColl is a flat 1-based collection of 22-slot records. Slots 2, 6,
                        ' 7, 9 and 21 after ld matter here, and a count that is not a multiple of
                        ' 22 would index past the end.
                        For ld As Integer = 1 To llwqmColl.Count Step 22
                            Dim dcValue1 As Double = CDbl(llwqmColl(ld))
                            Dim dcValue2 As Double = CDbl(llwqmColl(ld + 1))
                            TVS = CInt(llwqmColl(ld + 2))
                            Dim dcValue4 As Double = CDbl(llwqmColl(ld + 3))
                            Dim dcType As Integer = CInt(llwqmColl(ld + 4))
                            Dim dcSubColl As Collection = CType(llwqmColl(ld + 5), Collection)
                            Dim llwqmHoleColl As Collection = CType(llwqmColl(ld + 6), Collection)
                            llwqmSubColl = CType(llwqmColl(ld + 7), Collection)
                            Dim wqmFlag As Integer = CInt(llwqmColl(ld + 9))

                            If isDedQQ Then
                                qqArea += CDbl(llwqmColl(ld + 21))
                            End If

                            ' Only records whose slot 9 equals 1 add hole and sub amounts.
                            If wqmFlag = 1 Then
                                If llwqmHoleColl IsNot Nothing Then
                                    ' Hole records have 7 slots. For example, slot0=240 and
                                    ' slot2=200 give halfLen=20, and with slot1=1500000 and no
                                    ' back area this adds 20/1000*1500000/1000=30. CInt rounds
                                    ' halfLen to even, so 12.5 counts as 12.
                                    For lf As Integer = 1 To llwqmHoleColl.Count Step 7
                                        halfLen = CDbl((llwqmHoleColl(lf) - llwqmHoleColl(lf + 2)) / 2)
                                        Dim backKey As Integer = CInt(llwqmHoleColl(lf + 6))
                                        Dim backArea As Double = 0
                                        If llBackSideArea.ContainsKey(backKey) Then
                                            backArea = llBackSideArea(backKey)
                                        End If
                                        ' The formula text uses a property read dynamically by
                                        ' name on Me with slot4/1000, slot5, the back area and
                                        ' halfLen. Each term ends with the ol99ukmDA(4908) string.
                                        holeFormula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15090) + CallByName(Me, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5420), CallType.Get, llwqmHoleColl(lf + 4) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(18248) + CTDbl(CInt(llwqmHoleColl(lf + 5)) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(18262) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15038) + CTDbl(backArea / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5434) + CTDbl(CInt(halfLen) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                        clllresult.result += CInt(halfLen) / 1000 * (CInt(llwqmHoleColl(lf + 1)) - backArea) / 1000
                                    Next
                                End If

                                If llwqmSubColl IsNot Nothing Then
                                    ' Sub records have 6 slots, with the back key in slot 5.
                                    For lk As Integer = 1 To llwqmSubColl.Count Step 6
                                        halfLen = CDbl((llwqmSubColl(lk) - llwqmSubColl(lk + 2)) / 2)
                                        Dim backKey As Integer = CInt(llwqmSubColl(lk + 5))
                                        Dim backArea As Double = 0
                                        If llBackSideArea.ContainsKey(backKey) Then
                                            backArea = llBackSideArea(backKey)
                                        End If
                                        subFormula = subFormula & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15120) & CTDbl(CInt(llwqmSubColl(lk + 1)) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15136) & CTDbl(CInt(llwqmSubColl(lk + 4)) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15038) & CTDbl(backArea / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15150) & CTDbl(CInt(halfLen) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                        ' For example, slot0=300 and slot2=260 give halfLen=20;
                                        ' with slot1=2000, slot4=500 and back area 0 this adds
                                        ' 0.02*(2-0.5)=0.03.
                                        clllresult.result += CInt(halfLen) / 1000 * (CInt(llwqmSubColl(lk + 1)) / 1000 - CInt(llwqmSubColl(lk + 4)) / 1000 - backArea / 1000)
                                    Next
                                End If
                            End If
                        Next

                        ' Edge records have 4 slots: halfLen comes from slot0 and slot1, the
                        ' amount from slot2, and the back key from slot3. Here halfLen is not
                        ' rounded with CInt. For example, slot0=250, slot1=200 and slot2=3000 add
                        ' 3*0.025=0.075.
                        If edgeQQ IsNot Nothing Then
                            For lo As Integer = 1 To edgeQQ.Count Step 4
                                halfLen = CDbl((edgeQQ(lo) - edgeQQ(lo + 1)) / 2)
                                Dim backKey As Integer = CInt(edgeQQ(lo + 3))
                                Dim backArea As Double = 0
                                If llBackSideArea.ContainsKey(backKey) Then
                                    backArea = llBackSideArea(backKey)
                                End If
                                edgeFormula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15168) + CallByName(Me, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5420), CallType.Get, edgeQQ(lo + 2) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15038) + CTDbl(backArea / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5434) + CTDbl(CInt(halfLen) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                clllresult.result += (edgeQQ(lo + 2) / 1000 - backArea / 1000) * halfLen / 1000
                            Next
                        End If

                        ' Each non-empty part loses its last character and is wrapped in the
                        ' strings fetched at 15186 and 5344.
                        If subFormula.Length > 0 Then
                            subFormula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15186) & subFormula.Substring(0, subFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                        End If
                        If holeFormula.Length > 0 Then
                            holeFormula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15186) & holeFormula.Substring(0, holeFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                        End If
                        If edgeFormula.Length > 0 Then
                            edgeFormula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15186) & edgeFormula.Substring(0, edgeFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                        End If

                        ' Parts are joined in the order sub, hole, edge. A leading ol99ukmDA(4908)
                        ' string is then removed.
                        allFormula = subFormula & holeFormula & edgeFormula
                        clllresult.formula = allFormula
                        If clllresult.formula.Length > 0 AndAlso clllresult.formula.Substring(0, 1) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908) Then
                            clllresult.formula = clllresult.formula.Substring(1, clllresult.formula.Length - 1)
                        End If

                        ' For non-rectangular walls, all accumulated work is discarded and the
                        ' item reports 0.
                        If Not isC Then
                            clllresult.formula = ""
                            clllresult.result = 0
                        End If

                        GetDedectionsCheckContent(curEle, dcbLcbIDsCollnew, ElevationLib.MemoryProperDataClass.CurType, itemstr, clllresult)
                        colllresult.Add(clllresult, itemstr)
                        colrrresult.Add(clllresult, itemstr)
                    End If

                ' Two item names share this branch. Both side calls use the left solid and face
                ' and differ only in precision, rule list and target result.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(18224), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(18236) '面材柱帽、柱脚装饰层粉刷/硅镁吸音板包覆、硬包包覆（胶水粘结类型）、柔性软包包覆
                    Dim llUserDefinezdy As ArrayList = Nothing
                    Dim llUserDefineqd As ArrayList = Nothing
                    ' The column cap lengths take user-defined rules and a precision for each side.
                    If GetUserDefineRule(type, itemstr, llUserDefinezdy, llUserDefineqd) AndAlso Me.DedMcmPRECISION = Me.DedMcmPRECISIONQD Then
                        CalcNqmMCDLenght(llwallsolid, llwallside, Me.DedMcmPRECISION, llUserDefinezdy, clllresult, itemstr)
                        colllresult.Add(clllresult, itemstr)
                        colrrresult.Add(clllresult, itemstr)
                    Else
                        CalcNqmMCDLenght(llwallsolid, llwallside, Me.DedMcmPRECISION, llUserDefinezdy, clllresult, itemstr)
                        CalcNqmMCDLenght(llwallsolid, llwallside, Me.DedMcmPRECISIONQD, llUserDefineqd, crrlresult, itemstr)
                        colllresult.Add(clllresult, itemstr)
                        colrrresult.Add(crrlresult, itemstr)
                    End If

                ' Unmatched items are zeroed but never added, so neither collection gets a key for
                ' them.
                Case Else
                    clllresult.formula = ""
                    clllresult.result = 0
            End Select


        Next

        ' Only under the rule flag are the left results processed as ZDYDE and the right as ZDYQD.
        ' GetQDResult then receives both collections, and the right collection goes to
        ' GetEnterpriseResult.
        If PubModule.isQDDERule Then
            Me.GetItemResult(colllresult, BaseGraphy.Mode.ZDYDE)
            Me.GetItemResult(colrrresult, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colllresult, colrrresult)
            GetEnterpriseResult(colrrresult)
        End If

    End Sub

End Class
