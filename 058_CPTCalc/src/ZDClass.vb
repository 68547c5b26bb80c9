' Computes the quantity items of one element, curEle, and of the Dc, H and TF elements tied to it,
' writing a formula text and a numeric result for each item. Calc first checks the class and sets
' Height from the element's elevations. It then resets the shared neighbour collections, fills
' them by class code and runs CalcZD. CalcZD gathers solids, faces and parameters once, puts the
' count items in a fixed order and sends each item to a routine that takes a base quantity and
' subtracts the overlaps of each category its rule lists name. Several TF items read totals that
' earlier items left in CalcZD's locals, so the order set by OrderCountItem matters.
Imports Autodesk.Revit.DB
Imports System.Math
Imports CptLib
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports CadLib
Imports RevitLib.RevitDBOClass
Imports System.Windows.Forms
Imports ComponentProper
Imports ReportCommonLib

''' <summary>
''' Besides its own fields, the class reads curEle, m_doc, m_app, CurGraphy and the shared
''' collections such as colZJ and colMtj. Calc rebuilds those collections before each run, so within
''' one Calc run the quantity routines see only the neighbours found for the current element.
''' </summary>
Public Class ZDClass
    Inherits BasicClass
    Public Shared MFno As Integer = 940

    Dim cenPt As PointDouble

    ''' <summary>
    ''' Filled through a ByRef argument of GetDLCTUpDownHeight at the start of Calc and read only to
    ''' derive Height. For example, 2500 and 500 give a Height of 2000.
    ''' </summary>
    Dim upHeight As Integer = 0

    Dim downheight As Integer = 0

    ''' <summary>
    ''' Height is in mm and is set in Calc as upHeight minus downheight.
    ''' </summary>
    Dim Height As Integer = 0
    ''' <summary>
    ''' The volume routine deducts only this list. CalcZDArea and CalcZDBottomArea deduct it
    ''' together with colZD2, so on faces both neighbouring Dlc lists count.
    ''' </summary>
    Dim colZD1 As Collection = Nothing
    ''' <summary>
    ''' InitIntersectComponent replaces it with a new empty collection, so it never keeps elements
    ''' from an earlier Calc run.
    ''' </summary>
    Dim colZD2 As Collection = Nothing
    ''' <summary>
    ''' ColDcInterDc is filled by GetIntersectDc in CalcZD and read by CalcZdDcVol.
    ''' </summary>
    Dim ColDcInterDc As Collection = Nothing

    ''' <summary>
    ''' Passed to IsStander together with zdTfSolid in CalcZD, then handed to CalcDETFVol as the TF
    ''' bottom area. It starts at 0 and holds whatever IsStander leaves in it.
    ''' </summary>
    Dim tfBottomArea As Double = 0
    Dim tfTopArea As Double = 0
    Dim temptfTopArea As Double = 0
    Dim temptfHeight As Double = 0

    ''' <summary>
    ''' Lists the same 24 class codes, in the same order, that GetAllInterElems sorts into
    ''' collections. Slab edges with the two Kjbb codes are handled there separately and do not
    ''' appear here. The array is Public Shared, so it can be read without an instance.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = {ResourceStrCptModel.PublicBriefCodeA, _
                                                   ResourceStrCptModel.PublicBriefCodeZ, _
                                                   ResourceStrCptModel.PublicBriefCodeZ1, _
                                                   ResourceStrCptModel.PublicBriefCodeDh, _
                                                   ResourceStrCptModel.PublicBriefCodeC, _
                                                   ResourceStrCptModel.PublicBriefCodeJCL, _
                                                   ResourceStrCptModel.PublicBriefCodeL, _
                                                   ResourceStrCptModel.PublicBriefCodeKL, _
                                                   ResourceStrCptModel.PublicBriefCodeWKL, _
                                                   ResourceStrCptModel.PublicBriefCodeLL, _
                                                   ResourceStrCptModel.PublicBriefCodeKwqb, _
                                                   ResourceStrCptModel.PublicBriefCodeXJB, _
                                                   ResourceStrCptModel.PublicBriefCodeZR, _
                                                   ResourceStrCptModel.PublicBriefCodeKJ, _
                                                   ResourceStrCptModel.PublicBriefCodeQZ, _
                                                   ResourceStrCptModel.PublicBriefCodeTQ, _
                                                   ResourceStrCptModel.PublicBriefCodeTQ1, _
                                                   ResourceStrCptModel.PublicBriefCodeJ, _
                                                   ResourceStrCptModel.PublicBriefCodeJSJ, _
                                                   ResourceStrCptModel.PublicBriefCodeDc, _
                                                   ResourceStrCptModel.PublicBriefCodeH, _
                                                   ResourceStrCptModel.PublicBriefCodeKwtf, _
                                                   ResourceStrCptModel.PublicBriefCodeTXJC, _
                                                   ResourceStrCptModel.PublicBriefCodeDlc}

    ''' <summary>
    ''' Holds the intersecting elements for each deduction category. Each routine fills only the
    ''' fields its active rules name; the others stay Nothing.
    ''' </summary>
    Private Class ZDInterElem
        ''' <summary>
        ''' In CalcZDVol this list also receives the slab edges. The area routines keep slab edges
        ''' in ColInterSlabEdge instead, and GetIntersectArea joins the two lists before measuring.
        ''' </summary>
        Public ColInterMtj As Collection
        Public ColInterSlabEdge As Collection
        Public ColInterDLJC As Collection
        Public ColInterZD As Collection
        Public ColInterZD1 As Collection
        ''' <summary>
        ''' Only CalcZDArea and CalcZDBottomArea fill this field. GetIntersectArea measures it under
        ''' the same priority as ColInterZD1, while GetIntersectVolume never reads it.
        ''' </summary>
        Public ColInterZD2 As Collection
        ''' <summary>
        ''' GetIntersectVolume reads this list for the hole volume, and GetIntersectArea reads it
        ''' through GetInterAndDiffSolidJSJ. The two paths are switched on by different rules.
        ''' </summary>
        Public ColInterJSJ As Collection
        Public ColInterJCL As Collection
        Public ColInterTXJC As Collection
        ''' <summary>
        ''' Filled from colDc1 by the area routines and read only by GetIntersectArea. The Dc and ZM
        ''' routines use FoundationInterElem instead.
        ''' </summary>
        Public ColInterDC As Collection
        ''' <summary>
        ''' Filled from colZM1 and read only by GetIntersectArea. No volume routine of this class
        ''' fills it.
        ''' </summary>
        Public ColInterZM As Collection
        Public ColInterZJ As Collection
        ''' <summary>
        ''' The lower-case fields from colInterKJZ to colInterXJB are read by both
        ''' GetIntersectVolume and GetIntersectArea. CalcZdZmArea never fills them.
        ''' </summary>
        Public colInterKJZ As Collection
        Public colInterQZ As Collection
        Public colInterGirder As Collection
        Public colInterLL As Collection
        Public colInterTQ As Collection
        Public colInterXJB As Collection
    End Class

    ''' <summary>
    ''' 计算实体工程量
    ''' </summary>
    Private Sub CalcZDVol(ByVal zdSolid As Solid, ByVal isStander As Boolean, ByVal arrRule As ArrayList, ByVal calcItem As String, ByRef calcResult As CalcResult)
        ' Receives element ids from GetIntersectVolume and is read by GetDedectionsCheckContent at
        ' the end. It is created fresh on each call, so ids from one count item do not reach
        ' another.
        Dim col3DCheckId As New Collection
        Dim zdInterElem As ZDInterElem = Nothing
        Dim isDedJsjHole As Boolean = False
        ' Deduction lists are gathered only for the rules in arrRule. With arrRule Nothing or
        ' empty, zdInterElem stays Nothing and GetIntersectVolume returns all zeros, but every
        ' term still appears in the formula.
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then
            zdInterElem = New ZDInterElem
            ' Each rule is tested on its own, so any mix of rules fills just the matching fields.
            ' A rule that is not present leaves its field Nothing.
            If arrRule.Contains(ResourceStrCalcRule.RuleZJKD) Then
                ' FilterIntersectElement takes curEle and one shared collection and returns the
                ' list that GetIntersectVolume then measures. The same True flag is passed for
                ' every category in this routine.
                zdInterElem.ColInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleMTWJJC) Then
                zdInterElem.ColInterMtj = FilterIntersectElement(curEle, colMtj, True)

                ' colSlabEdge is passed unfiltered to AddTwoCollection with ColInterMtj as the
                ' target. Slab edges therefore reach the volume deduction through the Mtj term,
                ' and ColInterSlabEdge is not set in this routine.
                AddTwoCollection(Nothing, colSlabEdge, zdInterElem.ColInterMtj)

            End If

            ' RuleDLJC and RuleTYDLJC select the same list. Either one, or both, gives a single
            ' deduction for the J-class elements held in colDLJC.
            If arrRule.Contains(ResourceStrCalcRule.RuleDLJC) OrElse arrRule.Contains(ResourceStrCalcRule.RuleTYDLJC) Then

                zdInterElem.ColInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            ' Only colZD1, the lower ids, is deducted here, so each Dlc overlap is removed from
            ' one block only.
            If arrRule.Contains(ResourceStrCalcRule.RuleZDWJJSJ) Then

                zdInterElem.ColInterZD1 = FilterIntersectElement(curEle, colZD1, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleKJZSHQT) Then
                zdInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleQZSHQT) Then
                zdInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleGirderSHQT) Then
                zdInterElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleLLSHQT) Then
                zdInterElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleTQSHQT) Then
                zdInterElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleXJBSHQT) Then
                zdInterElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            ' Only this routine reacts to RuleDSDCHCJ. The area, ZM and Dc routines use RuleJSJKD
            ' for the same colJSJ.
            If arrRule.Contains(ResourceStrCalcRule.RuleDSDCHCJ) Then
                isDedJsjHole = True
                zdInterElem.ColInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
        End If

        ' zdSolid is used for the deductions in both branches below. Even a standard shape, whose
        ' base comes from its plan outline, has its overlaps measured on the solid.
        Dim zdGSInfo As VolumeModuleInfo = _
            GetIntersectVolume(zdSolid, isDedJsjHole, zdInterElem, col3DCheckId, calcItem)
        ' Standard shapes use plan area times Height. CalcArea is in mm², so dividing by 1000
        ' twice gives m². For example, 1,200,000 mm² and Height 500 give 1.2 * 0.5 = 0.6 m³.
        If isStander Then
            Dim zdArea As Double = 0.0
            ' Without CurGraphy the plan area stays 0, so the base term is 0 and the formula shows
            ' 0 followed by the deductions.
            If Not IsNothing(CurGraphy) Then
                zdArea = CurGraphy.CalcArea / 1000 / 1000
            End If


            ' The formula is replaced here, as it is in the other branch, so any text calcResult
            ' carried in is lost. The deductions are appended after it below.
            calcResult.formula = CTDbl(zdArea) + "*" + CTDbl(Height / 1000)
            calcResult.result = zdArea * Height / 1000
        Else
            Dim zdModuleV As Double = 0.0
            ' A missing solid leaves the base at 0. GetIntersectVolume also returns zeros in that
            ' case, so the result is 0.
            If Not IsNothing(zdSolid) Then
                ' Solid.Volume is in cubic feet, and 0.3048³ converts it to m³. For example, 10
                ' ft³ is about 0.2832 m³.
                zdModuleV = zdSolid.Volume * 0.3048 * 0.3048 * 0.3048
            End If
            calcResult.formula = CTDbl(zdModuleV)
            calcResult.result = zdModuleV


        End If

        ' Each term in the formula text has a matching term in the result below, in the same
        ' order. Keep both lists in step when adding a category.
        calcResult.formula = calcResult.formula + _
                                                "-" + CTDbl(zdGSInfo.interZJVol) + _
                                                "-" + CTDbl(zdGSInfo.interMtjVol) + _
                                                "-" + CTDbl(zdGSInfo.interDlctVol) + _
                                                "-" + CTDbl(zdGSInfo.interZDVol) + _
                                                 "-" + CTDbl(zdGSInfo.interKJZVol) + _
                                                "-" + CTDbl(zdGSInfo.interQZVol) + _
                                                "-" + CTDbl(zdGSInfo.interGirderVol) + _
                                                "-" + CTDbl(zdGSInfo.interLLVol) + _
                                                "-" + CTDbl(zdGSInfo.interTQVol) + _
                                                "-" + CTDbl(zdGSInfo.interXJBVol) + _
                                                "-" + CTDbl(zdGSInfo.interJsjHoleVol)
        ' The whole deduction sum is subtracted in one step. For example, a base of 0.6 with 0.05
        ' from ZJ and 0.1 from Mtj leaves 0.45.
        calcResult.result = calcResult.result - _
                            (zdGSInfo.interZJVol + _
                            zdGSInfo.interMtjVol + _
                            zdGSInfo.interDlctVol + _
                            zdGSInfo.interZDVol + _
                            zdGSInfo.interKJZVol + _
                            zdGSInfo.interQZVol + _
                            zdGSInfo.interGirderVol + _
                            zdGSInfo.interLLVol + _
                            zdGSInfo.interTQVol + _
                            zdGSInfo.interXJBVol + _
                            zdGSInfo.interJsjHoleVol)

        ' This overload takes the element itself. The area routines pass their face array, and the
        ' ZM and Dc volume routines pass their measured solid.
        GetDedectionsCheckContent(curEle, col3DCheckId, _
                                  ElevationLib.MemoryProperDataClass.CurType, _
                                  calcItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算实体工程量
    ''' </summary>
    Private Sub CalcZDArea(ByVal zdSolid As Solid, ByVal curFaceArr As FaceArray, _
                           ByVal bottomArea As Double, _
                           ByVal isStander As Boolean, ByVal arrRule As ArrayList, _
                           ByVal calcItem As String, ByRef calcResult As CalcResult)
        ' Receives the ids that GetIntersectArea reports and is read by GetDedectionsCheckContent
        ' at the end. It is new on each call.
        Dim col3DCheckId As New Collection
        Dim zdInterElem As ZDInterElem = Nothing

        ' Without rules zdInterElem stays Nothing, GetIntersectArea returns zero for every
        ' category, and the result is the base area alone.
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then
            zdInterElem = New ZDInterElem
            If arrRule.Contains(ResourceStrCalcRule.RuleMTWJJC) Then
                zdInterElem.ColInterMtj = FilterIntersectElement(curEle, colMtj, True)
                ' Here slab edges are filtered against curEle like the Mtj list and kept apart.
                ' GetIntersectArea merges the two before measuring, so both end up in
                ' interMtjModule.
                zdInterElem.ColInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleZJKD) Then
                zdInterElem.ColInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleDLJC) OrElse _
                     arrRule.Contains(ResourceStrCalcRule.RuleTYDLJC) Then

                zdInterElem.ColInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            ' Both Dlc lists are taken. A face covered by a neighbouring Dlc element is therefore
            ' reduced whichever of the two elements has the lower id.
            If arrRule.Contains(ResourceStrCalcRule.RuleZDWJJSJ) Then
                zdInterElem.ColInterZD1 = FilterIntersectElement(curEle, colZD1, True)
                zdInterElem.ColInterZD2 = FilterIntersectElement(curEle, colZD2, True)
            End If
            ' RuleJSJKD controls colJSJ here, where the volume routine uses RuleDSDCHCJ for the
            ' same collection.
            If arrRule.Contains(ResourceStrCalcRule.RuleJSJKD) Then


                zdInterElem.ColInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            ' JCL and TXJC deductions appear only in the face routines and the ZM and Dc routines.
            ' CalcZDVol has no JCL or TXJC term.
            If arrRule.Contains(ResourceStrCalcRule.RuleJCLKD) Then

                zdInterElem.ColInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleKJZSHQT) Then
                zdInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleQZSHQT) Then
                zdInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleGirderSHQT) Then
                zdInterElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleLLSHQT) Then
                zdInterElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleTQSHQT) Then
                zdInterElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleXJBSHQT) Then
                zdInterElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleTXJCKD) OrElse _
                arrRule.Contains(ResourceStrCalcRule.RuleTYTXJC) Then
                zdInterElem.ColInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            ' colDc1 holds every Dc element found near curEle, whether hosted or not, so any of
            ' them can reduce a face here.
            If arrRule.Contains(ResourceStrCalcRule.RuleDCWJJKD) Then

                zdInterElem.ColInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            ' The two ZM rules select the same colZM1 list. CalcZDBottomArea and CalcZdZmArea
            ' react only to RuleZMWJJKD.
            If arrRule.Contains(ResourceStrCalcRule.RuleZMWJJKD) OrElse _
                        arrRule.Contains(ResourceStrCalcRule.RuleTYZMWJJ) Then


                zdInterElem.ColInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If


        ' Deductions are measured on curFaceArr. In the non-standard case these are the same faces
        ' whose areas form the base. In the standard case the base comes from the outline, but
        ' deductions are still taken from these faces.
        Dim zdAreaInfo As VolumeModuleInfo = _
                    GetIntersectArea(zdSolid, curFaceArr, zdInterElem, col3DCheckId, calcItem)

        ' Standard shapes use the plan perimeter in mm times Height in mm. For example, perimeter
        ' 4000 and Height 600 give 4 * 0.6 = 2.4 m².
        If isStander Then
            Dim zdArea As Double = 0.0
            If Not IsNothing(CurGraphy) Then
                ' Without CurGraphy the length stays 0, so only bottomArea and the deductions
                ' remain.
                zdArea = CurGraphy.CalcLen
            End If
            ' The formula text is replaced here, while the non-standard branch appends to what
            ' calcResult already holds.
            calcResult.formula = CTDbl(zdArea / 1000) + "*" + CTDbl(Height / 1000)
            calcResult.result = zdArea / 1000 * Height / 1000
        Else
            ' Summed in m² over the faces whose normal is not straight down. Faces pointing up are
            ' still counted when the caller includes them.
            Dim totalGYArea As Double = 0
            ' With no faces, the result keeps its incoming value, and only bottomArea and the
            ' deductions are applied.
            If Not IsNothing(curFaceArr) AndAlso curFaceArr.Size > 0 Then

                ' For example, four side faces of 10 ft² each give 40 * 0.0929, or about 3.716 m².
                For Each iFace As Face In curFaceArr
                    ' Downward faces are skipped because their area comes in separately as
                    ' bottomArea. Summing them here as well would count the bottom twice.
                    If Not (Abs(iFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < Precision) Then
                        ' Face.Area is in square feet, and 0.3048² converts it to m².
                        totalGYArea = totalGYArea + iFace.Area * 0.3048 * 0.3048
                    End If

                Next

                ' The text is appended to any formula calcResult holds, but the result on the next
                ' line is assigned. When calcResult arrives non-empty, the text and the number
                ' follow different rules.
                calcResult.formula = calcResult.formula + "+" + CTDbl(totalGYArea)
                calcResult.result = totalGYArea
            End If




        End If

        ' The bottom term is always written, even when the caller passes 0. Of the callers in
        ' CalcZD, only CountItemXCD passes a non-zero value, zdModuleBottomArea.
        calcResult.formula = calcResult.formula + _
                                    "+" + CTDbl(bottomArea)

        ' bottomArea is already in m², as summed in GetZDModuleFaces.
        calcResult.result = calcResult.result + bottomArea

        ' The terms follow the priority numbers 1 to 15 used in GetIntersectArea, with ZD covering
        ' both lists that share priority 4.
        calcResult.formula = calcResult.formula + _
                                    "-" + CTDbl(zdAreaInfo.interZJModule) + _
                                    "-" + CTDbl(zdAreaInfo.interMtjModule) + _
                                    "-" + CTDbl(zdAreaInfo.interDlctModule) + _
                                    "-" + CTDbl(zdAreaInfo.interZDModule) + _
                                    "-" + CTDbl(zdAreaInfo.interJsjModule) + _
                                    "-" + CTDbl(zdAreaInfo.interJCLModule) + _
                                    "-" + CTDbl(zdAreaInfo.interTXJCModule) + _
                                    "-" + CTDbl(zdAreaInfo.interKJZModule) + _
                                    "-" + CTDbl(zdAreaInfo.interQZModule) + _
                                    "-" + CTDbl(zdAreaInfo.interGirderModule) + _
                                    "-" + CTDbl(zdAreaInfo.interLLModule) + _
                                    "-" + CTDbl(zdAreaInfo.interTQModule) + _
                                    "-" + CTDbl(zdAreaInfo.interXJBModule) + _
                                    "-" + CTDbl(zdAreaInfo.interDcModule) + _
                                    "-" + CTDbl(zdAreaInfo.interZMModule)

        ' For example, side faces of 3.716 m² plus a bottomArea of 1.0 m², minus 0.2 m² of Mtj
        ' overlap, give 4.516 m².
        calcResult.result = calcResult.result - _
                            (zdAreaInfo.interZJModule + _
                            zdAreaInfo.interMtjModule + _
                            zdAreaInfo.interDlctModule + _
                            zdAreaInfo.interZDModule + _
                            zdAreaInfo.interJsjModule + _
                            zdAreaInfo.interJCLModule + _
                            zdAreaInfo.interTXJCModule + _
                            zdAreaInfo.interKJZModule + _
                            zdAreaInfo.interQZModule + _
                            zdAreaInfo.interGirderModule + _
                            zdAreaInfo.interLLModule + _
                            zdAreaInfo.interTQModule + _
                            zdAreaInfo.interXJBModule + _
                            zdAreaInfo.interDcModule + _
                            zdAreaInfo.interZMModule)
        ' This overload takes the face array, the same faces GetIntersectArea measured.
        GetDedectionsCheckContent(curFaceArr, col3DCheckId, _
                                  ElevationLib.MemoryProperDataClass.CurType, _
                                  calcItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算实体工程量
    ''' </summary>
    Private Sub CalcZdZmVol(ByVal colCurZmElem As Collection, ByVal zmHeight As Integer, _
                           ByVal arrRule As ArrayList, _
                           ByVal calcItem As String, ByRef calcResult As CalcResult)
        ' Returns without touching calcResult when there is nothing to calculate. The callers
        ' still add the result.
        If IsNothing(colCurZmElem) OrElse colCurZmElem.Count = 0 Then
            Exit Sub
        End If
        Dim col3DCheckId As New Collection
        Dim zmUnionSolid As Solid = Nothing
        Dim colInterZM As Collection = Nothing
        ' This local colInterZM is unrelated to CalcZD's variable of the same name. It is filled
        ' from colZM1 using GetIntersectZm's host, elevation and plan tests. It is built before
        ' the rules are read but is used only when RuleZMWJJKD is present.
        Call GetIntersectZm(curEle, colZM1, colInterZM)
        ' All ZM elements of this block are merged into one solid, starting from the first, so the
        ' deductions are measured once against the union.
        zmUnionSolid = Intersect.GetUnionSolid(colCurZmElem.Item(1), colCurZmElem)
        Dim interElem As FoundationInterElem = Nothing
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then
            interElem = New FoundationInterElem
            If arrRule.Contains(ResourceStrCalcRule.RuleMTWJJC) Then
                ' FilterZMIntersectElement tests candidates against the whole group colCurZmElem,
                ' not against curEle, so the deductions belong to the group being measured.
                interElem.colInterMtj = FilterZMIntersectElement(colCurZmElem, colMtj)
                interElem.colInterSlabEdge = FilterZMIntersectElement(colCurZmElem, colSlabEdge)
            End If

            If arrRule.Contains(ResourceStrCalcRule.RuleDLJC) OrElse _
                    arrRule.Contains(ResourceStrCalcRule.RuleTYDLJC) Then
                interElem.colInterDLJC = FilterZMIntersectElement(colCurZmElem, colDLJC)
            End If

            If arrRule.Contains(ResourceStrCalcRule.RuleZDWJJSJ) Then
                ' Uses colZD, which holds every Dlc neighbour regardless of id, unlike CalcZDVol,
                ' which uses colZD1.
                interElem.colInterZD = FilterZMIntersectElement(colCurZmElem, colZD)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleJSJKD) Then
                interElem.colInterJSJ = FilterZMIntersectElement(colCurZmElem, colJSJ)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleJCLKD) Then
                interElem.colInterJCL = FilterZMIntersectElement(colCurZmElem, colJCL)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleTXJCKD) OrElse _
                        arrRule.Contains(ResourceStrCalcRule.RuleTYTXJC) Then
                interElem.colInterTXJC = FilterZMIntersectElement(colCurZmElem, colTXJC)
            End If


            If arrRule.Contains(ResourceStrCalcRule.RuleDCWJJKD) Then
                ' Takes colDc1, which holds all Dc neighbours, while CalcZdDcVol takes
                ' ColDcInterDc for the same rule.
                interElem.colInterDC1 = FilterZMIntersectElement(colCurZmElem, colDc1)
            End If

            ' This rule takes the whole colInterZM found above rather than a filtered list.
            If arrRule.Contains(ResourceStrCalcRule.RuleZMWJJKD) Then

                interElem.colInterZM1 = colInterZM
            End If

        End If
        ' The union solid is measured only for deductions. Its own volume is not used as the base,
        ' which comes from GetZMFormula instead.
        Dim zmHoleSubModuleInfo As VolumeModuleInfo = GetDCAndZMSubVol(zmUnionSolid, interElem, _
                                                                       col3DCheckId, calcItem)
        Dim totalHoleModule As Double = 0.0
        ' GetZMFormula must run before the result line because it fills totalHoleModule through
        ' its ByRef argument. The formula text starts with the text it returns.
        calcResult.formula = GetZMFormula(colCurZmElem, totalHoleModule) + _
                            "*" + CTDbl(zmHeight / 1000) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interMtjVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interDlctVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interZDVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interJsjVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interJCLVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interTXJCVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interDcVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interZMVol)

        ' totalHoleModule is multiplied by zmHeight in mm and divided by 1000³, so it is taken as
        ' mm². For example, 2,000,000 * 300 / 1e9 gives 0.6 m³.
        calcResult.result = totalHoleModule * zmHeight / 1000 / 1000 / 1000 _
                            - (zmHoleSubModuleInfo.interMtjVol _
                            + zmHoleSubModuleInfo.interDlctVol _
                            + zmHoleSubModuleInfo.interZDVol _
                            + zmHoleSubModuleInfo.interJsjVol _
                            + zmHoleSubModuleInfo.interJCLVol _
                            + zmHoleSubModuleInfo.interTXJCVol _
                            + zmHoleSubModuleInfo.interDcVol _
                            + zmHoleSubModuleInfo.interZMVol)

        ' The union solid goes to GetDedectionsCheckContent, matching what GetDCAndZMSubVol
        ' measured.
        GetDedectionsCheckContent(zmUnionSolid, col3DCheckId, _
                                  ElevationLib.MemoryProperDataClass.CurType, _
                                  calcItem, calcResult)
    End Sub

    ''' <summary>
    ''' Works like CalcZDArea, except that every face in curFaceArr counts, downward faces included,
    ''' no bottom term is added, and fewer deduction categories apply.
    ''' </summary>
    Private Sub CalcZdZmArea(ByVal zdSolid As Solid, ByVal curFaceArr As FaceArray, _
                          ByVal isStander As Boolean, ByVal arrRule As ArrayList, _
                           ByVal calcItem As String, ByRef calcResult As CalcResult)
        Dim zdInterElem As ZDInterElem = Nothing
        Dim col3DCheckId As New Collection
        ' Without rules every deduction total stays 0, and the result is the face sum or the
        ' standard outline base alone.
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then
            zdInterElem = New ZDInterElem
            If arrRule.Contains(ResourceStrCalcRule.RuleMTWJJC) Then
                zdInterElem.ColInterMtj = FilterIntersectElement(curEle, colMtj, True)
                zdInterElem.ColInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleDLJC) OrElse _
                     arrRule.Contains(ResourceStrCalcRule.RuleTYDLJC) Then

                zdInterElem.ColInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleZDWJJSJ) Then

                ' Here ColInterZD1 takes all of colZD, not only the lower ids.
                zdInterElem.ColInterZD1 = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleJSJKD) Then


                zdInterElem.ColInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleJCLKD) Then

                zdInterElem.ColInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleTXJCKD) OrElse _
                                    arrRule.Contains(ResourceStrCalcRule.RuleTYTXJC) Then
                zdInterElem.ColInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleDCWJJKD) Then

                zdInterElem.ColInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            ' Only RuleZMWJJKD is tested here. RuleTYZMWJJ, which CalcZDArea also accepts, has no
            ' effect on this item.
            If arrRule.Contains(ResourceStrCalcRule.RuleZMWJJKD) Then

                zdInterElem.ColInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If
        Dim zdAreaInfo As VolumeModuleInfo = _
                          GetIntersectArea(zdSolid, curFaceArr, zdInterElem, col3DCheckId, calcItem)
        If isStander Then
            Dim zdArea As Double = 0.0
            If Not IsNothing(CurGraphy) Then
                ' Standard shapes use outline length times Height, the same base that CalcZDArea
                ' uses for them.
                zdArea = CurGraphy.CalcLen
            End If
            calcResult.formula = CTDbl(zdArea / 1000) + "*" + CTDbl(Height / 1000)
            calcResult.result = zdArea / 1000 * Height / 1000
        Else
            Dim totalGYArea As Double = 0
            If Not IsNothing(curFaceArr) AndAlso curFaceArr.Size > 0 Then
                ' CalcZD passes bottomFaceArr, which holds the faces that are neither straight up
                ' nor straight down. Summing every face here therefore still leaves out the top
                ' and the bottom.
                For Each iFace As Face In curFaceArr
                    totalGYArea = totalGYArea + iFace.Area * 0.3048 * 0.3048
                Next
                calcResult.formula = calcResult.formula + "+" + CTDbl(totalGYArea)
                calcResult.result = totalGYArea
            End If

        End If


        ' Only eight of the fifteen category totals are used here. The ZJ, KJZ, QZ, Girder, LL, TQ
        ' and XJB lists are never filled by this routine.
        calcResult.formula = calcResult.formula + _
                                    "-" + CTDbl(zdAreaInfo.interMtjModule) + _
                                    "-" + CTDbl(zdAreaInfo.interDlctModule) + _
                                    "-" + CTDbl(zdAreaInfo.interZDModule) + _
                                    "-" + CTDbl(zdAreaInfo.interJsjModule) + _
                                    "-" + CTDbl(zdAreaInfo.interJCLModule) + _
                                     "-" + CTDbl(zdAreaInfo.interTXJCModule) + _
                                    "-" + CTDbl(zdAreaInfo.interDcModule) + _
                                    "-" + CTDbl(zdAreaInfo.interZMModule)
        ' For example, a face sum of 5.0 m² with 0.3 from Mtj and 0.2 from ZM gives 4.5 m².
        calcResult.result = calcResult.result - _
                            (zdAreaInfo.interMtjModule + _
                            zdAreaInfo.interDlctModule + _
                            zdAreaInfo.interZDModule + _
                            zdAreaInfo.interJsjModule + _
                            zdAreaInfo.interJCLModule + _
                             zdAreaInfo.interTXJCModule + _
                            zdAreaInfo.interDcModule + _
                            zdAreaInfo.interZMModule)

        ' Passes the same face array that GetIntersectArea measured.
        GetDedectionsCheckContent(curFaceArr, col3DCheckId, _
                                  ElevationLib.MemoryProperDataClass.CurType, _
                                  calcItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算底面积
    ''' </summary>
    Private Sub CalcZDBottomArea(ByVal zdSolid As Solid, ByVal curBottomFaceArr As FaceArray, _
                               ByVal isStander As Boolean, ByVal arrRule As ArrayList, _
                               ByVal calcItem As String, ByRef calcResult As CalcResult)
        Dim col3DCheckId As New Collection
        Dim zdInterElem As ZDInterElem = Nothing
        ' Fills the same categories as CalcZDArea, except that only RuleZMWJJKD selects the ZM
        ' list.
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then
            zdInterElem = New ZDInterElem
            If arrRule.Contains(ResourceStrCalcRule.RuleMTWJJC) Then
                zdInterElem.ColInterMtj = FilterIntersectElement(curEle, colMtj, True)
                zdInterElem.ColInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleZJKD) Then
                zdInterElem.ColInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleDLJC) OrElse _
                     arrRule.Contains(ResourceStrCalcRule.RuleTYDLJC) Then

                zdInterElem.ColInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleZDWJJSJ) Then

                zdInterElem.ColInterZD1 = FilterIntersectElement(curEle, colZD1, True)
                ' Both Dlc lists take part, as in CalcZDArea, so any neighbouring Dlc element
                ' covering a bottom face deducts from it.
                zdInterElem.ColInterZD2 = FilterIntersectElement(curEle, colZD2, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleJSJKD) Then


                zdInterElem.ColInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleJCLKD) Then

                zdInterElem.ColInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleTXJCKD) OrElse _
               arrRule.Contains(ResourceStrCalcRule.RuleTYTXJC) Then
                zdInterElem.ColInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleKJZSHQT) Then
                zdInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleQZSHQT) Then
                zdInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleGirderSHQT) Then
                zdInterElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleLLSHQT) Then
                zdInterElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleTQSHQT) Then
                zdInterElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleXJBSHQT) Then
                zdInterElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleDCWJJKD) Then

                zdInterElem.ColInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleZMWJJKD) Then

                zdInterElem.ColInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If

        ' curBottomFaceArr holds only downward planar faces, so GetIntersectArea projects each one
        ' flat as it lies, without local axes.
        Dim zdAreaInfo As VolumeModuleInfo = _
                   GetIntersectArea(zdSolid, curBottomFaceArr, zdInterElem, col3DCheckId, calcItem)

        Dim totalBottomArea As Double = 0.0
        ' With no faces, the result keeps its incoming value before the deductions are applied.
        If Not IsNothing(curBottomFaceArr) AndAlso curBottomFaceArr.Size > 0 Then

            ' No normal test is needed, because CalcZD passes curMJFaceArr, which GetZDModuleFaces
            ' fills with downward faces only. For example, one face of 10.764 ft² gives about 1.0
            ' m².
            For Each iFace As Face In curBottomFaceArr
                totalBottomArea = totalBottomArea + iFace.Area * 0.3048 * 0.3048

            Next

            calcResult.formula = calcResult.formula + "+" + CTDbl(totalBottomArea)

            calcResult.result = totalBottomArea
        End If
        ' All fifteen category totals are listed here, in priority order, with ZD covering both
        ' priority-4 lists.
        calcResult.formula = calcResult.formula + _
                                    "-" + CTDbl(zdAreaInfo.interZJModule) + _
                                    "-" + CTDbl(zdAreaInfo.interMtjModule) + _
                                    "-" + CTDbl(zdAreaInfo.interDlctModule) + _
                                    "-" + CTDbl(zdAreaInfo.interZDModule) + _
                                    "-" + CTDbl(zdAreaInfo.interJsjModule) + _
                                    "-" + CTDbl(zdAreaInfo.interJCLModule) + _
                                    "-" + CTDbl(zdAreaInfo.interTXJCModule) + _
                                    "-" + CTDbl(zdAreaInfo.interKJZModule) + _
                                    "-" + CTDbl(zdAreaInfo.interQZModule) + _
                                    "-" + CTDbl(zdAreaInfo.interGirderModule) + _
                                    "-" + CTDbl(zdAreaInfo.interLLModule) + _
                                    "-" + CTDbl(zdAreaInfo.interTQModule) + _
                                    "-" + CTDbl(zdAreaInfo.interXJBModule) + _
                                    "-" + CTDbl(zdAreaInfo.interDcModule) + _
                                    "-" + CTDbl(zdAreaInfo.interZMModule)

        ' For example, a bottom of 2.0 m² with 0.25 m² under a J element and 0.1 m² under a Dc
        ' element leaves 1.65 m².
        calcResult.result = calcResult.result - _
                            (zdAreaInfo.interZJModule + _
                            zdAreaInfo.interMtjModule + _
                            zdAreaInfo.interDlctModule + _
                            zdAreaInfo.interZDModule + _
                            zdAreaInfo.interJsjModule + _
                            zdAreaInfo.interJCLModule + _
                            zdAreaInfo.interTXJCModule + _
                            zdAreaInfo.interKJZModule + _
                            zdAreaInfo.interQZModule + _
                            zdAreaInfo.interGirderModule + _
                            zdAreaInfo.interLLModule + _
                            zdAreaInfo.interTQModule + _
                            zdAreaInfo.interXJBModule + _
                            zdAreaInfo.interDcModule + _
                            zdAreaInfo.interZMModule)

        ' Passes the downward faces that were summed and measured above.
        GetDedectionsCheckContent(curBottomFaceArr, col3DCheckId, _
                                  ElevationLib.MemoryProperDataClass.CurType, _
                                  calcItem, calcResult)
    End Sub

    ''' <summary>
    ''' Computes one area for a band XSHeight mm high along the part of the plan outline covered by
    ''' crossing C-class elements. ZJ and JCL lengths that cover the full band are taken off before
    ''' multiplying by the height, and partial JCL cover is subtracted as area. CountItemFSXS calls
    ''' it once for each distinct height value and stores copies of the result.
    ''' </summary>
    Public Sub CalcZdFSXS(ByVal XSHeight As Double, _
                     ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, _
                     ByVal countItem As String)
        ' interElem is always constructed, so the field reads below need no null check. Its fields
        ' stay Nothing unless a rule names them. colJCL and colZJ are passed unfiltered because
        ' GetFSXSPerimeterByEntity does its own plan overlap test.
        Dim interElem As New FoundationInterElem
        ' Without rules the fields of interElem stay Nothing. GetFSXSPerimeterByEntity then gets
        ' no ZJ or JCL list, and only the covered perimeter counts.
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then
            ' The instance from the declaration is replaced by another empty one. Either way,
            ' every field starts Nothing.
            interElem = New FoundationInterElem
            If arrRule.Contains(ResourceStrCalcRule.RuleJCLKD) Then
                interElem.colInterJCL = colJCL
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleZJKD) Then
                interElem.colInterZJ = colZJ
            End If


        End If
        ' Each of these starts at 0 on every call. This matters because GetFSXSPerimeterByEntity
        ' only adds to these outputs.
        Dim XSTotalLen As Double = 0
        Dim XSGBLen As Double = 0
        Dim XSArea As Double = 0
        ' By position, XSGBLen receives zjLen, XSTotalLen receives jclLen and XSArea receives
        ' jclArea.
        Dim zdPerimeter As Double = GetFSXSPerimeterByEntity(curEle, CurGraphy, _
                            XSHeight, colMtj, _
                            interElem.colInterZJ, interElem.colInterJCL, _
                            XSGBLen, XSTotalLen, XSArea)
        ' With no perimeter, calcResult is left exactly as it was passed in.
        If zdPerimeter > 0 Then
            ' The formula is replaced, not appended. calcResult keeps its remark and
            ' characteristic.
            calcResult.formula = CTDbl(zdPerimeter / 1000) + _
                                "-" + CTDbl(XSGBLen / 1000) + _
                                "-" + CTDbl(XSTotalLen / 1000) + _
                                "*" + CTDbl(XSHeight / 1000) + _
                                "-" + CTDbl(XSArea / 1000 / 1000)
            ' All inputs are in mm, or mm² for XSArea. For example, perimeter 4000, zjLen 400,
            ' jclLen 600, XSHeight 500 and jclArea 100,000 give 3 * 0.5 - 0.1 = 1.4 m².
            calcResult.result = (zdPerimeter - XSTotalLen - XSGBLen) / 1000 * XSHeight / 1000 _
                                - XSArea / 1000 / 1000
        End If
    End Sub

    ''' <summary>
    ''' Computes the Dc area item for the Dc group of curEle. For a single element whose dedicated
    ''' solid can be built, the base is faceBottomArea times dcPly. Otherwise the base is the face
    ''' sum of the union solid. The overlaps that GetDCIntersectModule finds on the same faces are
    ''' then subtracted.
    ''' </summary>
    Private Sub CalcZdDcArea(ByVal colCurDcElem As Collection, ByVal dcButtonArea As Double, _
                             ByVal dcPly As Double, _
                             ByVal arrRule As ArrayList, ByVal calcItem As String, _
                             ByRef calcResult As CalcResult)

        ' This solid provides both the faces and the overlaps. It comes from CreateDCSolid for a
        ' single element when possible, and from the union of the group otherwise.
        Dim dcHebing As Solid = Nothing
        Dim dcBottomFaceArr As FaceArray = Nothing
        Dim faceBottomArea As Double = 0
        ' colCurDcElem must hold at least one element; CalcZD checks this before calling.
        If colCurDcElem.Count = 1 Then
            ' A single Dc element first tries a dedicated solid of thickness dcPly, which also
            ' yields faceBottomArea. If that fails, the union solid is used and faceBottomArea
            ' stays 0.
            dcHebing = CreateDCSolid(m_doc, m_app, colCurDcElem.Item(1), dcPly)
            If IsNothing(dcHebing) Then
                dcHebing = Intersect.GetUnionSolid(colCurDcElem.Item(1), colCurDcElem)
                ' GetNeedCalcModuleFace chooses which faces of the union count. Both the base sum
                ' and the deductions use its choice.
                dcBottomFaceArr = GetNeedCalcModuleFace(dcHebing)
            Else
                ' GetDCModuleFace works with dcButtonArea and returns the faces, plus
                ' faceBottomArea through its last argument.
                dcBottomFaceArr = _
                    GetDCModuleFace(colCurDcElem.Item(1), dcHebing, dcButtonArea, faceBottomArea)
            End If
        Else
            dcHebing = Intersect.GetUnionSolid(colCurDcElem.Item(1), colCurDcElem)
            dcBottomFaceArr = GetNeedCalcModuleFace(dcHebing)
        End If
        ' Receives the ids that GetDCIntersectModule reports, for GetDedectionsCheckContent at the
        ' end.
        Dim interCol As New Collection
        Dim interElem As FoundationInterElem = Nothing
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then
            interElem = New FoundationInterElem
            ' RuleDCZJKD, not RuleZJKD, controls the ZJ deduction for Dc items.
            If arrRule.Contains(ResourceStrCalcRule.RuleDCZJKD) Then
                ' FilterZMIntersectElement tests candidates against the whole Dc group, not
                ' against curEle.
                interElem.colInterZJ = FilterZMIntersectElement(colCurDcElem, colZJ)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleMTWJJC) Then
                interElem.colInterMtj = FilterZMIntersectElement(colCurDcElem, colMtj)
                interElem.colInterSlabEdge = FilterZMIntersectElement(colCurDcElem, colSlabEdge)
            End If

            If arrRule.Contains(ResourceStrCalcRule.RuleDLJC) OrElse _
                arrRule.Contains(ResourceStrCalcRule.RuleTYDLJC) Then
                interElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If

            If arrRule.Contains(ResourceStrCalcRule.RuleZDWJJSJ) Then
                ' colZD holds every Dlc neighbour, whatever its id.
                interElem.colInterZD = FilterZMIntersectElement(colCurDcElem, colZD)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleJSJKD) Then
                interElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleJCLKD) Then
                interElem.colInterJCL = FilterZMIntersectElement(colCurDcElem, colJCL)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleTXJCKD) OrElse _
                        arrRule.Contains(ResourceStrCalcRule.RuleTYTXJC) Then
                interElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If


            If arrRule.Contains(ResourceStrCalcRule.RuleDCWJJKD) Then
                interElem.colInterDC1 = FilterZMIntersectElement(colCurDcElem, colDc1)
            End If

            If arrRule.Contains(ResourceStrCalcRule.RuleZMWJJKD) Then
                interElem.colInterZM1 = FilterZMIntersectElement(colCurDcElem, colZM1)
            End If
        End If
        ' dcHebing and dcBottomFaceArr are the same pair used for the base, so deductions are
        ' measured on the faces that were chosen.
        Dim dcModuleInfo As VolumeModuleInfo = _
                        GetDCIntersectModule(dcHebing, dcBottomFaceArr, interElem, interCol, calcItem)
        ' For a single element, the base term is faceBottomArea/1000 times dcPly/1000; for
        ' example, 6000 and 100 give 6 * 0.1 = 0.6. With several elements, the base term is the
        ' summed area of the chosen faces in m².
        If colCurDcElem.Count = 1 Then

            calcResult.formula = CTDbl(faceBottomArea / 1000) + _
                                  "*" + CTDbl(dcPly / 1000)
            calcResult.result = faceBottomArea / 1000 * dcPly / 1000

        Else
            Dim dcBottomArea As Double = 0
            If Not IsNothing(dcBottomFaceArr) AndAlso dcBottomFaceArr.Size > 0 Then

                For Each iFace As Face In dcBottomFaceArr

                    ' For example, two faces of 20 ft² and 12 ft² give 32 * 0.0929, or about 2.973
                    ' m².
                    dcBottomArea = dcBottomArea + iFace.Area * 0.3048 * 0.3048
                Next

            End If

            calcResult.formula = CTDbl(dcBottomArea)


            calcResult.result = dcBottomArea
        End If

        ' The deductions are appended to the base text written above, which replaced any earlier
        ' formula.
        calcResult.formula = calcResult.formula + _
                                    "-" + CTDbl(dcModuleInfo.interZJModule) + _
                                    "-" + CTDbl(dcModuleInfo.interMtjModule) + _
                                    "-" + CTDbl(dcModuleInfo.interDlctModule) + _
                                    "-" + CTDbl(dcModuleInfo.interZDModule) + _
                                    "-" + CTDbl(dcModuleInfo.interJsjModule) + _
                                    "-" + CTDbl(dcModuleInfo.interJCLModule) + _
                                    "-" + CTDbl(dcModuleInfo.interTXJCModule) + _
                                    "-" + CTDbl(dcModuleInfo.interDcModule) + _
                                     "-" + CTDbl(dcModuleInfo.interZMModule)
        ' For example, a base of 0.6 with 0.05 under ZJ elements and 0.02 under an H element gives
        ' 0.53.
        calcResult.result = calcResult.result - _
                            (dcModuleInfo.interZJModule + _
                            dcModuleInfo.interMtjModule + _
                            dcModuleInfo.interDlctModule + _
                            dcModuleInfo.interZDModule + _
                            dcModuleInfo.interJsjModule + _
                            dcModuleInfo.interJCLModule + _
                            dcModuleInfo.interTXJCModule + _
                            dcModuleInfo.interDcModule + _
                            dcModuleInfo.interZMModule)

        ' The face array goes to the check, matching what GetDCIntersectModule measured.
        GetDedectionsCheckContent(dcBottomFaceArr, interCol, ElevationLib.MemoryProperDataClass.CurType, calcItem, calcResult)
    End Sub

    ''' <summary>
    ''' Computes the Dc volume for the group as dcButtonArea times dcPly, minus the overlaps that
    ''' GetDCAndZMSubVol finds on the union solid. CountItemBGTJ and CountItemDCTJ both call it with
    ''' the same arguments, so they differ only in the TQD remark that CountItemBGTJ adds.
    ''' </summary>
    Private Sub CalcZdDcVol(ByVal colCurDcElem As Collection, ByVal dcButtonArea As Double, _
                             ByVal dcPly As Double, _
                             ByVal arrRule As ArrayList, ByVal calcItem As String, _
                             ByRef calcResult As CalcResult)

        ' Deductions are measured against the union of all Dc elements, while the base volume
        ' comes from dcButtonArea.
        Dim dcHebing As Solid = Intersect.GetUnionSolid(colCurDcElem.Item(1), colCurDcElem)
        ' Receives the ids reported by GetDCAndZMSubVol for the check at the end.
        Dim interCol As New Collection
        Dim interElem As FoundationInterElem = Nothing
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then
            interElem = New FoundationInterElem
            If arrRule.Contains(ResourceStrCalcRule.RuleDCZJKD) Then
                interElem.colInterZJ = FilterZMIntersectElement(colCurDcElem, colZJ)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleMTWJJC) Then
                interElem.colInterMtj = FilterZMIntersectElement(colCurDcElem, colMtj)
                interElem.colInterSlabEdge = FilterZMIntersectElement(colCurDcElem, colSlabEdge)
            End If

            If arrRule.Contains(ResourceStrCalcRule.RuleDLJC) OrElse _
                arrRule.Contains(ResourceStrCalcRule.RuleTYDLJC) Then

                interElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleZDWJJSJ) Then
                interElem.colInterZD = FilterZMIntersectElement(colCurDcElem, colZD)
            End If

            If arrRule.Contains(ResourceStrCalcRule.RuleJSJKD) Then

                interElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleJCLKD) Then
                interElem.colInterJCL = FilterZMIntersectElement(colCurDcElem, colJCL)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleTXJCKD) OrElse _
                            arrRule.Contains(ResourceStrCalcRule.RuleTYTXJC) Then
                interElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleDCWJJKD) Then

                ' This rule reads ColDcInterDc, which GetIntersectDc fills in CalcZD, rather than
                ' colDc1 as the area routine does.
                interElem.colInterDC1 = FilterZMIntersectElement(colCurDcElem, ColDcInterDc)
            End If
            If arrRule.Contains(ResourceStrCalcRule.RuleZMWJJKD) Then

                interElem.colInterZM1 = FilterZMIntersectElement(colCurDcElem, colZM1)
            End If
        End If
        ' Unlike the area routine, this routine uses the union solid even for a single Dc element.
        ' CreateDCSolid is not tried here.
        Dim zmHoleSubModuleInfo As VolumeModuleInfo = GetDCAndZMSubVol(dcHebing, interElem, _
                                                                       interCol, calcItem)

        ' dcButtonArea is in mm² and dcPly in mm. For example, 4,000,000 mm² and 100 mm give 4 *
        ' 0.1 = 0.4 m³.
        calcResult.formula = CTDbl(dcButtonArea / 1000 / 1000) + _
                            "*" + CTDbl(dcPly / 1000) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interZJVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interMtjVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interDlctVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interZDVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interJsjVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interJCLVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interTXJCVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interDcVol) + _
                            "-" + CTDbl(zmHoleSubModuleInfo.interZMVol)

        ' For example, a base of 0.4 m³ with 0.02 m³ of overlap under a J element gives 0.38 m³.
        calcResult.result = dcButtonArea / 1000 / 1000 * dcPly / 1000 _
                            - (zmHoleSubModuleInfo.interZJVol _
                            + zmHoleSubModuleInfo.interMtjVol _
                            + zmHoleSubModuleInfo.interDlctVol _
                            + zmHoleSubModuleInfo.interZDVol _
                            + zmHoleSubModuleInfo.interJsjVol _
                            + zmHoleSubModuleInfo.interJCLVol _
                            + zmHoleSubModuleInfo.interTXJCVol _
                            + zmHoleSubModuleInfo.interDcVol _
                            + zmHoleSubModuleInfo.interZMVol)
        ' The union solid goes to the check, matching what GetDCAndZMSubVol measured.
        GetDedectionsCheckContent(dcHebing, interCol, ElevationLib.MemoryProperDataClass.CurType, calcItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算所有的构件
    ''' </summary>
    Public Overrides Sub Calc()
        ' When ClassifyError returns True, the run stops before any collection is rebuilt. Nothing
        ' is computed or passed on for this element.
        If ClassifyError(curEle, curValue.cptClass) Then
            Exit Sub
        End If

        SetPosValue(True)
        ' upHeight and downheight are filled through ByRef arguments. Height is derived from them
        ' on the next line.
        ElevationLib.MemoryProperDataClass.GetDLCTUpDownHeight(m_doc, m_app, curEle, upHeight, downheight)
        ' Height is in mm and is read by the standard-shape formulas, so it must be set before
        ' CalcZD runs.
        Height = upHeight - downheight
        ' The collections must be reset before GetAllInterElems adds to them; otherwise they keep
        ' whatever they held before.
        InitIntersectComponent()

        ' Sorting happens once per Calc call, and every count item in CalcZD then reads the same
        ' collections.
        GetAllInterElems(curEle.Document, curEle)

        CalcZD()

    End Sub

    ''' <summary>
    ''' Builds every count item for curEle. Each item gets calcResult for resultColl and
    ''' calcEnterpriseResult for enterpriseResult, keyed by the item name. OrderCountItem removes
    ''' repeated names, so no key is added twice.
    ''' </summary>
    Private Sub CalcZD()
        ' IsStander decides once, for all items, whether the plan-outline formulas replace the
        ' solid and face measurements.
        Dim isZDStander As Boolean = False
        isZDStander = IsStander(curEle, 0, Nothing, Nothing)

        '得到构件的实体
        Dim zdSolid As Solid = GetZDSolid(curEle)

        Dim bottomFaceArr As FaceArray = Nothing
        ' Both arrays must exist before GetZDModuleFaces runs, because it appends to them rather
        ' than creating them.
        Dim curMJFaceArr As FaceArray = New FaceArray
        Dim curMTFaceArr As FaceArray = New FaceArray
        ' Starts at 0 because GetZDModuleFaces only adds to it.
        Dim zdModuleBottomArea As Double = 0.0
        ' The returned array, kept here as bottomFaceArr, holds the side faces only. curMJFaceArr
        ' receives the downward planar faces. curMTFaceArr receives every face except the upward
        ' planar ones. zdModuleBottomArea is the area of the downward faces in m².
        bottomFaceArr = GetZDModuleFaces(curEle, curMJFaceArr, curMTFaceArr, zdModuleBottomArea)

        Dim dcPly As Integer = 0
        Dim colDc As Collection = Nothing
        ' Fills dcPly and the Dc group colDc. colDc may stay Nothing or empty, and then the Dc
        ' items below are skipped.
        GetFoundationDcParam(curEle, dcPly, colDc)
        Dim dcButtonArea As Double = 0
        If Not IsNothing(colDc) AndAlso colDc.Count > 0 Then
            ' ColDcInterDc is filled here for CalcZdDcVol.
            ColDcInterDc = Nothing
            GetIntersectDc(colDc, ColDcInterDc)
            ' GetDcArea gives the area that CalcZdDcVol multiplies by dcPly. It stays 0 when there
            ' is no group.
            dcButtonArea = GetDcArea(colDc)
        End If
        Dim tfPly As Single = 0
        Dim dcHost As Integer = 0
        Dim tfHostElem As Element = Nothing
        ' Fills tfPly, dcHost and tfHostElem. Only tfHostElem is read later in this method.
        GetFoundationTfParam(curEle, tfPly, dcHost, tfHostElem)
        Dim tfHeight As Integer = 0
        ' With no host, tfHeight stays 0 and IsVarySlopTF keeps its earlier value. CountItemZFTF,
        ' CountItemZZTF and their two follow-up items are then skipped.
        If Not IsNothing(tfHostElem) Then
            ElevationLib.MemoryProperDataClass.GetComponentHeight(m_doc, tfHostElem, tfHeight)
            IsVarySlopTF = IsArrangeFromUpperSurface(tfHostElem)
        End If


        Dim interElemTfCategory As TFIntersectCategory = Nothing
        ' interElemTfCategory stays Nothing when tfHostElem is Nothing or no TF element is found.
        Call GetIntersectTF(tfHostElem, interElemTfCategory)
        Dim zdDcSolid As Solid = Nothing

        ' With exactly one Dc element, the solid is built from that element; otherwise it is built
        ' from curEle. When zdDcSolid is Nothing, CountItemZFTF and CountItemDBSZMJJKZTJ take the
        ' CalcDETFVol and CalcDEHTTVol path.
        If Not IsNothing(colDc) AndAlso colDc.Count = 1 Then
            ' colDc(1) reads the first member through the default Item property of Collection.
            ' tfHeight is 0 here when there is no host.
            zdDcSolid = CreateQDhttTFSolid(m_doc, m_app, colDc(1), tfHeight)
        Else
            zdDcSolid = CreateQDhttTFSolid(m_doc, m_app, curEle, tfHeight)
        End If


        ' Built from tfHostElem, which may be Nothing. The items that use this solid are skipped
        ' in that case.
        Dim zdTfSolid As Solid = CreateTFSolid(m_doc, m_app, tfHostElem)

        Dim qdLineSolids As Solid() = Nothing
        Dim qdVolumeSolids As Solid() = Nothing
        Dim enterpriseLineSolids As Solid() = Nothing
        Dim enterpriseVolumeSolids As Solid() = Nothing

        Dim tfDeduction As TFDeductionSetting = Nothing
        ' Returns a fresh setting each time, with four deductions switched on.
        Call SetTFDeduction(tfDeduction)
        Dim colQdLine As Collection = New Collection
        Dim colQdVolume As Collection = New Collection
        Dim colEnterpriseLine As Collection = New Collection
        Dim colEnterpriseVolume As Collection = New Collection


        Dim isDeTfBottomStander As Boolean = False
        ' Decides whether CalcDETFVol treats the TF bottom as a standard shape. The same call may
        ' also change tfBottomArea.
        isDeTfBottomStander = IsStander(zdTfSolid, tfBottomArea)

        Dim httDeduction As HTTDeductionSetting = Nothing
        Call SetHTTDeduction(httDeduction)
        Dim colInterZM As Collection = Nothing

        Dim isZMCalc As Integer = 0
        Dim zmHeight As Integer = 0
        ' Fills isZMCalc, zmHeight and colInterZM. An isZMCalc of 0 switches off both ZM face and
        ' volume items, and colInterZM is the group passed to CalcZdZmVol as colCurZmElem.
        GetFoundationZMParam(curEle, isZMCalc, zmHeight, Nothing, colInterZM)

        Dim tqdCHeight As Integer = -1
        Dim tqdPly As Integer = -1
        Dim tqdMaterial As String = String.Empty
        Dim tqdShape As String = ""

        ' Reads the TQD values of curEle under code Dlc. They feed the characteristic text of
        ' every item and the remark of CountItemBKDDGJTJ.
        GetTQD(curEle, ResourceStrCptModel.PublicBriefCodeDlc, _
                 tqdCHeight, tqdPly, tqdMaterial, tqdShape)
        Dim tqdIsMs As Boolean = IsMs(tqdMaterial)

        Dim countItem As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        ' Must run before the loop, because the TF items depend on the order it sets.
        Call OrderCountItem(countItem)

        ' These running values carry results from one item to the next. The TF volume and line
        ' items write them, and the follow-up items read them. They are declared outside the loop
        ' so the values survive between iterations.
        Dim qdLine As Double = 0
        Dim qdVolume As Double = 0
        Dim hasLine As Boolean = False
        Dim hasVolume As Boolean = False
        Dim qdLineHTT As Double = 0
        Dim qdZM As Double = 0
        Dim qdEnterpriseLine As Double = 0
        Dim qdEnterpriseVolume As Double = 0
        Dim hasEnterpriseLine As Boolean = False
        Dim hasEnterpriseVolume As Boolean = False
        Dim qdEnterpriseLineHTT As Double = 0
        Dim qdEnterpriseZM As Double = 0


        ' The current class name is the key for the user-defined rule lookup of every item.
        Dim qdClassName As String = ElevationLib.MemoryProperDataClass.CurType

        Dim qdItemClassName As String = String.Empty
        Dim resultColl As New Collection
        Dim enterpriseResult As New Collection
        ' Only some items test this list: QSQMJ, both ZM items, DBSZMJ, XCD, FSXS and the three Dc
        ' items. The others run whenever they appear in countItem.
        Dim qdAppliedCountItem As Collection = GetAppliedCountItem()

        ' The characteristic text is built once and given to both results of every item, so all
        ' items of this element share it.
        Dim characteristic As String = ""
        Call AddCharacteristic(curEle, characteristic)
        Call AddTQDCharacteristic(tqdCHeight, tqdPly, tqdIsMs, tqdShape, characteristic)
        ' GetPropertyValue reads the DE property from the element's type, not from the instance.
        Dim deScript As String = GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), ResourceStrVariableName.PropertyDE, m_doc)

        Call AddCharacteristic(ResourceStrVariableName.PropertyDE, deScript, characteristic)
        Call AddAnnotation(curEle, characteristic)
        For Each calcItem As String In countItem
            Dim volumeItemCodeCol As New Collection
            ' These are fresh objects for every item. Only the FSXS, KWXS and LLXJXS branches
            ' later point these variables at cached copies.
            Dim calcResult As New CalcResult With {.characteristic = characteristic, _
                                                   .remark = GetRemark(curEle, curValue.cptClass, calcItem)}
            Dim calcEnterpriseResult As New CalcResult With {.characteristic = characteristic, _
                                                   .remark = GetRemark(curEle, curValue.cptClass, calcItem)}


            ' Names in countItem that match no case add nothing to either collection.
            Select Case calcItem
                ' CountItemBKDDGJTJ and CountItemQSMJ run the same volume calculation. Only the
                ' first one adds the TQD remark.
                Case ResourceStrVariableName.CountItemBKDDGJTJ
                    Call AddTQDRemark(tqdCHeight, tqdPly, tqdIsMs, tqdShape, calcResult, calcEnterpriseResult)
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    ' When GetUserDefineRule returns True, one calculation with rules serves both
                    ' collections, and the same calcResult object is added to each. A later change
                    ' to that object therefore shows in both. Otherwise rules and ruleEnterprise
                    ' are calculated separately. Every case below follows this pattern.
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        CalcZDVol(zdSolid, isZDStander, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZDVol(zdSolid, isZDStander, rules, calcItem, calcResult)
                        CalcZDVol(zdSolid, isZDStander, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemQSMJ
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        CalcZDVol(zdSolid, isZDStander, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZDVol(zdSolid, isZDStander, rules, calcItem, calcResult)
                        CalcZDVol(zdSolid, isZDStander, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemQSQMJ
                    ' Unlike the first two items, this one is skipped unless GetAppliedCountItem
                    ' lists it. A skipped item gets no entry in either collection.
                    If Not qdAppliedCountItem.Contains(calcItem) Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        ' bottomFaceArr holds side faces only, and the bottom area passed is 0, so
                        ' this area has no bottom part.
                        CalcZDArea(zdSolid, bottomFaceArr, 0, isZDStander, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZDArea(zdSolid, bottomFaceArr, 0, isZDStander, rules, calcItem, calcResult)
                        CalcZDArea(zdSolid, bottomFaceArr, 0, isZDStander, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemZMQSMJ
                    ' This item is also skipped when isZMCalc is 0.
                    If Not qdAppliedCountItem.Contains(calcItem) OrElse isZMCalc = 0 Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        ' If colInterZM is Nothing or empty, CalcZdZmVol leaves calcResult
                        ' untouched, and the result is still added.
                        CalcZdZmVol(colInterZM, zmHeight, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZdZmVol(colInterZM, zmHeight, rules, calcItem, calcResult)
                        CalcZdZmVol(colInterZM, zmHeight, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                ' Uses the face routine on bottomFaceArr, so the ZM area item shares its faces
                ' with CountItemQSQMJ but has fewer deduction categories.
                Case ResourceStrVariableName.CountItemZMQSQMJ
                    If Not qdAppliedCountItem.Contains(calcItem) OrElse isZMCalc = 0 Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        CalcZdZmArea(zdSolid, bottomFaceArr, isZDStander, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZdZmArea(zdSolid, bottomFaceArr, isZDStander, rules, calcItem, calcResult)
                        CalcZdZmArea(zdSolid, bottomFaceArr, isZDStander, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemDBSZMJ
                    If Not qdAppliedCountItem.Contains(calcItem) Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        ' The bottom area works on curMJFaceArr, which holds the downward planar
                        ' faces only.
                        CalcZDBottomArea(zdSolid, curMJFaceArr, isZDStander, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZDBottomArea(zdSolid, curMJFaceArr, isZDStander, rules, calcItem, calcResult)
                        CalcZDBottomArea(zdSolid, curMJFaceArr, isZDStander, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemXCD
                    If Not qdAppliedCountItem.Contains(calcItem) Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        ' curMTFaceArr still contains the downward faces. CalcZDArea leaves them
                        ' out when summing and adds zdModuleBottomArea instead, so the bottom is
                        ' counted exactly once.
                        CalcZDArea(zdSolid, curMTFaceArr, zdModuleBottomArea, isZDStander, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZDArea(zdSolid, curMTFaceArr, zdModuleBottomArea, isZDStander, rules, calcItem, calcResult)
                        CalcZDArea(zdSolid, curMTFaceArr, zdModuleBottomArea, isZDStander, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                ' The results for this item are collections of per-height results, not single
                ' CalcResult objects.
                Case ResourceStrVariableName.CountItemFSXS
                    If Not qdAppliedCountItem.Contains(calcItem) Then Continue For
                    Dim zdXSCollRes As New Collection
                    Dim zdXSCollResult As New Collection
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    Dim fmSortById As Collection = Nothing
                    Dim fmSortById1 As Collection = Nothing
                    ' PropertyDYCM selects which values GetItemAddValue returns. Both lists come
                    ' back in the pair layout read below.
                    Call GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, calcItem, ResourceStrVariableName.PropertyDYCM, fmSortById, fmSortById1)
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        Dim fmShCalcResult As New Collection
                        If fmSortById.Count > 0 Then
                            ' fmSortById is a flat list of pairs. Each odd position holds the
                            ' height value, and the next position holds the key under which the
                            ' result is stored. fmShCalcResult caches results by value, so a
                            ' repeated height is calculated only once. Copy is needed because
                            ' calcEnterpriseResult is one object reused for every pair. Without
                            ' it, every stored entry would show the last calculation.
                            For index As Integer = 1 To fmSortById.Count Step 2
                                If fmShCalcResult.Contains(CStr(fmSortById.Item(index))) Then
                                    calcEnterpriseResult = fmShCalcResult.Item(fmSortById.Item(index))
                                    zdXSCollResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index + 1))
                                Else
                                    Dim calcFMHeight As Double = CDbl(fmSortById.Item(index))
                                    CalcZdFSXS(calcFMHeight, rules, calcEnterpriseResult, calcItem)
                                    zdXSCollResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index + 1))
                                    fmShCalcResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index))
                                End If
                            Next
                        End If

                        ' This second list reuses the cache filled by the first list, and the
                        ' cache is keyed by value alone. A value already calculated with rules in
                        ' the first list is taken as it is and not recalculated with
                        ' ruleEnterprise.
                        If fmSortById1.Count > 0 Then
                            For index As Integer = 1 To fmSortById1.Count Step 2
                                If fmShCalcResult.Contains(CStr(fmSortById1.Item(index))) Then
                                    calcResult = fmShCalcResult.Item(fmSortById1.Item(index))
                                    zdXSCollRes.Add(calcResult.Copy, fmSortById1.Item(index + 1))
                                Else
                                    ' Although it is named calcWidth, the value is passed to
                                    ' CalcZdFSXS as XSHeight.
                                    Dim calcWidth As Double = CDbl(fmSortById1.Item(index))
                                    CalcZdFSXS(calcWidth, ruleEnterprise, calcResult, calcItem)
                                    zdXSCollRes.Add(calcResult.Copy, fmSortById1.Item(index + 1))
                                    fmShCalcResult.Add(calcResult.Copy, fmSortById1.Item(index))


                                End If
                            Next
                        End If
                        ' The results cross over here: the ones built in calcEnterpriseResult go
                        ' to resultColl, and the ones built in calcResult go to enterpriseResult.
                        resultColl.Add(zdXSCollResult, calcItem)
                        enterpriseResult.Add(zdXSCollRes, calcItem)
                    Else


                        Dim fmShCalcResult As New Collection
                        If fmSortById.Count > 0 Then
                            For index As Integer = 1 To fmSortById.Count Step 2
                                If fmShCalcResult.Contains(CStr(fmSortById.Item(index))) Then
                                    calcEnterpriseResult = fmShCalcResult.Item(fmSortById.Item(index))
                                    zdXSCollResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index + 1))
                                Else
                                    Dim calcFMHeight As Double = CDbl(fmSortById.Item(index))
                                    CalcZdFSXS(calcFMHeight, rules, calcEnterpriseResult, calcItem)
                                    zdXSCollResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index + 1))
                                    fmShCalcResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index))
                                End If
                            Next
                        End If

                        ' In this branch each list has its own cache, so a value that appears in
                        ' both lists is calculated once for each rule set.
                        Dim fmShCalcResult1 As New Collection
                        If fmSortById1.Count > 0 Then
                            For index As Integer = 1 To fmSortById1.Count Step 2
                                If fmShCalcResult1.Contains(CStr(fmSortById1.Item(index))) Then
                                    calcResult = fmShCalcResult1.Item(fmSortById1.Item(index))
                                    zdXSCollRes.Add(calcResult.Copy, fmSortById1.Item(index + 1))
                                Else
                                    Dim calcWidth As Double = CDbl(fmSortById1.Item(index))
                                    CalcZdFSXS(calcWidth, ruleEnterprise, calcResult, calcItem)
                                    zdXSCollRes.Add(calcResult.Copy, fmSortById1.Item(index + 1))
                                    fmShCalcResult1.Add(calcResult.Copy, fmSortById1.Item(index))

                                End If
                            Next
                        End If
                        resultColl.Add(zdXSCollResult, calcItem)
                        enterpriseResult.Add(zdXSCollRes, calcItem)
                    End If

                ' Runs the same calculation as CountItemQSQMJ, but without the qdAppliedCountItem
                ' test.
                Case ResourceStrVariableName.CountItemMBMJ
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        CalcZDArea(zdSolid, bottomFaceArr, 0, isZDStander, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZDArea(zdSolid, bottomFaceArr, 0, isZDStander, rules, calcItem, calcResult)
                        CalcZDArea(zdSolid, bottomFaceArr, 0, isZDStander, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemDCMJ
                    ' Dc items need at least one Dc element, because both Dc routines read
                    ' colDc.Item(1).
                    If Not qdAppliedCountItem.Contains(calcItem) OrElse IsNothing(colDc) OrElse colDc.Count <= 0 Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        CalcZdDcArea(colDc, dcButtonArea, dcPly, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZdDcArea(colDc, dcButtonArea, dcPly, rules, calcItem, calcResult)
                        CalcZdDcArea(colDc, dcButtonArea, dcPly, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemBGTJ

                    If Not qdAppliedCountItem.Contains(calcItem) OrElse IsNothing(colDc) OrElse colDc.Count <= 0 Then Continue For

                    Dim dcTqdCHeight As Integer = -1
                    Dim dcTqdPly As Integer = -1
                    Dim pty As Boolean = False
                    Dim des As String = ""

                    Dim dcTqdMaterial As String = String.Empty
                    ' The TQD remark for this item is read from the first Dc element under code
                    ' Dc, not from curEle.
                    GetTQD(colDc.Item(1), ResourceStrCptModel.PublicBriefCodeDc, _
                           dcTqdCHeight, dcTqdPly, dcTqdMaterial, des)
                    ' IsMs turns the Dc material into the flag that AddTQDRemark expects.
                    pty = IsMs(dcTqdMaterial)
                    Call AddTQDRemark(dcTqdCHeight, dcTqdPly, pty, des, calcResult, calcEnterpriseResult)

                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        CalcZdDcVol(colDc, dcButtonArea, dcPly, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZdDcVol(colDc, dcButtonArea, dcPly, rules, calcItem, calcResult)
                        CalcZdDcVol(colDc, dcButtonArea, dcPly, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                ' Uses the same arguments as CountItemBGTJ, so both items get equal volumes when
                ' both are listed.
                Case ResourceStrVariableName.CountItemDCTJ

                    If Not qdAppliedCountItem.Contains(calcItem) OrElse IsNothing(colDc) OrElse colDc.Count <= 0 Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        CalcZdDcVol(colDc, dcButtonArea, dcPly, rules, calcItem, calcResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        CalcZdDcVol(colDc, dcButtonArea, dcPly, rules, calcItem, calcResult)
                        CalcZdDcVol(colDc, dcButtonArea, dcPly, ruleEnterprise, calcItem, calcEnterpriseResult)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemZFTF
                    ' These items need tfHostElem from GetFoundationTfParam.
                    If IsNothing(tfHostElem) Then Continue For
                    Dim xsExtension As CadLib.GraphicsBlock = Nothing
                    ' This follows the same rule as zdDcSolid: the plan shape comes from the Dc
                    ' element when there is exactly one.
                    If Not IsNothing(colDc) AndAlso colDc.Count = 1 Then
                        xsExtension = GetBoardBottomAreaObj(colDc(1))
                    Else
                        xsExtension = GetBoardBottomAreaObj(curEle)
                    End If
                    If IsNothing(xsExtension) Then Continue For
                    ' The area of the plan shape is passed with the shape to CalcQDTFVol. It is
                    ' not used on the CalcDETFVol path.
                    Dim xsGYArea As Double = xsExtension.CalcArea()

                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        If Not IsNothing(zdDcSolid) Then
                            ' Besides returning the volume, CalcQDTFVol fills hasVolume,
                            ' qdVolumeSolids and colQdVolume through its arguments.
                            ' CountItemDBSZMJJKZTJ passes them back in later.
                            qdVolume = CalcQDTFVol(tfHostElem, zdDcSolid, xsExtension, xsGYArea, tfHeight, interElemTfCategory, _
                                                rules, calcResult, hasVolume, qdVolumeSolids, colQdVolume, calcItem)
                        Else
                            qdVolume = CalcDETFVol(zdTfSolid, tfBottomArea, tfHeight, isDeTfBottomStander, _
                                                   tfDeduction, interElemTfCategory, _
                                                   rules, calcResult, hasVolume, qdVolumeSolids, colQdVolume, calcItem)
                        End If
                        ' With a single rule set, the enterprise values point at the ones just
                        ' computed. Later items that read qdEnterpriseVolume, its solids and its
                        ' collection therefore see the same data.
                        qdEnterpriseVolume = qdVolume
                        hasEnterpriseVolume = hasVolume
                        enterpriseVolumeSolids = qdVolumeSolids
                        colEnterpriseVolume = colQdVolume
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        If Not IsNothing(zdDcSolid) Then
                            ' The second call gets its own enterprise outputs, so the two rule
                            ' sets keep separate solids and totals for the follow-up item.
                            qdVolume = CalcQDTFVol(tfHostElem, zdDcSolid, xsExtension, xsGYArea, tfHeight, interElemTfCategory, _
                                              rules, calcResult, hasVolume, qdVolumeSolids, colQdVolume, calcItem)
                            qdEnterpriseVolume = CalcQDTFVol(tfHostElem, zdDcSolid, xsExtension, xsGYArea, tfHeight, interElemTfCategory, _
                                               ruleEnterprise, calcEnterpriseResult, hasEnterpriseVolume, enterpriseVolumeSolids, colEnterpriseVolume, calcItem)
                        Else

                            qdVolume = CalcDETFVol(zdTfSolid, tfBottomArea, tfHeight, isDeTfBottomStander, _
                                                   tfDeduction, interElemTfCategory, _
                                                   rules, calcResult, hasVolume, qdVolumeSolids, colQdVolume, calcItem)
                            qdEnterpriseVolume = CalcDETFVol(zdTfSolid, tfBottomArea, tfHeight, isDeTfBottomStander, _
                                                   tfDeduction, interElemTfCategory, _
                                                   ruleEnterprise, calcEnterpriseResult, hasEnterpriseVolume, enterpriseVolumeSolids, colEnterpriseVolume, calcItem)

                        End If
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If
                ' The line item always uses the TF-solid path, whatever zdDcSolid holds.
                Case ResourceStrVariableName.CountItemZZTF
                    If IsNothing(tfHostElem) Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        qdLine = CalcDETFVol(zdTfSolid, tfBottomArea, tfHeight, isDeTfBottomStander, _
                                                 tfDeduction, interElemTfCategory, _
                                                 rules, calcResult, hasLine, qdLineSolids, colQdLine, calcItem)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                        qdEnterpriseLine = qdLine
                        enterpriseLineSolids = qdLineSolids
                        colEnterpriseLine = colQdLine
                        hasEnterpriseLine = hasLine
                    Else
                        qdLine = CalcDETFVol(zdTfSolid, tfBottomArea, tfHeight, isDeTfBottomStander, _
                                                 tfDeduction, interElemTfCategory, _
                                                 rules, calcResult, hasLine, qdLineSolids, colQdLine, calcItem)
                        qdEnterpriseLine = CalcDETFVol(zdTfSolid, tfBottomArea, tfHeight, isDeTfBottomStander, _
                                                 tfDeduction, interElemTfCategory, _
                                                 ruleEnterprise, calcEnterpriseResult, hasEnterpriseLine, enterpriseLineSolids, colEnterpriseLine, calcItem)
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemDBSZMJJKZTJ
                    If IsNothing(tfHostElem) Then Continue For
                    Dim xsExtension As CadLib.GraphicsBlock = Nothing
                    If Not IsNothing(colDc) AndAlso colDc.Count = 1 Then
                        xsExtension = GetBoardBottomAreaObj(colDc(1))
                    Else
                        xsExtension = GetBoardBottomAreaObj(curEle)
                    End If
                    If IsNothing(xsExtension) Then Continue For

                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        If Not IsNothing(zdDcSolid) Then
                            ' qdVolume, hasVolume, qdVolumeSolids and colQdVolume are whatever
                            ' CountItemZFTF left behind. If that item was skipped they still hold
                            ' their initial values: 0, False, Nothing and an empty collection.
                            qdZM = CalcQDHTTVol(tfHostElem, qdVolume, zdDcSolid, xsExtension, tfHeight, _
                                                interElemTfCategory, rules, hasVolume, qdVolumeSolids, colQdVolume, _
                                                calcResult, calcItem)
                        Else


                            qdZM = CalcDEHTTVol(tfHostElem, qdVolume, zdTfSolid, _
                                                tfHeight, tfDeduction, interElemTfCategory, _
                                                rules, hasVolume, qdVolumeSolids, colQdVolume, _
                                                calcResult, calcItem)
                        End If
                        qdEnterpriseZM = qdZM
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        If Not IsNothing(zdDcSolid) Then
                            qdZM = CalcQDHTTVol(tfHostElem, qdVolume, zdDcSolid, xsExtension, tfHeight, _
                                                interElemTfCategory, rules, hasVolume, qdVolumeSolids, colQdVolume, _
                                                calcResult, calcItem)
                            ' Reads the enterprise volume, solids and collection that
                            ' CountItemZFTF left, so each rule set builds on its own earlier
                            ' result.
                            qdEnterpriseZM = CalcQDHTTVol(tfHostElem, qdEnterpriseVolume, zdDcSolid, xsExtension, tfHeight, _
                                                          interElemTfCategory, ruleEnterprise, hasEnterpriseVolume, _
                                                          enterpriseVolumeSolids, colEnterpriseVolume, _
                                                          calcEnterpriseResult, calcItem)
                        Else
                            qdZM = CalcDEHTTVol(tfHostElem, qdVolume, zdTfSolid, _
                                                 tfHeight, tfDeduction, interElemTfCategory, _
                                                 rules, hasVolume, qdVolumeSolids, colQdVolume, _
                                                 calcResult, calcItem)

                            qdEnterpriseZM = CalcDEHTTVol(tfHostElem, qdEnterpriseVolume, zdTfSolid, _
                                                 tfHeight, tfDeduction, interElemTfCategory, _
                                                 ruleEnterprise, hasEnterpriseVolume, _
                                                 enterpriseVolumeSolids, colEnterpriseVolume, _
                                                 calcEnterpriseResult, calcItem)
                        End If

                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemZZTJJKZTJ
                    If IsNothing(tfHostElem) Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) Then
                        ' qdLine, hasLine, qdLineSolids and colQdLine come from CountItemZZTF,
                        ' which OrderCountItem places earlier. They keep their initial values if
                        ' that item was skipped.
                        qdLineHTT = CalcDEHTTVol(tfHostElem, qdLine, zdTfSolid, _
                                            tfHeight, tfDeduction, interElemTfCategory, _
                                            rules, hasLine, qdLineSolids, colQdLine, _
                                            calcResult, calcItem)
                        qdEnterpriseLineHTT = qdLineHTT
                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else
                        qdLineHTT = CalcDEHTTVol(tfHostElem, qdLine, zdTfSolid, _
                                           tfHeight, tfDeduction, interElemTfCategory, _
                                           rules, hasLine, qdLineSolids, colQdLine, _
                                           calcResult, calcItem)
                        qdEnterpriseLineHTT = CalcDEHTTVol(tfHostElem, qdEnterpriseLine, zdTfSolid, _
                                           tfHeight, tfDeduction, interElemTfCategory, _
                                           ruleEnterprise, hasEnterpriseLine, enterpriseLineSolids, colEnterpriseLine, _
                                           calcEnterpriseResult, calcItem)

                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)
                    End If


                ' Remark parts are appended to both results in a fixed order. They are the KCKWXS
                ' text, the WTFHW text for tfHeight, the WTJX text and the TRLB text for
                ' tfHostElem, each followed by a semicolon.
                Case ResourceStrVariableName.CountKWXS
                    Dim ziexsResult As New Collection
                    Dim twexsResult As New Collection
                    calcResult.remark = calcResult.remark & GetKCKWXS() & ResourceStrCptModel.SEMICOLON
                    calcEnterpriseResult.remark = calcEnterpriseResult.remark & GetKCKWXS() & ResourceStrCptModel.SEMICOLON
                    calcResult.remark = calcResult.remark & GetWTFHW(tfHeight) & ResourceStrCptModel.SEMICOLON
                    calcEnterpriseResult.remark = calcEnterpriseResult.remark & GetWTFHW(tfHeight) & ResourceStrCptModel.SEMICOLON
                    calcResult.remark = calcResult.remark & GetWTJX() & ResourceStrCptModel.SEMICOLON
                    calcResult.remark = calcResult.remark & GetTRLB(tfHostElem) & ResourceStrCptModel.SEMICOLON

                    calcEnterpriseResult.remark = calcEnterpriseResult.remark & GetWTJX() & ResourceStrCptModel.SEMICOLON
                    calcEnterpriseResult.remark = calcEnterpriseResult.remark & GetTRLB(tfHostElem) & ResourceStrCptModel.SEMICOLON
                    ' The remarks are built first. With no tfHostElem the item is then skipped and
                    ' nothing is added to either collection.
                    If IsNothing(tfHostElem) Then Continue For
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    ' The rule lists are fetched here, but the totals that CalcTFWY uses below
                    ' were already computed with the rules of the earlier items.
                    GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise)

                    Dim fmSortById As Collection = Nothing
                    Dim fmSortById1 As Collection = Nothing
                    ' PropertyLLHD selects the values returned, and both lists use the pair
                    ' layout.
                    Call GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, calcItem, ResourceStrVariableName.PropertyLLHD, fmSortById, fmSortById1)


                    Dim twexsCalcResult As New Collection
                    '计算土方的计算结果
                    If fmSortById.Count > 0 Then
                        ' This loop uses the same pair layout, value cache and Copy reuse as
                        ' CountItemFSXS. This first list works from the qd values, and the second
                        ' list below works from the enterprise values.
                        For index As Integer = 1 To fmSortById.Count Step 2
                            If twexsCalcResult.Contains(CStr(fmSortById.Item(index))) Then
                                calcEnterpriseResult = twexsCalcResult.Item(fmSortById.Item(index))

                                twexsResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index + 1))
                            Else
                                Dim HDValue As Double = CDbl(fmSortById.Item(index))
                                ' qdVolume comes from CountItemZFTF and qdZM from
                                ' CountItemDBSZMJJKZTJ. Both items are placed earlier by
                                ' OrderCountItem.
                                CalcTFWY(qdVolume, qdZM, HDValue, calcEnterpriseResult)

                                twexsResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index + 1))
                                twexsCalcResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index))
                            End If
                        Next
                    End If

                    Dim ziexsCalcResult As New Collection

                    If fmSortById1.Count > 0 Then
                        For index As Integer = 1 To fmSortById1.Count Step 2
                            If ziexsCalcResult.Contains(CStr(fmSortById1.Item(index))) Then
                                calcResult = ziexsCalcResult.Item(fmSortById1.Item(index))
                                ziexsResult.Add(calcResult.Copy, fmSortById1.Item(index + 1))
                            Else
                                Dim HDValue As Double = CDbl(fmSortById1.Item(index))
                                ' This second list works from the enterprise totals. When
                                ' CountItemZFTF and CountItemDBSZMJJKZTJ ran with a single rule
                                ' set, those totals equal qdVolume and qdZM, because those items
                                ' copied them.
                                CalcTFWY(qdEnterpriseVolume, qdEnterpriseZM, HDValue, calcResult)
                                ziexsResult.Add(calcResult.Copy, fmSortById1.Item(index + 1))
                                ziexsCalcResult.Add(calcResult.Copy, fmSortById1.Item(index))
                            End If
                        Next
                    End If

                    AddResult(resultColl, enterpriseResult, twexsResult, ziexsResult, calcItem)

                ' Builds the same remarks and pair loops as CountKWXS, but is driven by the line
                ' totals instead of the volume totals.
                Case ResourceStrVariableName.CountItemLLXJXS
                    Dim ziexsResult As New Collection
                    Dim twexsResult As New Collection
                    calcResult.remark = calcResult.remark & GetKCKWXS() & ResourceStrCptModel.SEMICOLON
                    calcEnterpriseResult.remark = calcEnterpriseResult.remark & GetKCKWXS() & ResourceStrCptModel.SEMICOLON
                    calcResult.remark = calcResult.remark & GetWTFHW(tfHeight) & ResourceStrCptModel.SEMICOLON
                    calcEnterpriseResult.remark = calcEnterpriseResult.remark & GetWTFHW(tfHeight) & ResourceStrCptModel.SEMICOLON
                    calcResult.remark = calcResult.remark & GetWTJX() & ResourceStrCptModel.SEMICOLON
                    calcResult.remark = calcResult.remark & GetTRLB(tfHostElem) & ResourceStrCptModel.SEMICOLON

                    calcEnterpriseResult.remark = calcEnterpriseResult.remark & GetWTJX() & ResourceStrCptModel.SEMICOLON
                    calcEnterpriseResult.remark = calcEnterpriseResult.remark & GetTRLB(tfHostElem) & ResourceStrCptModel.SEMICOLON
                    If Not IsNothing(tfHostElem) Then

                        Dim rules As ArrayList = Nothing
                        Dim ruleEnterprise As ArrayList = Nothing
                        GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise)
                        Dim fmSortById As Collection = Nothing
                        Dim FMSortById1 As Collection = Nothing
                        Call GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, calcItem, ResourceStrVariableName.PropertyLLHD, fmSortById, FMSortById1)

                        Dim twexsCalcResult As New Collection
                        '计算土方的计算结果
                        If fmSortById.Count > 0 Then
                            For index As Integer = 1 To fmSortById.Count Step 2
                                If twexsCalcResult.Contains(CStr(fmSortById.Item(index))) Then
                                    calcEnterpriseResult = twexsCalcResult.Item(fmSortById.Item(index))

                                    twexsResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index + 1))
                                Else
                                    Dim HDValue As Double = CDbl(fmSortById.Item(index))
                                    ' qdLine comes from CountItemZZTF and qdLineHTT from
                                    ' CountItemZZTJJKZTJ.
                                    CalcTFWY(qdLine, qdLineHTT, HDValue, calcEnterpriseResult)

                                    twexsResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index + 1))
                                    twexsCalcResult.Add(calcEnterpriseResult.Copy, fmSortById.Item(index))
                                End If
                            Next
                        End If

                        Dim ziexsCalcResult As New Collection

                        If FMSortById1.Count > 0 Then
                            For index As Integer = 1 To FMSortById1.Count Step 2
                                If ziexsCalcResult.Contains(CStr(FMSortById1.Item(index))) Then
                                    calcResult = ziexsCalcResult.Item(FMSortById1.Item(index))
                                    ziexsResult.Add(calcResult.Copy, FMSortById1.Item(index + 1))
                                Else
                                    Dim HDValue As Double = CDbl(FMSortById1.Item(index))
                                    ' The enterprise line totals come from CountItemZZTF and
                                    ' CountItemZZTJJKZTJ.
                                    CalcTFWY(qdEnterpriseLine, qdEnterpriseLineHTT, HDValue, calcResult)
                                    ziexsResult.Add(calcResult.Copy, FMSortById1.Item(index + 1))
                                    ziexsCalcResult.Add(calcResult.Copy, FMSortById1.Item(index))
                                End If
                            Next
                        End If

                        AddResult(resultColl, enterpriseResult, twexsResult, ziexsResult, calcItem)
                    Else
                        ' Unlike CountKWXS, a missing tfHostElem still records empty collections
                        ' under this item.
                        resultColl.Add(twexsResult, calcItem)
                        enterpriseResult.Add(ziexsResult, calcItem)
                    End If

                Case ResourceStrVariableName.CountItemSDJM
                    Dim XJHD As Double = 0
                    Dim XJ As Double = 0
                    Dim calcType As String = ResourceStrVariableName.PropertySDJM
                    ' GetConditionValue fills the two thresholds: XJHD for the first rule set and
                    ' XJ for the enterprise one.
                    GetConditionValue(calcType, XJHD, XJ)
                    ' YJHD is the largest elevation overlap with the crossing C elements, in mm.
                    ' It is 0 when there are none.
                    Dim YJHD As Double = GetThickestMtjDcPly(curEle, colMtj)
                    Dim rules As ArrayList = Nothing
                    Dim ruleEnterprise As ArrayList = Nothing
                    ' A single calculation serves both collections only when the rule set is
                    ' user-defined and both thresholds are equal. Otherwise each threshold is
                    ' tested on its own.
                    If GetUserDefineRule(qdClassName, calcItem, rules, ruleEnterprise) _
                        AndAlso XJHD = XJ Then
                        ' Height and YJHD are in mm, while XJHD and XJ are multiplied by 1000, so
                        ' they are in metres. For example, Height 2500, YJHD 300 and XJHD 1.5 give
                        ' 2200 > 1500, and the area is calculated. If the test fails, calcResult
                        ' is still added without any area.
                        If Height - YJHD > XJHD * 1000 Then
                            CalcZDArea(zdSolid, bottomFaceArr, 0, isZDStander, rules, calcItem, calcResult)
                        End If

                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcResult, calcItem)
                    Else

                        ' Each threshold gates its own rule set. For example, with Height 2500,
                        ' YJHD 300, XJHD 1.5 and XJ 2.5, only the first result gets an area,
                        ' because 2200 is above 1500 but not above 2500.
                        If Height - YJHD > XJHD * 1000 Then
                            CalcZDArea(zdSolid, bottomFaceArr, 0, isZDStander, rules, calcItem, calcResult)
                        End If
                        If Height - YJHD > XJ * 1000 Then
                            CalcZDArea(zdSolid, bottomFaceArr, 0, isZDStander, ruleEnterprise, calcItem, calcEnterpriseResult)
                        End If


                        resultColl.Add(calcResult, calcItem)
                        enterpriseResult.Add(calcEnterpriseResult, calcItem)

                    End If
            End Select
        Next


        ' The results are passed on only when IsQDDERule is set; otherwise the collections built
        ' above are dropped.
        If IsQDDERule Then
            ' ZDYDE mode goes with resultColl and ZDYQD with enterpriseResult. Both are processed
            ' before GetQDResult receives the two collections.
            GetItemResult(resultColl, BaseGraphy.Mode.ZDYDE)
            GetItemResult(enterpriseResult, BaseGraphy.Mode.ZDYQD)
            GetQDResult(resultColl, enterpriseResult)
            GetEnterpriseResult(enterpriseResult)
        End If


    End Sub

    ''' <summary>
    ''' 获取和柱子相交的物体的厚度
    ''' </summary>
    Private Function GetThickestMtjDcPly(ByVal zd As Element, ByVal colCrossMtj As Collection) As Double
        ' Returns the largest elevation overlap in mm between zd and any element in colCrossMtj,
        ' after each element's top is lowered by its Dc thickness. It returns 0 when the
        ' collection is empty or nothing overlaps.
        If IsNothing(colCrossMtj) OrElse colCrossMtj.Count = 0 Then
            Return 0
        End If
        ' This holds the running maximum of the overlaps. It starts at 0, so an element that does
        ' not overlap cannot lower it.
        Dim interHeight As Double = 0
        Dim zdBottomHeight As Double = 0
        Dim zdTopHeight As Double = 0
        ' zd's own range is read once, and each candidate is compared with it.
        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, zd, zdBottomHeight, zdTopHeight)
        Dim bottomHeight As Double = 0
        Dim topHeight As Double = 0
        Dim dcPly As Double = 0
        Dim overHeight As Double = 0
        For Each curElem As Element In colCrossMtj
            ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, curElem, bottomHeight, topHeight)
            ' Only dcPly is read from GetFoundationDcParam here, and the other two arguments are
            ' passed as literals.
            GetFoundationDcParam(curElem, dcPly, 0, Nothing)
            ' For example, an element from 0 to 1000 with dcPly 100 is tested as 0 to 900.
            topHeight = topHeight - dcPly

            If BaseGraphy.IsCross(zdBottomHeight, zdTopHeight, bottomHeight, topHeight, overHeight) Then
                ' For example, zd from 500 to 2500 and an element from 0 to 900 after lowering
                ' overlap by 400, which becomes the new maximum if it is larger.
                interHeight = Max(interHeight, overHeight)
            End If
        Next
        Return interHeight
    End Function

    ''' <summary>
    ''' Works in two passes. The first pass clips each edge of zd's outline against the plan areas
    ''' of C elements that pass the height and DBFS tests, sums the covered length and turns each
    ''' covered piece into a band. The second pass clips each band against all stored areas, now
    ''' including JCL and pole areas, and sorts the covered lengths and areas into the ByRef
    ''' outputs.
    ''' </summary>
    Private Function GetFSXSPerimeterByEntity(ByVal zd As Element, ByVal zdAreaGraphy As GraphicsBlock, _
                            ByVal XSHeight As Double, _
                            ByVal colCrossMtj As Collection, ByVal colCrossZj As Collection, _
                            ByVal colCrossJcl As Collection, _
                            ByRef zjLen As Double, _
                            ByRef jclLen As Double, _
                            ByRef jclArea As Double) As Double
        ' Returns the length of zd's plan outline that is covered by crossing C-class elements.
        ' Through zjLen, jclLen and jclArea it also reports the parts of a band XSHeight high
        ' along that outline that A, Z, Z1, Dh and JCL members take up. It returns 0 and leaves
        ' the ByRef outputs untouched when colCrossMtj is empty or zdAreaGraphy is Nothing.
        If IsNothing(colCrossMtj) OrElse colCrossMtj.Count = 0 _
            OrElse IsNothing(zdAreaGraphy) Then Return 0
        ' In mm, summed from outline pieces covered by C elements.
        Dim totalLen As Double = 0
        Dim zdBottomHeight As Double = 0
        Dim zdTopHeight As Double = 0
        Call ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, zd, zdBottomHeight, zdTopHeight)
        ' Each entry is an OverObjClass holding a plan shape, two heights and an element id. C,
        ' JCL and the A, Z, Z1 and Dh areas all go here.
        Dim colAreaObj As New Collection
        Dim mtjBottomHeight As Double = 0
        Dim mtjTopHeight As Double = 0

        ' The Integer overlap from IsCross. Only the True or False result of the call is used in
        ' this loop.
        Dim crossHeight As Integer = 0

        For Each curElem As Element In colCrossMtj
            ' These are the absolute heights of the C element, compared with zd's elevation from
            ' GetComponentElevation.
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curElem, mtjBottomHeight, mtjTopHeight)
            ' Only elements that overlap zd in elevation and whose top reaches at least zd's top
            ' are used.
            If Not BaseGraphy.IsCross(zdBottomHeight, zdTopHeight, _
                                        mtjBottomHeight, mtjTopHeight, crossHeight) _
                        OrElse mtjTopHeight < zdTopHeight Then
                Continue For
            End If
            Dim colBearBeamElement As Element = Nothing
            ' Fills colBearBeamElement for curElem.
            GetFoundationDBFSParam(curElem, colBearBeamElement)
            ' Elements for which GetFoundationDBFSParam gives no element are skipped.
            If IsNothing(colBearBeamElement) Then Continue For
            Dim zzdAreaObj As GraphicsBlock = GetBoardBottomAreaObj(curElem)
            ' Only C elements whose plan shape overlaps zd's outline are stored.
            If (GraphicsMathLib.OverlayClass.IsOverGraphy(zdAreaGraphy, zzdAreaObj)) Then
                Dim overObjClass As New OverObjClass
                overObjClass.obj = zzdAreaObj
                overObjClass.upHeight = mtjBottomHeight
                ' downHeight takes the top value here. The band step reads this field as the third
                ' entry of each group, so the band is measured down from the element's top.
                overObjClass.downHeight = mtjTopHeight
                overObjClass.id = curElem.Id.IntegerValue
                colAreaObj.Add(overObjClass)
            End If
        Next

        If IsNothing(colAreaObj) Then Return 0

        ' Turns zd's plan area into a collection of line objects, which are clipped one at a time
        ' below.
        Dim zdLineObj As Collection = BaseGraphy.TransAreaobjToLineObj(zdAreaGraphy)


        If IsNothing(zdLineObj) OrElse zdLineObj.Count = 0 Then Return 0
        Dim colOverObj As New Collection
        For Each iLineObj As GraphicsBlock In zdLineObj
            Dim colCurLineOverObj As New Collection
            For Each owerObj As OverObjClass In colAreaObj
                Dim overObj() As GraphicsBlock = Nothing
                ' Each outline edge is clipped against every stored area. Every resulting piece is
                ' stored as four entries: piece, upHeight, downHeight and id.
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, iLineObj, owerObj.obj, overObj)
                If Not IsNothing(overObj) Then
                    For Each resObj As GraphicsBlock In overObj
                        colCurLineOverObj.Add(resObj)
                        colCurLineOverObj.Add(owerObj.upHeight)
                        colCurLineOverObj.Add(owerObj.downHeight)
                        colCurLineOverObj.Add(owerObj.id)
                    Next
                End If
            Next
            If colCurLineOverObj.Count = 0 Then Continue For
            Dim colOrderResult As Collection = Nothing
            ' Orders the pieces along iLineObj and returns them in the same four-entry layout,
            ' which the loop below reads in steps of 4.
            GetOrderObjParamWithoutRepeat(iLineObj, Nothing, Nothing, colCurLineOverObj, colOrderResult)
            If IsNothing(colOrderResult) OrElse colOrderResult.Count = 0 Then Continue For
            ' Entries are read back in the same four-entry layout. Pieces with id 0, or from an
            ' element that is not of class C, add nothing.
            For indexCurOrderObj As Integer = 1 To colOrderResult.Count Step 4
                If colOrderResult.Item(indexCurOrderObj + 3) = 0 _
                    OrElse ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(colOrderResult.Item(indexCurOrderObj + 3))), m_doc, ResourceStrVariableName.PropertyClass) <> ResourceStrCptModel.PublicBriefCodeC Then
                    Continue For
                End If
                ' For example, two covered pieces of 1500 and 800 mm give a totalLen of 2300.
                totalLen = totalLen + DirectCast(colOrderResult.Item(indexCurOrderObj), GraphicsBlock).CalcLen
                Dim overPerimeterObj As New OverObjClass
                overPerimeterObj.obj = colOrderResult.Item(indexCurOrderObj)
                ' The band hangs XSHeight below the third entry of the group. For example, 5000
                ' with XSHeight 300 gives a band from 4700 to 5000.
                overPerimeterObj.upHeight = CInt(colOrderResult.Item(indexCurOrderObj + 2))
                overPerimeterObj.downHeight = CInt(colOrderResult.Item(indexCurOrderObj + 2) - XSHeight)

                colOverObj.Add(overPerimeterObj)
            Next
        Next

        ' JCL and A/Z/Z1/Dh areas are added to the same colAreaObj as the C elements, so the
        ' second pass below sees all of them.
        If Not IsNothing(colCrossJcl) AndAlso colCrossJcl.Count > 0 Then
            For Each curJcl As Element In colCrossJcl
                Dim girderUpHeight As Double = 0
                Dim girderDownHeight As Double = 0
                ' This is only checked for Nothing and passed to GetGirderXS. The stored area
                ' comes from ConstructGirderAreaObj.
                Dim girderAreaGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curJcl)
                If IsNothing(girderAreaGraphy) Then Continue For
                ' When GetGirderXS is 1, the stored absolute heights are used. Otherwise the
                ' height range is centred on the bounding box. For example, a box with Z from 1.0
                ' to 2.0 ft gives 304.8 and 609.6 mm, with the centre at 457.2. A section height
                ' of 300 then gives a range from 307 to 607 after CInt.
                If Abs(GriderClass.GetGirderXS(girderAreaGraphy, curJcl) - 1) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curJcl, girderDownHeight, girderUpHeight)
                Else
                    ' For a model element the owner view id is invalid, so GetElement returns
                    ' Nothing and BoundingBox gives the model-space box. The factor 304.8 converts
                    ' feet to mm.
                    Dim girderBoundingBox As BoundingBoxXYZ = curJcl.BoundingBox(m_doc.GetElement(curJcl.OwnerViewId))
                    Dim girderMaxHeight As Double = girderBoundingBox.Max.Z * 304.8
                    Dim girderMinHeight As Double = girderBoundingBox.Min.Z * 304.8
                    Dim centerHeight As Double = (girderMaxHeight + girderMinHeight) / 2
                    Dim jclXSHeight As Integer = 0
                    ' Fills jclXSHeight, which is split evenly above and below centerHeight.
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curJcl, jclXSHeight, 0, m_app)
                    girderUpHeight = CInt(centerHeight + jclXSHeight / 2)
                    girderDownHeight = CInt(centerHeight - jclXSHeight / 2)
                End If
                ' Only JCL elements whose constructed plan area overlaps zd's outline are stored.
                Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(curJcl)
                If Not IsNothing(girderAreaObj) AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy(zdAreaGraphy, girderAreaObj) Then
                    Dim overObjClass As New OverObjClass
                    overObjClass.obj = girderAreaObj
                    overObjClass.upHeight = girderUpHeight
                    overObjClass.downHeight = girderDownHeight
                    overObjClass.id = curJcl.Id.IntegerValue
                    colAreaObj.Add(overObjClass)
                End If
            Next
        End If

        If Not IsNothing(colCrossZj) AndAlso colCrossZj.Count > 0 Then
            For Each curZj As Element In colCrossZj
                Dim poleUpHeight As Double = 0
                Dim poleDownHeight As Double = 0
                Dim poleAreaGraphy As GraphicsBlock = Nothing
                ' The heights and the plan area come from two separate calls. A missing area, or
                ' one that does not overlap zd, skips the element.
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curZj, poleUpHeight, poleDownHeight)
                ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curZj, poleAreaGraphy)
                If Not IsNothing(poleAreaGraphy) AndAlso _
                    GraphicsMathLib.OverlayClass.IsOverGraphy(zdAreaGraphy, poleAreaGraphy) Then
                    Dim overObjClass As New OverObjClass
                    overObjClass.obj = poleAreaGraphy
                    overObjClass.upHeight = poleUpHeight
                    overObjClass.downHeight = poleDownHeight
                    overObjClass.id = curZj.Id.IntegerValue

                    colAreaObj.Add(overObjClass)
                End If

            Next
        End If

        Dim colSortEntity As New Collection
        ' Single-entry collections keyed by code, passed to the ordering call in the second pass.
        colSortEntity.Add(ResourceStrCptModel.PublicBriefCodeF, ResourceStrCptModel.PublicBriefCodeF)
        Dim colSortEntity1 As New Collection
        colSortEntity1.Add(ResourceStrCptModel.PublicBriefCodeJCL, ResourceStrCptModel.PublicBriefCodeJCL)

        ' Second pass. Each band piece from the first pass is clipped against every stored area,
        ' now including the JCL entries and the A, Z, Z1 and Dh entries.
        For Each iLineOverObj As OverObjClass In colOverObj
            Dim colCurLineOverObj As New Collection
            For Each owerObj As OverObjClass In colAreaObj
                Dim overObj() As GraphicsBlock = Nothing
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, iLineOverObj.obj, owerObj.obj, overObj)
                If Not IsNothing(overObj) Then
                    For Each resObj As GraphicsBlock In overObj
                        colCurLineOverObj.Add(resObj)
                        colCurLineOverObj.Add(owerObj.upHeight)
                        colCurLineOverObj.Add(owerObj.downHeight)
                        colCurLineOverObj.Add(owerObj.id)
                    Next
                End If
            Next
            If colCurLineOverObj.Count = 0 Then Continue For
            Dim colOrderResult As Collection = Nothing
            ' Unlike the first pass, this call passes the two code collections.
            GetOrderObjParamWithoutRepeat(iLineOverObj.obj, colSortEntity, colSortEntity1, colCurLineOverObj, colOrderResult)
            If IsNothing(colOrderResult) OrElse colOrderResult.Count = 0 Then Continue For
            For indexCurOrderObj As Integer = 1 To colOrderResult.Count Step 4
                ' C-class pieces match neither branch below, so they add nothing in this pass.
                If Not colOrderResult.Item(indexCurOrderObj + 3) = 0 Then
                    Dim curClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(colOrderResult.Item(indexCurOrderObj + 3))), m_doc, ResourceStrVariableName.PropertyClass)
                    Dim overHeight As Double = 0
                    ' Compares the band, from its top down XSHeight, with the height pair stored
                    ' for the piece. overHeight receives the shared height in mm.
                    If (BaseGraphy.IsCross(iLineOverObj.upHeight, iLineOverObj.downHeight, colOrderResult.Item(indexCurOrderObj + 1), _
                                       colOrderResult.Item(indexCurOrderObj + 2), overHeight)) Then
                        If curClassName = ResourceStrCptModel.PublicBriefCodeJCL Then
                            ' A JCL covering the full band height counts as length, which is later
                            ' multiplied by XSHeight. A partial cover counts directly as area. For
                            ' example, with XSHeight 300, an overlap of 120 on a 2000 mm piece
                            ' adds 240,000 mm² to jclArea.
                            If Abs(overHeight - XSHeight) < Precision Then
                                jclLen = jclLen + DirectCast(colOrderResult.Item(indexCurOrderObj), GraphicsBlock).CalcLen
                            Else
                                jclArea = jclArea + DirectCast(colOrderResult.Item(indexCurOrderObj), GraphicsBlock).CalcLen * overHeight
                            End If
                        ElseIf curClassName = ResourceStrCptModel.PublicBriefCodeA _
                            OrElse curClassName = ResourceStrCptModel.PublicBriefCodeZ _
                            OrElse curClassName = ResourceStrCptModel.PublicBriefCodeZ1 _
                            OrElse curClassName = ResourceStrCptModel.PublicBriefCodeDh Then
                            ' For example, a 400 mm piece of a Z element whose height range meets
                            ' the band adds 400 to zjLen, whatever the overlap height.
                            zjLen = zjLen + DirectCast(colOrderResult.Item(indexCurOrderObj), GraphicsBlock).CalcLen
                        End If
                    End If
                End If
            Next
        Next

        ' Only the covered length is returned. The deductions travel back through the ByRef
        ' arguments.
        Return totalLen
    End Function


    Private Function GetZDSolid(ByVal zd As Element) As Solid
        ' Merges the fine-detail solids into one, or returns Nothing when the element has none.
        Dim zdSolid() As Solid = _
            CalcGeometry3D.GetSolids(zd, False, ViewDetailLevel.Fine)
        Dim solidVal As Solid = Nothing
        If Not IsNothing(zdSolid) AndAlso zdSolid.Length > 0 Then
            ' GetUnionSolid merges the array into one solid. An empty or missing array leaves the
            ' result Nothing.
            solidVal = Intersect.GetUnionSolid(zdSolid)
        End If
        Return solidVal
    End Function

    ''' <summary>
    ''' 获取支墩的面数组
    ''' </summary>
    Public Function GetZDModuleFaces(ByVal zd As Element, _
                                      ByVal bottomFaceArr As FaceArray, _
                                      ByVal moduleAndBottomFaceArr As FaceArray, _
                                      ByRef bottomArea As Double) As FaceArray
        ' Sorts the faces of zd's merged solid. Upward planar faces go nowhere. Downward planar
        ' faces go to bottomFaceArr and moduleAndBottomFaceArr and add to bottomArea in m². Other
        ' planar faces and all non-planar faces go to the returned array and to
        ' moduleAndBottomFaceArr. bottomArea is added to, never reset. An empty array is returned
        ' when there is no solid.
        Dim retFaceArray As FaceArray = New FaceArray
        ' The merged solid is rebuilt with the same GetSolids call as GetZDSolid, so the faces
        ' come from an equal solid, not from the zdSolid object CalcZD holds.
        Dim zdSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(zd, False, ViewDetailLevel.Fine))
        If IsNothing(zdSolid) Then Return retFaceArray
        For Each iFace As Face In zdSolid.Faces
            If TypeOf iFace Is PlanarFace Then
                ' A planar face has the same normal everywhere, so one sample point is enough.
                ' Precision is the tolerance on the Z component.
                If Not (Abs(iFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < Precision) Then
                    If Abs(iFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < Precision Then
                        bottomFaceArr.Append(iFace)
                        moduleAndBottomFaceArr.Append(iFace)
                        ' For example, a bottom face of 10.764 ft² adds about 1.0 m².
                        bottomArea = bottomArea + iFace.Area * 0.3048 * 0.3048
                    Else
                        moduleAndBottomFaceArr.Append(iFace)
                        retFaceArray.Append(iFace)
                    End If
                End If
            Else
                ' Curved faces are not sorted by normal. They always count as side faces, and they
                ' also appear in moduleAndBottomFaceArr.
                retFaceArray.Append(iFace)
                moduleAndBottomFaceArr.Append(iFace)
            End If
        Next
        Return retFaceArray
    End Function

    ''' <summary>
    ''' Calc calls this right before GetAllInterElems. It also resets colZD1 and colZD2 of this
    ''' class. ColDcInterDc is not reset here; CalcZD resets it before use.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        ' Gives every shared collection a fresh instance, because GetAllInterElems only adds to
        ' them.
        colZJ = New Collection
        colPole = New Collection
        colMtj = New Collection
        colSlabEdge = New Collection
        colJKKW = New Collection
        colJCL = New Collection
        colDLJC = New Collection
        colJSJ = New Collection
        colTXJC = New Collection
        colJCLDc = New Collection


        colDc1 = New Collection
        colDc2 = New Collection
        colZM1 = New Collection
        colZM2 = New Collection
        colZD = New Collection
        colZD1 = New Collection
        colZD2 = New Collection
        colTf = New Collection
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection
    End Sub

    ''' <summary>
    ''' Filters colCrossZM into colInterZm by class, host and position. CalcZdZmVol calls it with
    ''' colZM1 and curEle.
    ''' </summary>
    Public Overrides Sub GetIntersectZm(ByVal curHost As Element, ByVal colCrossZM As Collection, _
                                        ByRef colInterZm As Collection)
        ' Keeps class H elements hosted by a J, C or Dlc element. A Dlc host counts only if its id
        ' is not below curHost's. The element must also overlap curHost in elevation and, in plan,
        ' the combined box of the whole colCrossZM; a missing box lets it through. colInterZm is
        ' created if it is Nothing and is added to, not cleared.
        If IsNothing(colCrossZM) Then Exit Sub

        If IsNothing(colInterZm) Then colInterZm = New Collection

        Dim hostBottomHeight As Double = 0
        Dim hostTopHeight As Double = 0
        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, curHost, hostBottomHeight, hostTopHeight)
        Dim colCrossZMParam As BoundingBoxXYZ = Nothing
        ' Builds one combined box for the whole group, and each kept element must cross it in
        ' plan.
        GetZMArrayBoundingBox(m_doc, colCrossZM, V3D, colCrossZMParam)
        Dim compClassName As String = String.Empty
        Dim hostDc As Element = Nothing
        Dim hostDcClassName As String = String.Empty
        For Each curElem As Element In colCrossZM
            compClassName = RevitLib.RevitDBOClass.GetProperValue(curElem, m_doc, ResourceStrVariableName.PropertyClass)
            If compClassName <> ResourceStrCptModel.PublicBriefCodeH Then
                Continue For
            End If
            hostDc = GetComponentHost(curElem)
            If Not IsNothing(hostDc) Then
                hostDcClassName = RevitLib.RevitDBOClass.GetProperValue(hostDc, _
                                                                m_doc, ResourceStrVariableName.PropertyClass)
                If hostDcClassName = ResourceStrCptModel.PublicBriefCodeJ _
                    OrElse hostDcClassName = ResourceStrCptModel.PublicBriefCodeC _
                    OrElse hostDcClassName = ResourceStrCptModel.PublicBriefCodeDlc Then
                    If hostDcClassName <> ResourceStrCptModel.PublicBriefCodeDlc _
                        OrElse hostDc.Id.IntegerValue >= curHost.Id.IntegerValue Then
                        Dim curBottomHeight As Double = 0
                        Dim curTopHeight As Double = 0
                        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, curElem, curBottomHeight, curTopHeight)
                        Dim overHeight As Integer = 0
                        ' For example, a host from 0 to 1000 and an element from 800 to 1200
                        ' overlap by 200, so the element goes on to the plan test.
                        If BaseGraphy.IsCross(hostBottomHeight, hostTopHeight, curBottomHeight, curTopHeight, overHeight) Then
                            Dim fmBoundingBox As BoundingBoxXYZ = Nothing
                            GetElementBoundingBox(m_doc, curElem, V3D, fmBoundingBox)
                            If IsNothing(colCrossZMParam) _
                                OrElse IsNothing(fmBoundingBox) _
                                OrElse IsBoundingBoxCrossXY(colCrossZMParam, fmBoundingBox) Then
                                colInterZm.Add(curElem)
                            End If

                        End If
                    End If

                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' 找到相交的垫层组合
    ''' </summary>
    Public Overrides Sub GetIntersectDc(ByVal colCurDcElem As Collection, ByRef colInterDc As Collection)
        ' Keeps Dc elements from colDc2 hosted by a J, C or Dlc element whose plan box overlaps
        ' the combined box of colCurDcElem. A missing box lets the element through.
        If IsNothing(colCurDcElem) Then Exit Sub
        Dim colCrossDcParam As BoundingBoxXYZ = Nothing
        ' This is the combined plan box of the current Dc group, against which each candidate is
        ' tested.
        GetZMArrayBoundingBox(m_doc, colCurDcElem, V3D, colCrossDcParam)
        ' Returns before creating colInterDc when colDc2 is empty, so colInterDc can stay Nothing.
        If colDc2.Count = 0 Then Exit Sub
        If IsNothing(colInterDc) Then colInterDc = New Collection

        Dim compClassName As String = String.Empty
        Dim hostDc As Element = Nothing
        Dim hostDcClassName As String = String.Empty
        If Not IsNothing(colDc2) AndAlso colDc2.Count > 0 Then
            ' Only colDc2 is searched. GetAllInterElems fills it with Dc elements hosted by an
            ' element other than dlct.
            For Each curElem As Element In colDc2
                compClassName = RevitLib.RevitDBOClass.GetProperValue(curElem, m_doc, ResourceStrVariableName.PropertyClass)
                If compClassName <> ResourceStrCptModel.PublicBriefCodeDc Then
                    Continue For
                End If
                hostDc = GetComponentHost(curElem)
                If IsNothing(hostDc) Then Continue For
                hostDcClassName = RevitLib.RevitDBOClass.GetProperValue(hostDc, _
                                                                m_doc, ResourceStrVariableName.PropertyClass)
                If hostDcClassName = ResourceStrCptModel.PublicBriefCodeJ _
                    OrElse hostDcClassName = ResourceStrCptModel.PublicBriefCodeC _
                    OrElse hostDcClassName = ResourceStrCptModel.PublicBriefCodeDlc Then
                    ' A Dlc host counts only if its id is not below curEle's.
                    If hostDcClassName <> ResourceStrCptModel.PublicBriefCodeDlc _
                    OrElse hostDc.Id.IntegerValue >= curEle.Id.IntegerValue Then
                        Dim fmBoundingBox As BoundingBoxXYZ = Nothing
                        GetElementBoundingBox(m_doc, curElem, V3D, fmBoundingBox)
                        If IsNothing(colCrossDcParam) _
                                OrElse IsNothing(fmBoundingBox) _
                                OrElse IsBoundingBoxCrossXY(colCrossDcParam, fmBoundingBox) Then
                            colInterDc.Add(curElem)
                        End If
                    End If

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取相交的土方构件
    ''' </summary>
    Public Overrides Sub GetIntersectTF(ByVal tfElem As Element, _
                                                ByRef tfInterCat As TFIntersectCategory)
        ' In single or partial calculation mode, Revit is asked for generic-model family instances
        ' touching tfElem. A full calculation uses colTf as collected by GetAllInterElems.
        If IsNothing(tfElem) Then Exit Sub
        Dim colInterTf As New Collection

        ' These flags choose between a fresh Revit query and the colTf collected for this run.
        If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
            ' Only FamilyInstance elements of the generic-model category are returned.
            Dim collInterTf As List(Of Element) = Intersect.GetIntersectElementWithoutExpend(m_doc, tfElem, GetType(FamilyInstance), BuiltInCategory.OST_GenericModel)
            If IsNothing(collInterTf) OrElse collInterTf.Count = 0 Then Exit Sub
            For Each elemtf As Element In collInterTf
                colInterTf.Add(elemtf)
            Next
        Else
            If Not IsNothing(colTf) AndAlso colTf.Count > 0 Then
                For Each elemtf As Element In colTf
                    colInterTf.Add(elemtf)
                Next
            End If
        End If

        If IsNothing(colInterTf) OrElse colInterTf.Count = 0 Then Exit Sub
        ' The category object is created only when missing. Otherwise new elements are added to
        ' what it already holds.
        If IsNothing(tfInterCat) Then tfInterCat = New TFIntersectCategory
        Dim interClassName As String = String.Empty
        Dim hostTf As Element = Nothing
        Dim hostTFClassName As String = String.Empty
        If Not IsNothing(colInterTf) AndAlso colInterTf.Count > 0 Then
            For Each curElem As Element In colInterTf
                interClassName = RevitLib.RevitDBOClass.GetProperValue(curElem, _
                                                                       m_doc, _
                                                                       ResourceStrVariableName.PropertyClass)
                ' Kwqb elements always go to the JKKW group. Kwtf elements are grouped by their
                ' host's class: C, J or Dlc.
                If interClassName = ResourceStrCptModel.PublicBriefCodeKwqb Then
                    tfInterCat.colIntersectJKKWTF.Add(curElem)
                ElseIf interClassName = ResourceStrCptModel.PublicBriefCodeKwtf Then
                    hostTf = GetComponentHost(curElem)
                    If IsNothing(hostTf) Then Continue For
                    hostTFClassName = RevitLib.RevitDBOClass.GetProperValue(hostTf, _
                                                                           m_doc, _
                                                                           ResourceStrVariableName.PropertyClass)
                    If hostTFClassName = ResourceStrCptModel.PublicBriefCodeJ _
                        OrElse hostTFClassName = ResourceStrCptModel.PublicBriefCodeC _
                        OrElse hostTFClassName = ResourceStrCptModel.PublicBriefCodeDlc Then
                        If hostTFClassName = ResourceStrCptModel.PublicBriefCodeC Then

                            ' Kwtf elements hosted by a C element go to the MTJ group, and those
                            ' hosted by a J element go to the DLJC group.
                            tfInterCat.colIntersectMTJTF.Add(curElem)

                        ElseIf hostTFClassName = ResourceStrCptModel.PublicBriefCodeJ Then
                            tfInterCat.colIntersectDLJCTF.Add(curElem)

                        ElseIf hostTFClassName = ResourceStrCptModel.PublicBriefCodeDlc Then
                            ' Here the Kwtf element's own id is compared with tfElem's, not its
                            ' host's id.
                            If curElem.Id.IntegerValue >= tfElem.Id.IntegerValue Then
                                tfInterCat.colIntersectZDTF.Add(curElem)
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' 按照要求排序计算条目
    ''' </summary>
    Public Overrides Sub OrderCountItem(ByRef countItem As Collection)
        ' A missing or empty list is left as it is. The nine fixed names are therefore added only
        ' when there is at least one incoming name.
        If IsNothing(countItem) OrElse countItem.Count = 0 Then
            Exit Sub
        End If
        ' The nine names added here always come first and in this order. Every other incoming name
        ' follows in its original order, and repeated names are dropped. The order matters.
        ' CountItemZZTF and CountItemZFTF fill qdLine and qdVolume and their solids.
        ' CountItemZZTJJKZTJ and CountItemDBSZMJJKZTJ read those values and fill qdLineHTT and
        ' qdZM. CountItemLLXJXS reads qdLine and qdLineHTT, and CountKWXS reads qdVolume and qdZM.
        ' Moving an item ahead of the one that feeds it makes it work from initial zeros. The nine
        ' names are added whether or not the incoming list holds them, so CalcZD visits each of
        ' them for every element.
        Dim orderCountCollecction As New Collection
        orderCountCollecction.Add(ResourceStrVariableName.CountItemBKDDGJTJ, _
                                  ResourceStrVariableName.CountItemBKDDGJTJ)
        orderCountCollecction.Add(ResourceStrVariableName.CountItemZMQSMJ, _
                                  ResourceStrVariableName.CountItemZMQSMJ)
        orderCountCollecction.Add(ResourceStrVariableName.CountItemBGTJ, _
                                  ResourceStrVariableName.CountItemBGTJ)
        orderCountCollecction.Add(ResourceStrVariableName.CountItemZZTF, _
                                  ResourceStrVariableName.CountItemZZTF)
        orderCountCollecction.Add(ResourceStrVariableName.CountItemZFTF, _
                                  ResourceStrVariableName.CountItemZFTF)
        orderCountCollecction.Add(ResourceStrVariableName.CountItemZZTJJKZTJ, _
                                  ResourceStrVariableName.CountItemZZTJJKZTJ)
        orderCountCollecction.Add(ResourceStrVariableName.CountItemDBSZMJJKZTJ, _
                                  ResourceStrVariableName.CountItemDBSZMJJKZTJ)
        orderCountCollecction.Add(ResourceStrVariableName.CountItemLLXJXS, _
                                  ResourceStrVariableName.CountItemLLXJXS)
        orderCountCollecction.Add(ResourceStrVariableName.CountKWXS, _
                                  ResourceStrVariableName.CountKWXS)
        For Each itemName As String In countItem
            ' Contains checks the key, which is the item name, so a name already placed is
            ' skipped.
            If Not orderCountCollecction.Contains(itemName) Then
                orderCountCollecction.Add(itemName, itemName)
            End If
        Next
        ' The caller's variable now points at the new collection, because countItem is passed
        ' ByRef.
        countItem = orderCountCollecction
    End Sub

    ''' <summary>
    ''' 获取土方工程量扣减计算规则
    ''' </summary>
    Public Overrides Sub SetTFDeduction(ByRef tfDed As TFDeductionSetting)
        ' Only the JKKW, MTJ, DLJC and ZD deductions are set here. The other flags keep the values
        ' a new TFDeductionSetting starts with.
        tfDed = New TFDeductionSetting
        tfDed.isJKKW = True
        tfDed.isMTJ = True
        tfDed.isDLJC = True
        tfDed.isZD = True
    End Sub

    ''' <summary>
    ''' 获取回填土的扣减计算规则
    ''' </summary>
    Public Overrides Sub SetHTTDeduction(ByRef httDed As HTTDeductionSetting)
        ' Ten flags are set, including TF, pole, DC and ZM, which SetTFDeduction does not set.
        httDed = New HTTDeductionSetting
        httDed.isTF = True
        httDed.isMTJ = True
        httDed.isDLJC = True
        httDed.isZD = True
        httDed.isJSJ = True
        httDed.isJCL = True
        httDed.isTXJC = True
        httDed.isPole = True
        httDed.isDC = True
        httDed.isZM = True
    End Sub

    Private Function GetIntersectArea(ByVal curSolid As Solid, _
                                     ByVal curFaceArr As FaceArray, _
                                    ByVal zdInterElem As ZDInterElem, _
                                     ByRef col3DCheckId As Collection, _
                                     ByVal CalcItem As String) As VolumeModuleInfo
        ' Returns the area in m² to subtract for each category from the faces in curFaceArr. All
        ' values are zero when curSolid or zdInterElem is Nothing. colAlreadyToBottom collects
        ' entries from every category and is passed to AddErrorInfo once at the end.
        Dim zdInterVol As New VolumeModuleInfo
        If IsNothing(curSolid) OrElse IsNothing(zdInterElem) Then Return zdInterVol
        Dim interSolid As Solid = curSolid
        ' Shared by all the category calls below and reported once at the end by AddErrorInfo.
        Dim colAlreadyToBottom As New Collection
        Dim colErrorEntInfor As New Collection

        Dim colMtjAndSlabedge As Collection = Nothing
        ' Mtj elements and slab edges are measured as one category.
        AddTwoCollection(zdInterElem.ColInterMtj, zdInterElem.ColInterSlabEdge, colMtjAndSlabedge)

        Dim MtjModuleSolid As New List(Of CptLib.SolidInfo)
        Dim MtjDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim OtherMtjModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        ' Each call fills two SolidInfo lists for one category. The projection step below passes
        ' them to GetAreaGraphyParam.
        GetInterAndDiffSolid(interSolid, colMtjAndSlabedge, MtjModuleSolid, MtjDifModuleSolid, colAlreadyToBottom, False)

        Dim ZJModuleSolid As New List(Of CptLib.SolidInfo)
        Dim ZJModuleSolidDif As New List(Of CptLib.SolidInfo)
        Dim ZJOtherModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.ColInterZJ, _
                             ZJModuleSolid, ZJModuleSolidDif, _
                             colAlreadyToBottom, False)
        Dim DlctModuleSolid As New List(Of CptLib.SolidInfo)
        Dim dlctDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim DLCTOtherModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.ColInterDLJC, _
                             DlctModuleSolid, dlctDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim ZDModuleSolid As New List(Of CptLib.SolidInfo)
        Dim zdDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim ZDOtherModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        ' The two Dlc lists get separate pairs of lists here, but both share priority 4 below.
        GetInterAndDiffSolid(interSolid, zdInterElem.ColInterZD1, _
                             ZDModuleSolid, zdDifModuleSolid, _
                             colAlreadyToBottom, False)

        Dim oldZdModuleSolid As New List(Of CptLib.SolidInfo)
        Dim oldZdDifModuleSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.ColInterZD2, _
                             oldZdModuleSolid, oldZdDifModuleSolid, _
                             colAlreadyToBottom, False)

        Dim JSJModuleSolid As New List(Of CptLib.SolidInfo)
        Dim JSJDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim JSJOtherModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        ' JSJ elements go through their own variant of the split.
        GetInterAndDiffSolidJSJ(interSolid, zdInterElem.ColInterJSJ, _
                             JSJModuleSolid, JSJDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim jclModuleSolid As New List(Of CptLib.SolidInfo)
        Dim jclDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim otherJclModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.ColInterJCL, _
                             jclModuleSolid, jclDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim TXJCModuleSolid As New List(Of CptLib.SolidInfo)
        Dim txjcDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim otherTXJCModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.ColInterTXJC, _
                             TXJCModuleSolid, txjcDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim KJZModuleSolid As New List(Of CptLib.SolidInfo)
        Dim KJZDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim otherKJZModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.colInterKJZ, _
                             KJZModuleSolid, KJZDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim QZModuleSolid As New List(Of CptLib.SolidInfo)
        Dim QZDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim otherQZModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.colInterQZ, _
                             QZModuleSolid, QZDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim GirderModuleSolid As New List(Of CptLib.SolidInfo)
        Dim GirderDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim OtherGirderModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.colInterGirder, _
                             GirderModuleSolid, GirderDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim LLModuleSolid As New List(Of CptLib.SolidInfo)
        Dim LLDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim OtherLLModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.colInterLL, _
                             LLModuleSolid, LLDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim TQModuleSolid As New List(Of CptLib.SolidInfo)
        Dim TQDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim OtherTQModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.colInterTQ, _
                             TQModuleSolid, TQDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim XJBModuleSolid As New List(Of CptLib.SolidInfo)
        Dim XJBDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim OtherXJBModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.colInterXJB, _
                             XJBModuleSolid, XJBDifModuleSolid, _
                             colAlreadyToBottom, False)

        Dim DCModuleSolid As New List(Of CptLib.SolidInfo)
        Dim DCDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim OtherDCModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.ColInterDC, _
                             DCModuleSolid, DCDifModuleSolid, _
                             colAlreadyToBottom, False)
        Dim ZMModuleSolid As New List(Of CptLib.SolidInfo)
        Dim ZMDifModuleSolid As New List(Of CptLib.SolidInfo)
        Dim OtherZMModuleInterElemSolid As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(interSolid, zdInterElem.ColInterZM, _
                             ZMModuleSolid, ZMDifModuleSolid, _
                             colAlreadyToBottom, False)

        Dim remAngle As Line = Nothing
        Dim remXYAxis As Line = Nothing
        Dim remOriginPt As XYZ = Nothing
        Dim remVecX As XYZ = Nothing
        Dim remVecY As XYZ = Nothing
        Dim remXRef As Double = 0
        Dim remYRef As Double = 0
        Dim remxyzRef As String = ResourceStrCptModel.LeftSide
        Dim remAxisInfor As New MTJClass.AxisInformation
        ' This is never changed, so the non-planar branch rebuilds every Other list at each
        ' non-planar face it meets.
        Dim islsmtj As Boolean = True
        ' Each face is handled on its own: planar faces by projection, and non-planar faces by
        ' solid overlap.
        For Each iFace As Face In curFaceArr
            If TypeOf (iFace) Is PlanarFace Then
                Dim isMoldFace As Boolean = False
                ' Top and bottom faces are projected as they lie. Other planar faces go through
                ' the local axes from GetRelativeCoordinate. If GetRelativeCoordinate returns
                ' False, the face adds nothing, and this includes top and bottom faces.
                If Math.Abs(iFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < Precision _
                    OrElse Math.Abs(iFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < Precision Then
                    isMoldFace = True
                End If
                ' GetRelativeCoordinate fills the local axes through its ByRef arguments. remXRef
                ' and remYRef stay 0 and are copied unchanged.
                If CalcGeometry3D.GetRelativeCoordinate(iFace, remAngle, remXYAxis, remOriginPt, remVecX, remVecY, remxyzRef) Then
                    remAxisInfor.axisX = remAngle
                    remAxisInfor.axisY = remXYAxis
                    remAxisInfor.originPt = remOriginPt
                    remAxisInfor.vectorX = remVecX
                    remAxisInfor.vectorY = remVecY
                    remAxisInfor.yRef = remYRef
                    remAxisInfor.xRef = remXRef
                    remAxisInfor.xyzRef = remxyzRef
                    Dim transFromArea() As GraphicsWithHole = Nothing
                    If isMoldFace Then
                        ' There are two overloads. Top and bottom faces project directly, and
                        ' other faces project through remAxisInfor.
                        CalcTransform.TransformFaceToAreaGraphy(iFace, transFromArea)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(iFace, remAxisInfor, transFromArea)
                    End If
                    If IsNothing(transFromArea) Then Continue For
                    ' A face can come back as several areas, each possibly with holes, and each
                    ' one is resolved separately.
                    For Each curGraphy1 As GraphicsWithHole In transFromArea
                        Dim allModuleOverObj As List(Of BasicOverObjClass1) = Nothing
                        ' The number passed to each call is the category priority. Results come
                        ' back tagged with it, and the Select below routes each area to its total.
                        ' ZD1 and ZD2 share priority 4, so both add to interZDModule.
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, ZJModuleSolidDif, ZJModuleSolid, remAxisInfor, 1, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, MtjDifModuleSolid, MtjModuleSolid, remAxisInfor, 2, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, dlctDifModuleSolid, DlctModuleSolid, remAxisInfor, 3, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, zdDifModuleSolid, ZDModuleSolid, remAxisInfor, 4, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, oldZdDifModuleSolid, oldZdModuleSolid, remAxisInfor, 4, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, JSJDifModuleSolid, JSJDifModuleSolid, remAxisInfor, 5, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, jclDifModuleSolid, jclModuleSolid, remAxisInfor, 6, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, txjcDifModuleSolid, txjcDifModuleSolid, remAxisInfor, 7, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, KJZDifModuleSolid, KJZDifModuleSolid, remAxisInfor, 8, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, QZDifModuleSolid, QZDifModuleSolid, remAxisInfor, 9, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, GirderDifModuleSolid, GirderModuleSolid, remAxisInfor, 10, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, LLDifModuleSolid, LLModuleSolid, remAxisInfor, 11, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, TQDifModuleSolid, TQDifModuleSolid, remAxisInfor, 12, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, XJBDifModuleSolid, XJBDifModuleSolid, remAxisInfor, 13, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, DCDifModuleSolid, DCDifModuleSolid, remAxisInfor, 14, allModuleOverObj)
                        Call GetAreaGraphyParam(curGraphy1, iFace, isMoldFace, ZMDifModuleSolid, ZMModuleSolid, remAxisInfor, 15, allModuleOverObj)

                        If IsNothing(allModuleOverObj) OrElse allModuleOverObj.Count = 0 Then Continue For
                        Dim basicOverObjClass1 As New BasicOverObjClass1
                        ' The face itself enters the overlap resolution with priority 0.
                        basicOverObjClass1.priority = 0
                        basicOverObjClass1.obj = curGraphy1
                        Dim colResult As List(Of BasicOverObjClass) = Nothing
                        ' Results come back as pieces, each tagged with a priority and an element
                        ' id.
                        GetModuleOverObj(basicOverObjClass1, allModuleOverObj, colResult)
                        If IsNothing(colResult) OrElse colResult.Count = 0 Then Continue For
                        For Each iResult As BasicOverObjClass In colResult
                            ' CalcArea is in mm². For example, 2,500,000 gives 2.5 m².
                            Dim interModule As Double = iResult.obj.CalcArea / 1000 / 1000
                            Select Case iResult.priority
                                Case 1
                                    zdInterVol.interZJModule += interModule
                                Case 2
                                    zdInterVol.interMtjModule += interModule
                                Case 3
                                    zdInterVol.interDlctModule += interModule
                                Case 4
                                    zdInterVol.interZDModule += interModule
                                Case 5
                                    zdInterVol.interJsjModule += interModule

                                Case 6
                                    zdInterVol.interJCLModule += interModule
                                Case 7
                                    zdInterVol.interTXJCModule += interModule
                                Case 8
                                    zdInterVol.interKJZModule += interModule
                                Case 9
                                    zdInterVol.interQZModule += interModule
                                Case 10
                                    zdInterVol.interGirderModule += interModule
                                Case 11
                                    zdInterVol.interLLModule += interModule
                                Case 12
                                    zdInterVol.interTQModule += interModule
                                Case 13

                                    zdInterVol.interXJBModule += interModule
                                Case 14
                                    zdInterVol.interDcModule += interModule

                                Case 15
                                    zdInterVol.interZMModule += interModule
                            End Select
                            ' Each element id is recorded only once. The list is used by
                            ' GetDedectionsCheckContent.
                            If Not col3DCheckId.Contains(iResult.id.ToString) Then
                                col3DCheckId.Add(iResult.id, iResult.id.ToString)
                            End If
                        Next
                    Next
                End If
            Else
                ' Non-planar faces are not projected. Their deductions come from the intersecting
                ' solids through GetNeedSubArea.
                If islsmtj Then
                    ' Every list in this branch is built from zdInterElem by solid overlap, not
                    ' taken from the projection lists above.
                    ZJOtherModuleInterElemSolid = GetInterSolid(zdInterElem.ColInterZJ, _
                               interSolid, colAlreadyToBottom, False)
                    OtherMtjModuleInterElemSolid = GetInterSolid(colMtjAndSlabedge, _
                                interSolid, colAlreadyToBottom, False)
                    DLCTOtherModuleInterElemSolid = GetInterSolid(zdInterElem.ColInterDLJC, _
                                interSolid, colAlreadyToBottom, False)
                    Dim colInterZDAll As Collection = Nothing
                    ' Here both Dlc lists merge into one list, so their overlaps add to
                    ' interZDModule together.
                    AddTwoCollection(zdInterElem.ColInterZD1, zdInterElem.ColInterZD2, colInterZDAll)
                    ZDOtherModuleInterElemSolid = GetInterSolid(colInterZDAll, _
                                interSolid, colAlreadyToBottom, False)

                    otherJclModuleInterElemSolid = GetInterSolid(zdInterElem.ColInterJCL, _
                                 interSolid, colAlreadyToBottom, False)
                    otherTXJCModuleInterElemSolid = GetInterSolid(zdInterElem.ColInterTXJC, _
                                interSolid, colAlreadyToBottom, False)
                    otherKJZModuleInterElemSolid = GetInterSolid(zdInterElem.colInterKJZ, _
                                interSolid, colAlreadyToBottom, False)
                    otherQZModuleInterElemSolid = GetInterSolid(zdInterElem.colInterQZ, _
                                interSolid, colAlreadyToBottom, False)
                    OtherGirderModuleInterElemSolid = GetInterSolid(zdInterElem.colInterGirder, _
                                interSolid, colAlreadyToBottom, False)
                    OtherLLModuleInterElemSolid = GetInterSolid(zdInterElem.colInterLL, _
                                interSolid, colAlreadyToBottom, False)
                    OtherTQModuleInterElemSolid = GetInterSolid(zdInterElem.colInterTQ, _
                                interSolid, colAlreadyToBottom, False)
                    OtherXJBModuleInterElemSolid = GetInterSolid(zdInterElem.colInterXJB, _
                                interSolid, colAlreadyToBottom, False)
                    OtherDCModuleInterElemSolid = GetInterSolid(zdInterElem.ColInterDC, _
                                interSolid, colAlreadyToBottom, False)
                    OtherZMModuleInterElemSolid = GetInterSolid(zdInterElem.ColInterZM, _
                                interSolid, colAlreadyToBottom, False)
                End If
                ' GetNeedSubArea returns the part of this face taken by one category's solids. The
                ' totals accumulate over all faces.
                zdInterVol.interZJModule += GetNeedSubArea(iFace, ZJOtherModuleInterElemSolid, True)
                zdInterVol.interMtjModule += GetNeedSubArea(iFace, OtherMtjModuleInterElemSolid, True)

                zdInterVol.interDlctModule += GetNeedSubArea(iFace, DLCTOtherModuleInterElemSolid, True)
                zdInterVol.interZDModule += GetNeedSubArea(iFace, ZDOtherModuleInterElemSolid, True)
                zdInterVol.interJsjModule += GetNeedSubArea(iFace, JSJOtherModuleInterElemSolid, True)
                zdInterVol.interJCLModule += GetNeedSubArea(iFace, otherJclModuleInterElemSolid, True)
                zdInterVol.interTXJCModule += GetNeedSubArea(iFace, otherTXJCModuleInterElemSolid, True)

                zdInterVol.interKJZModule += GetNeedSubArea(iFace, otherKJZModuleInterElemSolid, True)
                zdInterVol.interQZModule += GetNeedSubArea(iFace, otherQZModuleInterElemSolid, True)
                zdInterVol.interGirderModule += GetNeedSubArea(iFace, OtherGirderModuleInterElemSolid, True)
                zdInterVol.interLLModule += GetNeedSubArea(iFace, OtherLLModuleInterElemSolid, True)
                zdInterVol.interTQModule += GetNeedSubArea(iFace, OtherTQModuleInterElemSolid, True)
                zdInterVol.interXJBModule += GetNeedSubArea(iFace, OtherXJBModuleInterElemSolid, True)
                zdInterVol.interDcModule += GetNeedSubArea(iFace, OtherDCModuleInterElemSolid, True)
                zdInterVol.interZMModule += GetNeedSubArea(iFace, OtherZMModuleInterElemSolid, True)
            End If
        Next


        ' Entries from every category are reported in one call.
        AddErrorInfo(curEle, colAlreadyToBottom, CalcItem)
        Return zdInterVol
    End Function
    ''' <summary>
    ''' 获取和柱子相交的物体体积
    ''' </summary>
    Private Overloads Function GetIntersectVolume(ByVal curSolid As Solid, _
                                      ByVal isDedJsjHole As Boolean, _
                                     ByVal zdInterElem As ZDInterElem, _
                                      ByRef col3DCheckId As Collection, _
                                        ByVal CalcItem As String) As VolumeModuleInfo
        ' Returns the volume in m³ for each category. Each helper result is divided by 1000³; for
        ' example, 500,000,000 becomes 0.5 m³. All values are zero when curSolid or zdInterElem is
        ' Nothing. All categories share colAlreadyToBottom and col3DCheckId.
        Dim zdInterVol As New VolumeModuleInfo
        If IsNothing(curSolid) OrElse IsNothing(zdInterElem) Then Return zdInterVol
        Dim interSolid As Solid = curSolid
        ' Shared by every category call below and reported once by AddErrorInfo.
        Dim colAlreadyToBottom As New Collection

        ' The overload taking a collection returns the overlap with interSolid. The same False
        ' flag is passed for every category.
        zdInterVol.interZJVol = GetIntersectVolume(zdInterElem.ColInterZJ, _
                                                  interSolid, _
                                                  colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000
        zdInterVol.interMtjVol = GetIntersectVolume(zdInterElem.ColInterMtj, _
                                                  interSolid, _
                                                  colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000
        zdInterVol.interDlctVol = GetIntersectVolume(zdInterElem.ColInterDLJC, _
                                                    interSolid, _
                                                    colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000
        zdInterVol.interZDVol = GetIntersectVolume(zdInterElem.ColInterZD1, _
                                                    interSolid, _
                                                    colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000

        ' This runs whenever ColInterJSJ is set. CalcZDVol sets it only under RuleDSDCHCJ.
        zdInterVol.interJsjHoleVol = GetIntersectVolumeJSJHole(zdInterElem.ColInterJSJ, _
                                               interSolid, _
                                               colAlreadyToBottom, col3DCheckId) / 1000 / 1000 / 1000

        zdInterVol.interKJZVol = GetIntersectVolume(zdInterElem.colInterKJZ, _
                                                interSolid, _
                                                colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000
        zdInterVol.interQZVol = GetIntersectVolume(zdInterElem.colInterQZ, _
                                               interSolid, _
                                               colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000
        zdInterVol.interGirderVol = GetIntersectVolume(zdInterElem.colInterGirder, _
                                               interSolid, _
                                               colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000
        zdInterVol.interLLVol = GetIntersectVolume(zdInterElem.colInterLL, _
                                               interSolid, _
                                               colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000
        zdInterVol.interTQVol = GetIntersectVolume(zdInterElem.colInterTQ, _
                                               interSolid, _
                                               colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000
        zdInterVol.interXJBVol = GetIntersectVolume(zdInterElem.colInterXJB, _
                                               interSolid, _
                                               colAlreadyToBottom, col3DCheckId, False) / 1000 / 1000 / 1000


        ' Entries from every category are reported in one call.
        AddErrorInfo(curEle, colAlreadyToBottom, CalcItem)
        Return zdInterVol
    End Function

    Private Sub GetAllInterElems(ByVal doc As Document, ByVal dlct As Element)
        ' The elements found here are candidates only. The Filter and GetIntersect routines narrow
        ' them later.
        Dim colAllElem As List(Of Element) = _
            Intersect.GetAllIntersectElemInBox(doc, _
                                             dlct, False, False, False)
        ' When nothing is found, the collections stay as InitIntersectComponent left them, empty.
        If IsNothing(colAllElem) Then
            Exit Sub
        End If
        ' Sorts every element found in the bounding box of dlct into the shared collections by its
        ' class code. InitIntersectComponent must run first, because every branch adds to those
        ' collections.
        For Each iElem As Element In colAllElem
            ' Without this test, dlct would land in colZD and colZD2, because its id is not lower
            ' than its own.
            If iElem.Id.IntegerValue = dlct.Id.IntegerValue Then
                Continue For
            End If
            ' Slab edges are kept only for the two Kjbb codes; any other slab edge is dropped
            ' before classification. Kept edges are added to colSlabEdge and also fall through to
            ' the class switch below.
            If TypeOf (iElem) Is SlabEdge Then
                Dim edgeClassName As String = RevitLib.RevitDBOClass.GetProperValue(iElem, doc, ResourceStrVariableName.PropertyClass)
                ' AndAlso binds tighter than OrElse, so the test reads as: Nothing, or neither of
                ' the two Kjbb codes.
                If IsNothing(edgeClassName) OrElse edgeClassName <> ResourceStrCptModel.PublicBriefCodeKjbb AndAlso edgeClassName <> ResourceStrCptModel.PublicBriefCodeKjbbTK Then
                    Continue For
                Else
                    colSlabEdge.Add(iElem)
                End If
            End If
            Dim classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(iElem, iElem.Document, ResourceStrVariableName.PropertyClass)
            Select Case classname
                Case ResourceStrCptModel.PublicBriefCodeA, _
                        ResourceStrCptModel.PublicBriefCodeZ, _
                        ResourceStrCptModel.PublicBriefCodeZ1, _
                        ResourceStrCptModel.PublicBriefCodeDh
                    colZJ.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeC
                    ' C elements go to colMtj, which feeds the Mtj deductions, the FSXS perimeter
                    ' and the SDJM height test.
                    colMtj.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeJCL
                    colJCL.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeL, _
                        ResourceStrCptModel.PublicBriefCodeKL, _
                        ResourceStrCptModel.PublicBriefCodeWKL
                    colGirder.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeLL
                    colLL.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeKwqb
                    colJKKW.Add(iElem)
                    ' Kwqb elements go to both the JKKW list and colTf. GetIntersectTF later sorts
                    ' them into the JKKW group.
                    colTf.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeXJB
                    colXJB.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeZR
                    colPole.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeKJ
                    ' KJ and QZ elements are also collected in colPole together with ZR elements.
                    colKJZ.Add(iElem)
                    colPole.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeQZ
                    colQZ.Add(iElem)
                    colPole.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeTQ, _
                        ResourceStrCptModel.PublicBriefCodeTQ1
                    colTQ.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeJ
                    ' J elements go to colDLJC, which the DLJC rule pair reads.
                    colDLJC.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeJSJ
                    colJSJ.Add(iElem)
                ' Every Dc element goes to colDc1. colDc2 keeps only those hosted by some other
                ' element, so a Dc element with no host, or hosted by dlct, is left out of it.
                Case ResourceStrCptModel.PublicBriefCodeDc
                    colDc1.Add(iElem)
                    Dim collHost As Element = GetComponentHost(iElem)
                    ' For example, a Dc element hosted by dlct goes to colDc1 only, so
                    ' GetIntersectDc never sees it.
                    If IsNothing(collHost) OrElse collHost.Id = dlct.Id Then
                        Continue For
                    End If
                    colDc2.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeH
                    ' Every H element goes to colZM1. colZM2 keeps only those hosted by some other
                    ' element.
                    Dim colHostDc As Element = GetComponentHost(iElem)
                    colZM1.Add(iElem)
                    If IsNothing(colHostDc) OrElse colHostDc.Id = dlct.Id Then
                        Continue For
                    End If
                    colZM2.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeKwtf
                    ' A Kwtf element goes to colTf only when another element hosts it, while Kwqb
                    ' elements always go to both colJKKW and colTf.
                    Dim zdHost As Element = GetComponentHost(iElem)
                    If IsNothing(zdHost) OrElse zdHost.Id = dlct.Id Then
                        Continue For
                    End If
                    colTf.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeTXJC
                    colTXJC.Add(iElem)
                Case ResourceStrCptModel.PublicBriefCodeDlc
                    colZD.Add(iElem)
                    ' Neighbouring Dlc elements are split by element id: lower ids go to colZD1,
                    ' the rest to colZD2. CalcZDVol deducts only colZD1, so where two Dlc blocks
                    ' overlap, only the one with the higher id deducts the shared part and the
                    ' part is counted once. The test reads curEle rather than dlct, so dlct must
                    ' be curEle, as Calc passes it.
                    If iElem.Id.IntegerValue < curEle.Id.IntegerValue Then
                        colZD1.Add(iElem)
                    Else
                        colZD2.Add(iElem)
                    End If
            End Select


        Next
    End Sub

End Class
