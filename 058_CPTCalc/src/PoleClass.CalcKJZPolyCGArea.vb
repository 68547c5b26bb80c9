' Works out the over-height area of a column-like element, meaning the part of its surface above
' the CGCondition height threshold, less the areas taken by adjoining elements. It writes the
' formula text, remarks, characteristic and numeric result into the caller's CalcResult. The
' routine reads many fields of the partial PoleClass, such as curEle, m_doc, the category
' collections like colZM or colGirder, CGCondition, ZJCCondition, zcDownHeight and upheight, so
' those must be set before it runs. It first drops cases with no threshold. It then gathers the
' deduction elements named in the rule list and takes one of three calculations: a hand-off to
' CalcKJZSplitCGArea, a sloped-face area for elements that IsUD rejects, or length times height
' with deductions.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports RevitLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Fills calcResult for one element. len and zcHeight are used as millimetres below, and
    ''' arrRule holds the rule keys that decide which neighbouring categories are deducted.
    ''' CGAreaMethod selects face, solid, sub-area or the remaining length-times-height handling.
    ''' CGAddFloorMethod feeds the added-limb count, and CGSplitMethod decides whether the result is
    ''' multiplied by that count. Apart from the hand-off to CalcKJZSplitCGArea, the geometry work
    ''' uses the class field curEle rather than elem.
    ''' </summary>
    Private Sub CalcKJZPolyCGArea(ByVal elem As Element,
                          ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal len As Double, ByVal zcHeight As Double,
                          ByVal zcupHeight As Double, ByVal arrRule As ArrayList, ByVal CGAreaMethod As CalcMethod,
                          ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, ByVal mbGirderCondition As Double,
                          ByVal colLJYParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)

        ' Collects, per category, the elements that may be deducted; the rules below fill its
        ' members, and the whole object is handed to the area routines.
        Dim PoleAreaInterElem As New PoleAreaInterElem

        ' These stay unassigned unless the matching pole rule is present, so the pole merge below
        ' may receive Nothing for any of them.
        Dim colPole1 As Collection
        Dim colPole2 As Collection
        Dim colPole3 As Collection

        ' Set when ZM, MTJ, DLJC, JSJ, JCL, TXJC, SBJC or ZD (filtered to elements intersecting
        ' curEle), or YZYTB, YZKTB or YZLT (whole collections), yields a non-empty set. On the
        ' IsUD path it routes the calculation to GetPoleSubArea instead of the overlap-area
        ' functions.
        Dim isHaveOverFoundItem As Boolean = False
        ' Starts as Nothing and is passed to both the split routine and the two overlap-area
        ' functions.
        Dim listAllOverWallPole As List(Of OverObjClass) = Nothing
        Dim colGirderAll As Collection = Nothing
        Dim colLJYParamAll As Collection = Nothing
        ' The overlap-area values are kept in square millimetres and are divided by 1000 twice
        ' only when shown or subtracted.
        Dim DblGirderCGArea As Double = 0.0
        Dim DblPoleCGArea As Double = 0.0
        Dim DblJsjArea As Double = 0.0
        Dim DblTwallArea As Double = 0.0
        Dim DblBoardArea As Double = 0.0
        Dim DblStairsLandingArea As Double = 0.0
        Dim DblLJYArea As Double = 0.0

        Dim colNotSolidModuleProp As New Collection '有些生成的构件突出的部分，不是实体，从面的形式进行扣减
        ' Unless the rule name contains the PortalCGQB key, a zero threshold leaves no over-height
        ' part to measure. In that case only the deduction check content for the element is
        ' recorded, and the routine returns.
        If curCalcRuleName.Contains(GlobalClass.CalcRuleName_PortalCGQB) = False Then
            If CGCondition = 0 Then
                GetDedectionsCheckContent(curEle, colNotSolidModuleProp, MemoryProperDataClass.CurType, countItem, calcResult)
                Exit Sub
            End If
        End If


        Dim ProDblHeight As Integer
        ' Storey span in millimetres from the class fields. Assigning to Integer rounds the Double
        ' difference, so 4500.4 - 0 becomes 4500.
        ProDblHeight = upheight - zcDownHeight
        ' When the element has a CT down pillar, the absolute top and bottom read from
        ' MemoryProperDataClass replace the storey span.
        If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
            Dim top As Integer = 0
            Dim bottom As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, top, bottom)
            ProDblHeight = top - bottom
        End If

        ' Only elements taller than the threshold are measured, and the solid area mode skips this
        ' whole block. Either way, control then reaches the final check-content call.
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> GlobalClass.CalcMethodSolid Then
            Dim TotalDedectHeight As Double = 0.0 '部分扣减面积高度
            Dim ISArrBoard As Boolean = False

            ' Face mode cuts the solid at the threshold later, so nothing is taken off the height
            ' here. Other modes subtract the threshold from the height instead; for example, len
            ' 600, height 4500 and CGCondition 3600 give 600 * (4500 - 3600) / 1000 / 1000 = 0.54.
            ' ISArrBoard carries the same choice to the overlap functions.
            If CGAreaMethod.mode = GlobalClass.CalcMethodFace Then
                TotalDedectHeight = 0.0
                ISArrBoard = False
            Else
                TotalDedectHeight = CGCondition
                ISArrBoard = True
            End If

            ' Each rule key enables one category. Keys that use FilterIntersectElement keep only
            ' elements touching curEle, while the others assign the whole class collection.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains(GlobalClass.YueGangRule_ZC) Then
                    PoleAreaInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If PoleAreaInterElem.colInterZM IsNot Nothing AndAlso PoleAreaInterElem.colInterZM.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                If arrRule.Contains(GlobalClass.RFQRule_MTJ) Then
                    PoleAreaInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If PoleAreaInterElem.colInterMTJ IsNot Nothing AndAlso PoleAreaInterElem.colInterMTJ.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                If arrRule.Contains(GlobalClass.TJRule_DLJC) OrElse arrRule.Contains(GlobalClass.TJRule_GZTDLJC) Then
                    PoleAreaInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If PoleAreaInterElem.colInterDLJC IsNot Nothing AndAlso PoleAreaInterElem.colInterDLJC.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                If arrRule.Contains(GlobalClass.YueGangRule_JSJ) Then
                    PoleAreaInterElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If PoleAreaInterElem.colInterJSJ IsNot Nothing AndAlso PoleAreaInterElem.colInterJSJ.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                If arrRule.Contains(GlobalClass.YueGangRule_JCL) Then
                    PoleAreaInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If PoleAreaInterElem.colInterJCL IsNot Nothing AndAlso PoleAreaInterElem.colInterJCL.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                If arrRule.Contains(GlobalClass.TJRule_TXJC) OrElse arrRule.Contains(GlobalClass.TJRule_TXJCZC) Then
                    PoleAreaInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If PoleAreaInterElem.colInterTXJC IsNot Nothing AndAlso PoleAreaInterElem.colInterTXJC.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                If arrRule.Contains(GlobalClass.YueGangRule_SBJC) Then
                    PoleAreaInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If PoleAreaInterElem.colInterSBJC IsNot Nothing AndAlso PoleAreaInterElem.colInterSBJC.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                If arrRule.Contains(GlobalClass.YueGangRule_ZD) Then
                    PoleAreaInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If PoleAreaInterElem.colInterZD IsNot Nothing AndAlso PoleAreaInterElem.colInterZD.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                ' The RFQ pole list is stored directly, while the K poles join the G and Q poles
                ' in the merge below.
                If arrRule.Contains(GlobalClass.RFQRule_KramPole) Then
                    PoleAreaInterElem.listInterRFQPole = colRFQPole
                    colPole1 = colKPole
                End If
                If arrRule.Contains(GlobalClass.YueGangRule_GPole) Then
                    colPole2 = colGPole
                End If
                If arrRule.Contains(GlobalClass.YueGangRule_QPole) Then
                    colPole3 = colQPole
                End If
                ' Both merge calls write into colInterPole, first from the K and G sets and then
                ' from the Q set; a missing rule leaves its variable Nothing.
                AddTwoCollection(colPole1, colPole2, PoleAreaInterElem.colInterPole)
                AddTwoCollection(colPole3, Nothing, PoleAreaInterElem.colInterPole)

                ' This runs after the merge, so with the LZ rule colInterPole becomes colPole and
                ' replaces the merged K, G and Q poles; the RFQ list is set here as well.
                If arrRule.Contains(GlobalClass.JLRule_LZ) Then
                    PoleAreaInterElem.colInterPole = colPole
                    PoleAreaInterElem.listInterRFQPole = colRFQPole
                End If

                If arrRule.Contains(GlobalClass.JLRule_QBMC) Then
                    PoleAreaInterElem.colInterTWall = colTwall
                End If

                If arrRule.Contains(GlobalClass.JLRule_LLG) Then
                    PoleAreaInterElem.colInterGirder = colGirder
                    PoleAreaInterElem.listInterRFQGirder = colRFQGirder
                End If

                If arrRule.Contains(GlobalClass.JLRule_SKC) Then
                    PoleAreaInterElem.colInterBoard = colFloor
                End If

                If arrRule.Contains(GlobalClass.PubRule_StairsLanding) Then
                    PoleAreaInterElem.colInterStairsLanding = colStairsLanding
                End If

                ' Girders and JCL elements are combined into colGirderAll for the girder and board
                ' overlap call. This must follow both assignments above, or the combined set would
                ' miss one of them.
                AddTwoCollection(PoleAreaInterElem.colInterGirder, PoleAreaInterElem.colInterJCL, colGirderAll)
                ' LJY parameters are kept only under this rule, so colLJYParamAll otherwise stays
                ' Nothing.
                If arrRule.Contains(GlobalClass.YueGangRule_LJY) Then
                    colLJYParamAll = colLJYParam
                    PoleAreaInterElem.colInterLJY = colLJY
                End If

                If arrRule.Contains(GlobalClass.SupportDungeonRule_YZZ) Then
                    PoleAreaInterElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(GlobalClass.SupportDungeonRule_YZL) Then
                    PoleAreaInterElem.colInterYZL = colYZL
                End If
                ' YZQ and YZNEQ both copy into colInterYZQ, so with both rules the two categories
                ' share one collection.
                If arrRule.Contains(GlobalClass.SupportDungeonRule_YZQ) Then
                    CopyCollection(colYZQ, PoleAreaInterElem.colInterYZQ)
                End If
                If arrRule.Contains(GlobalClass.SupportDungeonRule_YZNEQ) Then
                    CopyCollection(colYZNEQ, PoleAreaInterElem.colInterYZQ)
                End If
                If arrRule.Contains(GlobalClass.SupportDungeonRule_YZB) Then
                    PoleAreaInterElem.colInterYZB = colYZB
                End If
                ' These three support categories supply deductions and, when non-empty, also force
                ' the solid-based deduction path.
                If arrRule.Contains(GlobalClass.SupportDungeonRule_YZYTB) Then
                    PoleAreaInterElem.colInterYZYTB = colYZYTB
                    If PoleAreaInterElem.colInterYZYTB IsNot Nothing AndAlso PoleAreaInterElem.colInterYZYTB.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                If arrRule.Contains(GlobalClass.SupportDungeonRule_YZKTB) Then
                    PoleAreaInterElem.colInterYZKTB = colYZKTB
                    If PoleAreaInterElem.colInterYZKTB IsNot Nothing AndAlso PoleAreaInterElem.colInterYZKTB.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If
                If arrRule.Contains(GlobalClass.SupportDungeonRule_YZLT) Then
                    PoleAreaInterElem.colInterYZLT = colYZLT
                    If PoleAreaInterElem.colInterYZLT IsNot Nothing AndAlso PoleAreaInterElem.colInterYZLT.Count > 0 Then
                        isHaveOverFoundItem = True
                    End If
                End If

            End If

            ' Notes in the remark that the element count is derived from the height.
            If isPoleAmountByHeight Then
                calcResult.remark += "构件高度" + CTDbl(zcHeight) + "转换为层位的构件数量"
            End If

            ' Looks up the threshold and add-limb conditions that apply at zcHeight from the JL
            ' condition tables; ZJCCondition is tested right after.
            Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
            Dim Addfloor As Integer = 0
            ' Only a positive ZJCCondition gives an added-limb count. GetAddfloor returns the
            ' remark text and supplies Addfloor, which is also appended to the characteristic;
            ' otherwise Addfloor keeps its starting value of 0.
            If ZJCCondition > 0 Then
                calcResult.remark += GetAddfloor(CInt(zcHeight), CInt(CGCondition), ZJCCondition, CGAddFloorMethod.mode, Addfloor) + "；"
                calcResult.characteristic = characteristic & "加" & Addfloor & "肢;"
            End If


            ' Sub-area mode hands everything gathered so far to CalcKJZSplitCGArea and returns at
            ' once. On this path the final GetDedectionsCheckContent call at the end of the
            ' routine is not reached.
            If CGAreaMethod.mode = GlobalClass.CalcMethodSubArea Then
                Call CalcKJZSplitCGArea(elem, cursolid, zcHeight, zcupHeight, isHaveOverFoundItem, PoleAreaInterElem, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic,
                                                listAllOverWallPole, mbGirderCondition, colLJYParamAll, colGirderAll)
                Exit Sub
            Else
                ' Elements rejected by IsUD are measured by their sloped faces rather than by
                ' length times height.
                If Not IsUD(m_doc, curEle, CurGraphy) Then

                    Dim DbleCurSectionArrArea As Double = 0.0
                    Dim ShowArea As New FaceArray
                    ' Without face mode, the uncut solid and the caller's face array are used as
                    ' they are.
                    Dim cursolid2 As Solid = cursolid
                    Dim SkStart As FaceArray = curFaceArr
                    ' Face mode cuts the solid at zcDownHeight + CGCondition, converted from
                    ' millimetres to feet by dividing by 304.8. CutWithHalfSpace keeps the side
                    ' the upward normal points to, so only the over-height part remains, and the
                    ' module faces are rebuilt from that part.
                    If CGAreaMethod.mode = GlobalClass.CalcMethodFace Then
                        Dim newplane1 As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                        cursolid2 = BooleanOperationsUtils.CutWithHalfSpace(cursolid, newplane1)
                        SkStart = GetPoleMoudle(cursolid2)
                    End If
                    ' Each face's normal is taken at parameter (0.5, 0.5). Only faces whose normal
                    ' Z is non-zero and less than 0.99 in size are kept, so vertical faces (Z = 0)
                    ' and nearly horizontal faces (size 0.99 or more) are left out.
                    For Each face As Face In cursolid2.Faces
                        Dim nowNormal As XYZ = face.ComputeNormal(New UV(0.5, 0.5))
                        If nowNormal.Z < 0.99 And nowNormal.Z > 0 Then
                            ShowArea.Append(face)
                        ElseIf nowNormal.Z > -0.99 And nowNormal.Z < 0 Then
                            ShowArea.Append(face)
                        End If
                    Next
                    If ShowArea IsNot Nothing Then
                        For Each face As Face In ShowArea
                            ' Face areas are in square feet; multiplying by 304.8 twice gives
                            ' square millimetres, so 1 square foot becomes 92903.04.
                            DbleCurSectionArrArea += face.Area * 304.8 * 304.8
                        Next
                    End If
                    ' GetPoleSubArea returns one deduction per category as its Inter...Module
                    ' values. These are subtracted below without unit conversion, so they are used
                    ' as square metres.
                    Dim CurModule As PoleModuleInfo = GetPoleSubArea(cursolid2, SkStart, True, PoleAreaInterElem, colNotSolidModuleProp, countItem)

                    ' The formula shows the gross area in square metres, then each deduction
                    ' preceded by its label from the string library; it must name the same terms
                    ' that the result subtracts.
                    calcResult.formula = LangResSourceFace + "*" + CTDbl(DbleCurSectionArrArea / 1000 / 1000) _
                                                                + GetLibStr()(27744) + CTDbl(CurModule.InterYZZModule) _
                                                                + GetLibStr()(11186) + CTDbl(CurModule.InterYZLModule) _
                                                                + GetLibStr()(11202) + CTDbl(CurModule.InterYZQModule) _
                                                                + GetLibStr()(11218) + CTDbl(CurModule.InterYZNEQModule) _
                                                                + GetLibStr()(11256) + CTDbl(CurModule.InterYZBModule) _
                                                                + GetLibStr()(11272) + CTDbl(CurModule.InterYZYTBModule) _
                                                                + GetLibStr()(11292) + CTDbl(CurModule.InterYZKTBModule) _
                                                                + GetLibStr()(11312) + CTDbl(CurModule.InterYZLTModule) _
                                                                + GetLibStr()(7692) + CTDbl(CurModule.InterMTJModule) _
                                                                + GetLibStr()(7710) + CTDbl(CurModule.InterDLJCModule) _
                                                                + GetLibStr()(7728) + CTDbl(CurModule.InterZDModule) _
                                                                + GetLibStr()(7754) + CTDbl(CurModule.InterJSJModule) _
                                                                + GetLibStr()(7770) + CTDbl(CurModule.InterJCLModule) _
                                                                + GetLibStr()(7786) + CTDbl(CurModule.InterTXJCModule) _
                                                                + GetLibStr()(11238) + CTDbl(CurModule.InterSBJCModule) _
                                                                + GetLibStr()(11344) + CTDbl(CurModule.InterZMModule) _
                                                                + GetLibStr()(7742) + CTDbl(CurModule.InterPoleModule) _
                                                                + GetLibStr()(5534) + CTDbl(CurModule.InterTWallModule) _
                                                                + GetLibStr()(7834) + CTDbl(CurModule.InterGirderModule) _
                                                                + GetLibStr()(27762) + CTDbl(CurModule.InterRFQGirderModule) _
                                                                + GetLibStr()(7860) + CTDbl(CurModule.InterBoardModule) _
                                                                + GetLibStr()(13718) + CTDbl(CurModule.InterStairsLandingModule) _
                                                                + GetLibStr()(13524) + CTDbl(CurModule.InterMCDModule) _
                                                                + GetLibStr()(11486) + CTDbl(CurModule.InterLJYModule)
                    ' Gross area in square metres minus the sum of all 24 category deductions.
                    calcResult.result = DbleCurSectionArrArea / 1000 / 1000 - (CurModule.InterYZZModule + _
                                                                                    CurModule.InterYZLModule + _
                                                                                    CurModule.InterYZQModule + _
                                                                                    CurModule.InterYZNEQModule + _
                                                                                    CurModule.InterYZBModule + _
                                                                                    CurModule.InterYZYTBModule + _
                                                                                    CurModule.InterYZKTBModule + _
                                                                                    CurModule.InterYZLTModule + _
                                                                                    CurModule.InterMTJModule + _
                                                                                    CurModule.InterDLJCModule + _
                                                                                    CurModule.InterZDModule + _
                                                                                    CurModule.InterJSJModule + _
                                                                                    CurModule.InterJCLModule + _
                                                                                    CurModule.InterTXJCModule + _
                                                                                    CurModule.InterSBJCModule + _
                                                                                    CurModule.InterZMModule + _
                                                                                    CurModule.InterPoleModule + _
                                                                                    CurModule.InterTWallModule + _
                                                                                    CurModule.InterGirderModule + _
                                                                                    CurModule.InterRFQGirderModule + _
                                                                                    CurModule.InterBoardModule + _
                                                                                    CurModule.InterStairsLandingModule + _
                                                                                    CurModule.InterMCDModule + _
                                                                                    CurModule.InterLJYModule)
                Else

                    ' When a solid-deducted category is present, or the element is a generic
                    ' model, deductions come from the solid; otherwise the overlap-area functions
                    ' are used.
                    If isHaveOverFoundItem OrElse isGenericModel Then

                        Dim cursolid1 As Solid = cursolid
                        Dim SkFaceStart As FaceArray = curFaceArr
                        ' This is the same cut at the threshold as on the sloped-face path, so in
                        ' face mode only what overlaps the over-height part is deducted.
                        If CGAreaMethod.mode = GlobalClass.CalcMethodFace Then
                            Dim newplane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                            cursolid1 = BooleanOperationsUtils.CutWithHalfSpace(cursolid, newplane)
                            SkFaceStart = GetPoleMoudle(cursolid1)
                        End If
                        Dim CurModule As PoleModuleInfo = GetPoleSubArea(cursolid1, SkFaceStart, True, PoleAreaInterElem, colNotSolidModuleProp, countItem)
                        ' The gross term is written as len times height minus TotalDedectHeight,
                        ' each converted to metres, followed by the labelled deductions.
                        calcResult.formula = GetLibStr()(10172) + CTDbl(len / 1000) + "*" + CTDbl((ProDblHeight / 1000)) + "-" + CTDbl(TotalDedectHeight / 1000) + _
                                                                                    GetLibStr()(27744) + CTDbl(CurModule.InterYZZModule) _
                                                                                    + GetLibStr()(11186) + CTDbl(CurModule.InterYZLModule) _
                                                                                    + GetLibStr()(11202) + CTDbl(CurModule.InterYZQModule) _
                                                                                    + GetLibStr()(11218) + CTDbl(CurModule.InterYZNEQModule) _
                                                                                    + GetLibStr()(11256) + CTDbl(CurModule.InterYZBModule) _
                                                                                    + GetLibStr()(11272) + CTDbl(CurModule.InterYZYTBModule) _
                                                                                    + GetLibStr()(11292) + CTDbl(CurModule.InterYZKTBModule) _
                                                                                    + GetLibStr()(11312) + CTDbl(CurModule.InterYZLTModule) _
                                                                                    + GetLibStr()(7692) + CTDbl(CurModule.InterMTJModule) _
                                                                                    + GetLibStr()(7710) + CTDbl(CurModule.InterDLJCModule) _
                                                                                    + GetLibStr()(7728) + CTDbl(CurModule.InterZDModule) _
                                                                                    + GetLibStr()(7754) + CTDbl(CurModule.InterJSJModule) _
                                                                                    + GetLibStr()(7770) + CTDbl(CurModule.InterJCLModule) _
                                                                                    + GetLibStr()(7786) + CTDbl(CurModule.InterTXJCModule) _
                                                                                    + GetLibStr()(11238) + CTDbl(CurModule.InterSBJCModule) _
                                                                                    + GetLibStr()(11344) + CTDbl(CurModule.InterZMModule) _
                                                                                    + GetLibStr()(7742) + CTDbl(CurModule.InterPoleModule) _
                                                                                    + GetLibStr()(5534) + CTDbl(CurModule.InterTWallModule) _
                                                                                    + GetLibStr()(7834) + CTDbl(CurModule.InterGirderModule) _
                                                                                    + GetLibStr()(27762) + CTDbl(CurModule.InterRFQGirderModule) _
                                                                                    + GetLibStr()(7860) + CTDbl(CurModule.InterBoardModule) _
                                                                                    + GetLibStr()(13718) + CTDbl(CurModule.InterStairsLandingModule) _
                                                                                    + GetLibStr()(13524) + CTDbl(CurModule.InterMCDModule) _
                                                                                    + GetLibStr()(11486) + CTDbl(CurModule.InterLJYModule)

                        ' len and the heights are in millimetres, so their product is divided by
                        ' 1000 twice, while the module values are subtracted as square metres.
                        ' With len 600, ProDblHeight 4500, TotalDedectHeight 3600 and deductions
                        ' totalling 0.1, the result is 0.54 - 0.1 = 0.44.
                        calcResult.result = len * (ProDblHeight - TotalDedectHeight) / 1000 / 1000 - (CurModule.InterYZZModule + _
                                                                                    CurModule.InterYZLModule + _
                                                                                    CurModule.InterYZQModule + _
                                                                                    CurModule.InterYZNEQModule + _
                                                                                    CurModule.InterYZBModule + _
                                                                                    CurModule.InterYZYTBModule + _
                                                                                    CurModule.InterYZKTBModule + _
                                                                                    CurModule.InterYZLTModule + _
                                                                                    CurModule.InterMTJModule + _
                                                                                    CurModule.InterDLJCModule + _
                                                                                    CurModule.InterZDModule + _
                                                                                    CurModule.InterJSJModule + _
                                                                                    CurModule.InterJCLModule + _
                                                                                    CurModule.InterTXJCModule + _
                                                                                    CurModule.InterSBJCModule + _
                                                                                    CurModule.InterZMModule + _
                                                                                    CurModule.InterPoleModule + _
                                                                                    CurModule.InterTWallModule + _
                                                                                    CurModule.InterGirderModule + _
                                                                                    CurModule.InterRFQGirderModule + _
                                                                                    CurModule.InterBoardModule + _
                                                                                    CurModule.InterStairsLandingModule + _
                                                                                    CurModule.InterMCDModule + _
                                                                                    CurModule.InterLJYModule)
                    Else

                        ' These start at zero and take the areas supplied by the two overlap calls
                        ' below, in square millimetres.
                        Dim DblYZZArea1 As Double = 0.0
                        Dim DblYZLArea1 As Double = 0.0
                        Dim DblYZQArea1 As Double = 0.0
                        Dim DblYZNEQArea1 As Double = 0.0
                        Dim DblYZBArea1 As Double = 0.0
                        Dim DblZMArea As Double = 0.0
                        Dim DblRFQGirderArea As Double = 0.0
                        ' Returns the pole deduction and supplies the YZZ, YZL, YZQ, JSJ, ZM, YZB
                        ' and YZNEQ areas through the variables passed in. ISArrBoard and
                        ' CGCondition are passed along with the category sets.
                        DblPoleCGArea = GetPoleModuleOverWallPoleArea(curEle, PoleAreaInterElem.colInterYZZ, PoleAreaInterElem.colInterYZL, PoleAreaInterElem.colInterYZQ,
                                                                             PoleAreaInterElem.colInterTWall, PoleAreaInterElem.colInterPole, PoleAreaInterElem.listInterRFQPole, Nothing, False, False, Nothing, ISArrBoard, CGCondition, listAllOverWallPole,
                                                                             DblYZZArea1, DblYZLArea1, DblYZQArea1,
                                                                             DblJsjArea, DblZMArea, colNotSolidModuleProp, DblYZBArea1, PoleAreaInterElem.colInterYZB, DblYZNEQArea1)

                        ' Gets the same listAllOverWallPole variable and the girder set built
                        ' earlier. It supplies the LJY, wall, RFQ girder, board, girder and stairs
                        ' landing areas.
                        Dim listAllOverBoard As List(Of OverObjClass) = Nothing
                        GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, PoleAreaInterElem.colInterBoard, colGirderAll,
                                          PoleAreaInterElem.listInterRFQGirder, PoleAreaInterElem.colInterStairsLanding,
                                          False, False, ISArrBoard, CGCondition, listAllOverWallPole, colLJYParamAll, listAllOverBoard,
                                          DblLJYArea, DblTwallArea, DblRFQGirderArea, DblBoardArea, DblGirderCGArea,
                                          DblStairsLandingArea, colNotSolidModuleProp)

                        ' The gross term matches the solid path, but each deduction here is
                        ' converted from square millimetres before display.
                        calcResult.formula = GetLibStr()(10172) + CTDbl(len / 1000) + "*" + CTDbl((ProDblHeight / 1000)) + "-" + CTDbl(TotalDedectHeight / 1000) + _
                                                                        GetLibStr()(23252) + CTDbl(DblYZZArea1 / 1000 / 1000) + _
                                                                        GetLibStr()(23168) + CTDbl(DblYZLArea1 / 1000 / 1000) + _
                                                                        GetLibStr()(23188) + CTDbl(DblYZQArea1 / 1000 / 1000) + _
                                                                        GetLibStr()(23208) + CTDbl(DblYZNEQArea1 / 1000 / 1000) + _
                                                                        GetLibStr()(23232) + CTDbl(DblYZBArea1 / 1000 / 1000) + _
                                                                        GetLibStr()(4854) + CTDbl(DblJsjArea / 1000 / 1000) + _
                                                                        GetLibStr()(27826) + CTDbl(DblZMArea / 1000 / 1000) + _
                                                                        GetLibStr()(4870) + CTDbl(DblPoleCGArea / 1000 / 1000) + _
                                                                        GetLibStr()(5000) + CTDbl(DblTwallArea / 1000 / 1000) + _
                                                                        GetLibStr()(27762) + CTDbl(DblRFQGirderArea / 1000 / 1000) + _
                                                                        GetLibStr()(13736) + CTDbl(DblGirderCGArea / 1000 / 1000) + _
                                                                        GetLibStr()(4964) + CTDbl(DblLJYArea / 1000 / 1000) + _
                                                                        GetLibStr()(13756) + CTDbl(DblBoardArea / 1000 / 1000) + _
                                                                        GetLibStr()(13778) + CTDbl(DblStairsLandingArea / 1000 / 1000)

                        ' Every term is in square millimetres, so the subtraction is done first
                        ' and only the difference is divided by 1000 twice.
                        calcResult.result = (len * (ProDblHeight - TotalDedectHeight) - _
                                                DblYZZArea1 - _
                                                DblYZLArea1 - _
                                                DblYZQArea1 - _
                                                DblYZNEQArea1 - _
                                                DblYZBArea1 - _
                                                DblJsjArea - _
                                                DblZMArea - _
                                                DblPoleCGArea - _
                                                DblTwallArea - _
                                                DblGirderCGArea - _
                                                DblLJYArea - _
                                                DblBoardArea - _
                                                DblStairsLandingArea - _
                                                DblRFQGirderArea) / 1000 / 1000
                    End If

                    ' This applies only on the IsUD path: in solid split mode the formula gets the
                    ' edit-mode prefix and the count appended. The result is multiplied by the
                    ' Addfloor value set earlier, so 0.44 with an Addfloor of 2 becomes 0.88.
                    If CGSplitMethod.mode = GlobalClass.CalcMethodSolid Then
                        calcResult.formula = PubLangResSourceEditMode + calcResult.formula + GetLibStr()(11406) & Addfloor
                        calcResult.result *= Addfloor
                    End If
                End If
            End If
        End If

        ' Records the deduction check content from the element's faces. This runs after a measured
        ' result, and also when the height does not exceed the threshold or the area mode is
        ' solid.
        GetDedectionsCheckContent(curFaceArr, colNotSolidModuleProp, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
