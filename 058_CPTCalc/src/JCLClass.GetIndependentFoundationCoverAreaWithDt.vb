' Computes, for the element passed as JCL, how much of each of its faces is covered by
' intersecting elements, books that area per element category into three VolumeModuleInfo totals,
' and can also work out how much of a second face set stays uncovered. First the shared solid is
' intersected with each category's element collection from jclInterElem, which yields In/Out solid
' lists and gathers problems in collTotal; any reported error aborts the method with Nothing.
' Planar faces are flattened into 2D regions, the category regions lying on them are tagged with
' codes 1 to 17 and resolved through GetModuleOverObj, and each resulting region's area is added
' to the total and to either the horizontal-face or the other-face breakdown. Non-planar faces use
' per-category solid lists built on first need and GetNeedSubArea instead. When isAddDt is set,
' dtFaceArr's area is added to dtArea and the covered parts are subtracted, and only after that
' are errors reported through AddErrorInfo.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure

Imports System.Runtime.InteropServices
Imports CPTCalc.CalcPolyArea2D
Imports CPTCalc.Transaction1
Imports CPTCalc.CommFunc
Imports CPTCalc.Tool
Imports CPTCalc.DbModel
Imports CPTCalc.CalcVolumeClass
Imports CPTCalc.XmlClassModel
Imports CPTCalc.ParamModel
Imports CPTCalc.ExcelHelper
Imports CPTCalc.DelegateClass
Imports CptFacilityClass
Imports CptLib

Partial Public Class JCLClass
    Inherits BasicClass

#Region "独基提取—计算算量"
    ''' <summary>
    ''' 获取 独立基础和与它相交构件的覆盖面积
    ''' </summary>
    ''' <param name="JCL">计算对象</param>
    Private Function GetIndependentFoundationCoverArea(ByVal JCL As Element,
                                                       ByVal curSolid As Solid,
                                                       ByVal curFaceArr As FaceArray,
                                                       ByVal dtFaceArr As FaceArray,
                                                       isAddDt As Boolean,
                                                       ByVal jclInterElem As JCLInterElem,
                                                       ByRef bottomFaceModuleInfo As VolumeModuleInfo,
                                                       ByRef zmBrushInfo As VolumeModuleInfo,
                                                       ByRef dtArea As Double,
                                                       ByRef col3DCheckIdSide As Collection,
                                                       ByRef col3DCheckIdBottom As Collection,
                                                       ByVal calcItem As String,
                                                       ByRef isError As Boolean) As VolumeModuleInfo
        ' vmRtn collects every category's covered area over all faces of curFaceArr. The two ByRef
        ' breakdowns are replaced with fresh objects here, so anything the caller put in them is
        ' discarded. For faces of curFaceArr each vmRtn field ends up equal to the matching
        ' bottomFaceModuleInfo field plus the zmBrushInfo field, because every amount added to
        ' vmRtn is also added to exactly one of them.
        Dim vmRtn As New VolumeModuleInfo()
        bottomFaceModuleInfo = New VolumeModuleInfo()
        zmBrushInfo = New VolumeModuleInfo()
        ' With no solid or no faces there is nothing to measure. The empty result is returned at
        ' once, before any intersection is attempted, so AddErrorInfo is not called on this path
        ' and dtArea is left untouched even when isAddDt is True.
        If curSolid Is Nothing OrElse curFaceArr Is Nothing OrElse curFaceArr.Size = 0 Then
            Return vmRtn
        End If

        '独立基础底部截面，相交JCL
        Dim colInterDC As Collection = Nothing
        ' The raw colInterDC list is not used directly. FilterDc derives colInterDC from it with
        ' respect to JCL, and that filtered collection feeds both DC intersections below as well
        ' as the curved-face list for code 16.
        FilterDc(JCL, jclInterElem.colInterDC, colInterDC)

        '求交面积  独基和所有与之相交的构件
        Dim resultSolid As Solid = curSolid
        ' collTotal is passed by every intersection call below, in both the planar and the
        ' curved-face paths, so it gathers entries from all categories. Its contents are handed to
        ' AddErrorInfo just before the method returns.
        Dim collTotal As New Collection
        Dim colDiffId As New Collection
        Dim colTmp As Collection = Nothing
        ' Slab edges are merged into the Mtj list, so their contact area is booked under code 3
        ' together with Mtj, on planar and curved faces.
        AddTwoCollection(jclInterElem.colInterMtj, jclInterElem.colInterSlabEdge, colTmp)

        ' The listXxxSy lists declared alongside each category start empty. They are only filled,
        ' all at once, the first time a non-planar face is met in either face loop.
        Dim listHJDSy As New List(Of SolidInfo)
        Dim ltInterHjdIn As New List(Of SolidInfo), ltInterHjdOut As New List(Of SolidInfo)
        ' The HJD category uses its own intersection routine, but it follows the same contract as
        ' the rest: it splits results into In and Out lists and may set isError. Returning Nothing
        ' on error, rather than vmRtn, means callers must handle a Nothing result. It also skips
        ' AddErrorInfo, so entries already in collTotal are not reported.
        GetInterSolidHJD(resultSolid, jclInterElem.colInterDBHJD, ltInterHjdIn, ltInterHjdOut, collTotal, isError)
        If isError Then Return Nothing

        Dim listZJSy As New List(Of SolidInfo)
        Dim ltInterZjIn As New List(Of SolidInfo), ltInterZjOut As New List(Of SolidInfo)
        ' resultSolid is assigned once from curSolid and never reassigned. Every category is
        ' therefore intersected against the same unmodified solid, and the order of these calls
        ' affects only the order of entries in collTotal.
        GetInterSolid(resultSolid, jclInterElem.colInterZJ, ltInterZjIn, ltInterZjOut, collTotal, isError)
        If isError Then Return Nothing

        Dim listMTJSy As New List(Of SolidInfo)
        Dim ltInterMtjIn As New List(Of SolidInfo), ltInterMtjOut As New List(Of SolidInfo)
        ' colTmp is the merged Mtj plus slab-edge collection built above. Its In/Out lists are
        ' later tagged as code 3 on every planar face.
        GetInterSolid(resultSolid, colTmp, ltInterMtjIn, ltInterMtjOut, collTotal, isError)
        If isError Then Return Nothing

        Dim listDJCSy As New List(Of SolidInfo)
        Dim ltInterDljcIn As New List(Of SolidInfo), ltInterDljcOut As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterDLJC, ltInterDljcIn, ltInterDljcOut, collTotal, isError)
        If isError Then Return Nothing

        Dim listZDSy As New List(Of SolidInfo)
        Dim ltInterZdIn As New List(Of SolidInfo), ltInterZdOut As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterZD, ltInterZdIn, ltInterZdOut, collTotal, isError)
        If isError Then Return Nothing

        Dim listJSJSy As New List(Of SolidInfo)
        Dim ltInterJsjIn As New List(Of SolidInfo), ltInterJsjOut As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterJSJ, ltInterJsjIn, ltInterJsjOut, collTotal, isError)
        If isError Then Return Nothing

        Dim listPoleSy As New List(Of SolidInfo)
        Dim ltInterPoleIn As New List(Of SolidInfo), ltInterPoleOut As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterPole, ltInterPoleIn, ltInterPoleOut, collTotal, isError)
        If isError Then Return Nothing

        Dim listJclSy As New List(Of SolidInfo)
        Dim ltInterDc1In As New List(Of SolidInfo), ltInterDc1Out As New List(Of SolidInfo)
        ' Both JCL1 and JCL2 results are tagged as code 8, but only on non-horizontal planar
        ' faces. JCL1 goes through GetInterSolid and supplies both In and Out lists, while JCL2
        ' goes through GetInterAndDiffSolid and only its Out list is used later.
        GetInterSolid(resultSolid, jclInterElem.colInterJCL1, ltInterDc1In, ltInterDc1Out, collTotal, isError)
        If isError Then Return Nothing

        Dim listJcl1Sy As New List(Of SolidInfo)
        Dim ltInterDc2In As New List(Of SolidInfo), ltInterDc2Out As New List(Of SolidInfo)
        GetInterAndDiffSolid(resultSolid, jclInterElem.colInterJCL2, ltInterDc2In, ltInterDc2Out, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterTxjcIn As New List(Of SolidInfo), ltInterTxjcOut As New List(Of SolidInfo)
        ' colBottomCrossJcl is used only on horizontal faces, where it takes code 8 in place of
        ' the JCL1/JCL2 lists.
        GetInterSolid(resultSolid, jclInterElem.colBottomCrossJcl, ltInterTxjcIn, ltInterTxjcOut, collTotal, isError)
        If isError Then Return Nothing

        Dim listTxJcSy As New List(Of SolidInfo)
        Dim ltInterTxjcIn1 As New List(Of SolidInfo), ltInterTxjcOut1 As New List(Of SolidInfo)
        ' TXJC is intersected twice, with two different routines. The GetInterAndDiffSolid result
        ' (suffix 1) supplies code 9 on non-horizontal faces, and the GetInterSolid result (suffix
        ' 2) supplies code 9 on horizontal faces.
        GetInterAndDiffSolid(resultSolid, jclInterElem.colInterTXJC, ltInterTxjcIn1, ltInterTxjcOut1, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterTxjcIn2 As New List(Of SolidInfo), ltInterTxjcOut2 As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterTXJC, ltInterTxjcIn2, ltInterTxjcOut2, collTotal, isError)
        If isError Then Return Nothing

        Dim listKjzSy As New List(Of SolidInfo)
        Dim ltInterKjzIn As New List(Of SolidInfo), ltInterKjzOut As New List(Of SolidInfo)
        ' The same double intersection is repeated for KJZ, QZ, Girder, LL, TQ, XJB, DC and ZM. In
        ' each pair the unsuffixed GetInterAndDiffSolid lists serve non-horizontal faces, where
        ' only their Out list is passed on, and the suffix-1 GetInterSolid lists serve horizontal
        ' faces with both Out and In.
        GetInterAndDiffSolid(resultSolid, jclInterElem.colInterKJZ, ltInterKjzIn, ltInterKjzOut, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterKjzIn1 As New List(Of SolidInfo), ltInterKjzOut1 As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterKJZ, ltInterKjzIn1, ltInterKjzOut1, collTotal, isError)
        If isError Then Return Nothing

        Dim listQZSy As New List(Of SolidInfo)
        Dim ltInterQzIn As New List(Of SolidInfo), ltInterQzOut As New List(Of SolidInfo)
        GetInterAndDiffSolid(resultSolid, jclInterElem.colInterQZ, ltInterQzIn, ltInterQzOut, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterQzIn1 As New List(Of SolidInfo), ltInterQzOut1 As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterQZ, ltInterQzIn1, ltInterQzOut1, collTotal, isError)
        If isError Then Return Nothing

        Dim listGirderSy As New List(Of SolidInfo)
        Dim ltInterGirderIn As New List(Of SolidInfo), ltInterGirderOut As New List(Of SolidInfo)
        GetInterAndDiffSolid(resultSolid, jclInterElem.colInterGirder, ltInterGirderIn, ltInterGirderOut, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterGirderIn1 As New List(Of SolidInfo), ltInterGirderOut1 As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterGirder, ltInterGirderIn1, ltInterGirderOut1, collTotal, isError)
        If isError Then Return Nothing

        Dim listllSy As New List(Of SolidInfo)
        Dim ltInterllIn As New List(Of SolidInfo), ltInterllOut As New List(Of SolidInfo)
        GetInterAndDiffSolid(resultSolid, jclInterElem.colInterLL, ltInterllIn, ltInterllOut, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterllIn1 As New List(Of SolidInfo), ltInterllOut1 As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterLL, ltInterllIn1, ltInterllOut1, collTotal, isError)
        If isError Then Return Nothing

        Dim listTqSy As New List(Of SolidInfo)
        Dim ltInterTqIn As New List(Of SolidInfo), ltInterTqOut As New List(Of SolidInfo)
        GetInterAndDiffSolid(resultSolid, jclInterElem.colInterTQ, ltInterTqIn, ltInterTqOut, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterTqIn1 As New List(Of SolidInfo), ltInterTqOut1 As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterTQ, ltInterTqIn1, ltInterTqOut1, collTotal, isError)
        If isError Then Return Nothing

        Dim listXjbSy As New List(Of SolidInfo)
        Dim ltInterXjbIn As New List(Of SolidInfo), ltInterXjbOut As New List(Of SolidInfo)
        GetInterAndDiffSolid(resultSolid, jclInterElem.colInterXJB, ltInterXjbIn, ltInterXjbOut, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterXjbIn1 As New List(Of SolidInfo), ltInterXjbOut1 As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterXJB, ltInterXjbIn1, ltInterXjbOut1, collTotal, isError)
        If isError Then Return Nothing

        Dim listDcSy As New List(Of SolidInfo)
        Dim ltInterDcIn As New List(Of SolidInfo), ltInterDcOut As New List(Of SolidInfo)
        ' The filtered colInterDC from FilterDc is used here, not jclInterElem.colInterDC.
        GetInterAndDiffSolid(resultSolid, colInterDC, ltInterDcIn, ltInterDcOut, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterDcIn1 As New List(Of SolidInfo), ltInterDcOut1 As New List(Of SolidInfo)
        GetInterSolid(resultSolid, colInterDC, ltInterDcIn1, ltInterDcOut1, collTotal, isError)
        If isError Then Return Nothing

        Dim listZmSy As New List(Of SolidInfo)
        Dim ltInterZmIn As New List(Of SolidInfo), ltInterZmOut As New List(Of SolidInfo)
        GetInterAndDiffSolid(resultSolid, jclInterElem.colInterZM, ltInterZmIn, ltInterZmOut, collTotal, isError)
        If isError Then Return Nothing

        Dim ltInterZmIn1 As New List(Of SolidInfo), ltInterZmOut1 As New List(Of SolidInfo)
        GetInterSolid(resultSolid, jclInterElem.colInterZM, ltInterZmIn1, ltInterZmOut1, collTotal, isError)
        If isError Then Return Nothing

        '当前正在处理的器件面经过转换的基础面框
        Dim areaPt1 As Autodesk.Revit.DB.Line = Nothing,
            areaPt2 As Autodesk.Revit.DB.Line = Nothing,
            areaPt3 As Autodesk.Revit.DB.XYZ = Nothing,
            areaPt4 As Autodesk.Revit.DB.XYZ = Nothing,
            originPt As Autodesk.Revit.DB.XYZ = Nothing
        ' axisLenX and axisLenY are never changed in this method, so axisInfo.xRef and
        ' axisInfo.yRef are always 0.0 whenever they are assigned below. xyzRef starts as "XZ" and
        ' is passed to GetRelativeCoordinate for each planar face.
        Dim axisLenX As Double = 0.0, axisLenY As Double = 0.0, xyzRef As String = "XZ"

        ' A single axisInfo instance is reused across all planar faces of both loops. Each time
        ' GetRelativeCoordinate succeeds, its fields are overwritten before the face is
        ' transformed.
        Dim axisInfo As New MTJClass.AxisInformation()
        ' isInter guards the one-time construction of the curved-face solid lists. It is shared by
        ' both face loops, so the lists built for curFaceArr are reused for dtFaceArr.
        Dim isInter As Boolean = True
        For Each curFace As Face In curFaceArr
            If TypeOf curFace Is PlanarFace Then
                Dim bSection As Boolean = False '水平面
                ' A face counts as horizontal when the Z component of its normal, sampled at
                ' parameter point (0.5, 0.5), lies within PRECISION of +1 or -1. For example, a
                ' downward normal (0, 0, -1) gives |-1 + 1| = 0, which passes. A vertical face
                ' with normal (1, 0, 0) gives |0 - 1| = 1 and |0 + 1| = 1, so it fails and is
                ' treated as a non-horizontal face.
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                    Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    bSection = True
                End If

                ' If GetRelativeCoordinate returns False, the whole planar face is skipped: no
                ' area is added to any total and no id is recorded. This happens even for
                ' horizontal faces, whose transform below does not use axisInfo.
                If CalcGeometry3D.GetRelativeCoordinate(curFace, areaPt1, areaPt2, areaPt3, areaPt4, originPt, xyzRef) Then
                    ' The out values are copied into axisInfo by position. The two Line values
                    ' become axisX and axisY, and the three XYZ values go to originPt, vectorX and
                    ' vectorY in that order.
                    axisInfo.axisX = areaPt1
                    axisInfo.axisY = areaPt2
                    axisInfo.originPt = areaPt3
                    axisInfo.vectorX = areaPt4
                    axisInfo.vectorY = originPt
                    axisInfo.yRef = axisLenY
                    axisInfo.xRef = axisLenX
                    axisInfo.xyzRef = xyzRef

                    Dim arrGraphyGroup As CptLib.GraphicsWithHole() = Nothing
                    ' Horizontal faces are flattened with the overload that takes no axisInfo.
                    ' Other planar faces are flattened into the 2D frame described by axisInfo, so
                    ' the category regions gathered for them must be expressed in that same frame.
                    If bSection Then
                        CalcTransform.TransformFaceToAreaGraphy(curFace, arrGraphyGroup)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, arrGraphyGroup)
                    End If

                    '把当前处理的Face转换为平面面域
                    If Not arrGraphyGroup Is Nothing Then
                        For Each graphyGroup As GraphicsWithHole In arrGraphyGroup
                            ' ltInterObj starts as Nothing for each region. The GetAreaGraphyParam
                            ' calls below build it up with the category regions found on this
                            ' face, each tagged with the code passed as the seventh argument.
                            Dim ltInterObj As List(Of BasicOverObjClass1) = Nothing
                            '先处理被剪切的物体，经过坐标系变换后的面域
                            GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterZjOut, ltInterZjIn, axisInfo, 1, ltInterObj)
                            GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterHjdOut, ltInterHjdIn, axisInfo, 2, ltInterObj)
                            GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterMtjOut, ltInterMtjIn, axisInfo, 3, ltInterObj)
                            GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterDljcOut, ltInterDljcIn, axisInfo, 4, ltInterObj)
                            GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterZdOut, ltInterZdIn, axisInfo, 5, ltInterObj)
                            GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterJsjOut, ltInterJsjIn, axisInfo, 6, ltInterObj)
                            GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterPoleOut, ltInterPoleIn, axisInfo, 7, ltInterObj)

                            ' On horizontal faces codes 8 to 17 come from colBottomCrossJcl and
                            ' from the GetInterSolid results (suffixes 1 and 2), each passed with
                            ' both Out and In lists.
                            If bSection Then
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterTxjcOut, ltInterTxjcIn, axisInfo, 8, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterTxjcOut2, ltInterTxjcIn2, axisInfo, 9, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterKjzOut1, ltInterKjzIn1, axisInfo, 10, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterQzOut1, ltInterQzIn1, axisInfo, 11, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterGirderOut1, ltInterGirderIn1, axisInfo, 12, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterllOut1, ltInterllIn1, axisInfo, 13, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterTqOut1, ltInterTqIn1, axisInfo, 14, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterXjbOut1, ltInterXjbIn1, axisInfo, 15, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterDcOut1, ltInterDcIn1, axisInfo, 16, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterZmOut1, ltInterZmIn1, axisInfo, 17, ltInterObj)
                            Else
                                ' On non-horizontal faces, code 8 combines JCL1 (Out and In) with
                                ' JCL2 (Out only). Codes 9 to 17 use the overload that takes only
                                ' the Out list of each GetInterAndDiffSolid result.
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterDc1Out, ltInterDc1In, axisInfo, 8, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterDc2Out, axisInfo, 8, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterTxjcOut1, axisInfo, 9, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterKjzOut, axisInfo, 10, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterQzOut, axisInfo, 11, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterGirderOut, axisInfo, 12, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterllOut, axisInfo, 13, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterTqOut, axisInfo, 14, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterXjbOut, axisInfo, 15, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterDcOut, axisInfo, 16, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFace, bSection, ltInterZmOut, axisInfo, 17, ltInterObj)
                            End If

                            ' When no category region was found on this region, there is nothing
                            ' to subtract or book, so the next region is processed.
                            If ltInterObj Is Nothing OrElse ltInterObj.Count = 0 Then
                                Continue For
                            End If

                            '定义当前的面域定义的属性，按照优先级进行处理
                            Dim basicObj As New BasicOverObjClass1()
                            ' The face region itself is wrapped with priority 0 so that it can be
                            ' resolved together with the category regions, which carry codes 1 to
                            ' 17.
                            basicObj.priority = 0
                            basicObj.obj = graphyGroup

                            '求属性的优先级最小的面域
                            Dim ltResultObj As List(Of BasicOverObjClass) = Nothing
                            ' GetModuleOverObj resolves the face region against the tagged
                            ' category regions into ltResultObj. The loop below treats each
                            ' result's priority as the category code and books its area
                            ' accordingly; an empty result books nothing for this region.
                            GetModuleOverObj(basicObj, ltInterObj, ltResultObj)
                            If ltResultObj Is Nothing OrElse ltResultObj.Count = 0 Then
                                Continue For
                            End If

                            '循环解析位于面域里面的器件
                            For Each pBasicObj As BasicOverObjClass In ltResultObj
                                ' Region areas are divided by 1000 twice, a factor of one million,
                                ' so a region of 2,500,000 square units adds 2.5 to the totals.
                                Dim intAddArea As Double = pBasicObj.obj.CalcArea() / 1000 / 1000
                                ' Each code feeds one field in vmRtn and the same field in either
                                ' bottomFaceModuleInfo (horizontal face) or zmBrushInfo (any other
                                ' planar face). Code 4 maps to interDlctModule and code 16 to
                                ' interDcModule. There is no Case Else, so a result with any other
                                ' priority adds no area, although its id is still recorded below.
                                Select Case pBasicObj.priority
                                    Case 1
                                        vmRtn.interZJModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interZJModule += intAddArea
                                        Else
                                            zmBrushInfo.interZJModule += intAddArea
                                        End If
                                    Case 2
                                        vmRtn.interHJDModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interHJDModule += intAddArea
                                        Else
                                            zmBrushInfo.interHJDModule += intAddArea
                                        End If
                                    Case 3
                                        vmRtn.interMtjModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interMtjModule += intAddArea
                                        Else
                                            zmBrushInfo.interMtjModule += intAddArea
                                        End If
                                    Case 4
                                        vmRtn.interDlctModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interDlctModule += intAddArea
                                        Else
                                            zmBrushInfo.interDlctModule += intAddArea
                                        End If
                                    Case 5
                                        vmRtn.interZDModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interZDModule += intAddArea
                                        Else
                                            zmBrushInfo.interZDModule += intAddArea
                                        End If
                                    Case 6
                                        vmRtn.interJsjModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interJsjModule += intAddArea
                                        Else
                                            zmBrushInfo.interJsjModule += intAddArea
                                        End If
                                    Case 7
                                        vmRtn.interPoleModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interPoleModule += intAddArea
                                        Else
                                            zmBrushInfo.interPoleModule += intAddArea
                                        End If
                                    ' Code 8 gathers both the JCL1/JCL2 contacts on non-horizontal
                                    ' faces and the colBottomCrossJcl contacts on horizontal faces
                                    ' into interJCLModule.
                                    Case 8
                                        vmRtn.interJCLModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interJCLModule += intAddArea
                                        Else
                                            zmBrushInfo.interJCLModule += intAddArea
                                        End If
                                    Case 9
                                        vmRtn.interTXJCModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interTXJCModule += intAddArea
                                        Else
                                            zmBrushInfo.interTXJCModule += intAddArea
                                        End If
                                    Case 10
                                        vmRtn.interKJZModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interKJZModule += intAddArea
                                        Else
                                            zmBrushInfo.interKJZModule += intAddArea
                                        End If
                                    Case 11
                                        vmRtn.interQZModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interQZModule += intAddArea
                                        Else
                                            zmBrushInfo.interQZModule += intAddArea
                                        End If
                                    Case 12
                                        vmRtn.interGirderModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interGirderModule += intAddArea
                                        Else
                                            zmBrushInfo.interGirderModule += intAddArea
                                        End If
                                    Case 13
                                        vmRtn.interLLModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interLLModule += intAddArea
                                        Else
                                            zmBrushInfo.interLLModule += intAddArea
                                        End If
                                    Case 14
                                        vmRtn.interTQModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interTQModule += intAddArea
                                        Else
                                            zmBrushInfo.interTQModule += intAddArea
                                        End If
                                    Case 15
                                        vmRtn.interXJBModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interXJBModule += intAddArea
                                        Else
                                            zmBrushInfo.interXJBModule += intAddArea
                                        End If
                                    Case 16
                                        vmRtn.interDcModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interDcModule += intAddArea
                                        Else
                                            zmBrushInfo.interDcModule += intAddArea
                                        End If
                                    Case 17
                                        vmRtn.interZMModule += intAddArea
                                        If bSection Then
                                            bottomFaceModuleInfo.interZMModule += intAddArea
                                        Else
                                            zmBrushInfo.interZMModule += intAddArea
                                        End If
                                End Select
                                ' Each contributing element id is recorded once, keyed by its
                                ' string form, in the bottom collection for horizontal faces or in
                                ' the side collection otherwise. The Contains check is needed
                                ' because Collection.Add throws on a duplicate key, and the same
                                ' element can cover several regions or faces.
                                If bSection Then
                                    If Not col3DCheckIdBottom.Contains(pBasicObj.id.ToString()) Then
                                        col3DCheckIdBottom.Add(pBasicObj.id, pBasicObj.id.ToString())
                                    End If
                                Else
                                    If Not col3DCheckIdSide.Contains(pBasicObj.id.ToString()) Then
                                        col3DCheckIdSide.Add(pBasicObj.id, pBasicObj.id.ToString())
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            Else
                ' The curved-face solid lists are built only on the first non-planar face. If
                ' curFaceArr has no such face, they are built in the dt loop instead, or never at
                ' all. Unlike the first pass, these calls pass False as their last argument and do
                ' not report errors through isError.
                If isInter Then
                    listZJSy = GetInterSolid(jclInterElem.colInterZJ, resultSolid, collTotal, False)
                    listHJDSy = GetInterSolidHJD(jclInterElem.colInterDBHJD, resultSolid, collTotal, False)
                    listMTJSy = GetInterSolid(colTmp, resultSolid, collTotal, False)
                    listDJCSy = GetInterSolid(jclInterElem.colInterDLJC, resultSolid, collTotal, False)
                    listZDSy = GetInterSolid(jclInterElem.colInterZD, resultSolid, collTotal, False)
                    listJSJSy = GetInterSolid(jclInterElem.colInterJSJ, resultSolid, collTotal, False)
                    listPoleSy = GetInterSolid(jclInterElem.colInterPole, resultSolid, collTotal, False)
                    listJclSy = GetInterSolid(jclInterElem.colInterJCL1, resultSolid, collTotal, False)
                    listJcl1Sy = GetInterSolid(jclInterElem.colInterJCL2, resultSolid, collTotal, False)
                    listTxJcSy = GetInterSolid(jclInterElem.colInterTXJC, resultSolid, collTotal, False)
                    listKjzSy = GetInterSolid(jclInterElem.colInterKJZ, resultSolid, collTotal, False)
                    listQZSy = GetInterSolid(jclInterElem.colInterQZ, resultSolid, collTotal, False)
                    listGirderSy = GetInterSolid(jclInterElem.colInterGirder, resultSolid, collTotal, False)
                    listllSy = GetInterSolid(jclInterElem.colInterLL, resultSolid, collTotal, False)
                    listTqSy = GetInterSolid(jclInterElem.colInterTQ, resultSolid, collTotal, False)
                    listXjbSy = GetInterSolid(jclInterElem.colInterXJB, resultSolid, collTotal, False)
                    listDcSy = GetInterSolid(colInterDC, resultSolid, collTotal, False)
                    listZmSy = GetInterSolid(jclInterElem.colInterZM, resultSolid, collTotal, False)
                    ' isInter is never set back to True, so every later non-planar face, including
                    ' those in dtFaceArr, reuses the lists built here.
                    isInter = False
                End If

                ' For a non-planar face the covered area per category comes from GetNeedSubArea on
                ' the precomputed lists, not from the 2D priority resolution. JCL1 and JCL2 are
                ' both added to interJCLModule, and the same applies in the zmBrushInfo block
                ' below.
                vmRtn.interZJModule += GetNeedSubArea(curFace, listZJSy, True)
                vmRtn.interHJDModule += GetNeedSubArea(curFace, listHJDSy, True)
                vmRtn.interMtjModule += GetNeedSubArea(curFace, listMTJSy, True)
                vmRtn.interDlctModule += GetNeedSubArea(curFace, listDJCSy, True)
                vmRtn.interZDModule += GetNeedSubArea(curFace, listZDSy, True)
                vmRtn.interJsjModule += GetNeedSubArea(curFace, listJSJSy, True)
                vmRtn.interPoleModule += GetNeedSubArea(curFace, listPoleSy, True)
                vmRtn.interJCLModule += GetNeedSubArea(curFace, listJclSy, True)
                vmRtn.interJCLModule += GetNeedSubArea(curFace, listJcl1Sy, True)
                vmRtn.interTXJCModule += GetNeedSubArea(curFace, listTxJcSy, True)
                vmRtn.interKJZModule += GetNeedSubArea(curFace, listKjzSy, True)
                vmRtn.interQZModule += GetNeedSubArea(curFace, listQZSy, True)
                vmRtn.interGirderModule += GetNeedSubArea(curFace, listGirderSy, True)
                vmRtn.interLLModule += GetNeedSubArea(curFace, listllSy, True)
                vmRtn.interTQModule += GetNeedSubArea(curFace, listTqSy, True)
                vmRtn.interXJBModule += GetNeedSubArea(curFace, listXjbSy, True)
                vmRtn.interDcModule += GetNeedSubArea(curFace, listDcSy, True)
                vmRtn.interZMModule += GetNeedSubArea(curFace, listZmSy, True)

                ' Curved-face areas go to vmRtn and zmBrushInfo only; bottomFaceModuleInfo never
                ' receives them. GetNeedSubArea is called again here with the same arguments that
                ' were used for vmRtn.
                zmBrushInfo.interZJModule += GetNeedSubArea(curFace, listZJSy, True)
                zmBrushInfo.interHJDModule += GetNeedSubArea(curFace, listHJDSy, True)
                zmBrushInfo.interMtjModule += GetNeedSubArea(curFace, listMTJSy, True)
                zmBrushInfo.interDlctModule += GetNeedSubArea(curFace, listDJCSy, True)
                zmBrushInfo.interZDModule += GetNeedSubArea(curFace, listZDSy, True)
                zmBrushInfo.interJsjModule += GetNeedSubArea(curFace, listJSJSy, True)
                zmBrushInfo.interPoleModule += GetNeedSubArea(curFace, listPoleSy, True)
                zmBrushInfo.interJCLModule += GetNeedSubArea(curFace, listJclSy, True)
                zmBrushInfo.interJCLModule += GetNeedSubArea(curFace, listJcl1Sy, True)
                zmBrushInfo.interTXJCModule += GetNeedSubArea(curFace, listTxJcSy, True)
                zmBrushInfo.interKJZModule += GetNeedSubArea(curFace, listKjzSy, True)
                zmBrushInfo.interQZModule += GetNeedSubArea(curFace, listQZSy, True)
                zmBrushInfo.interGirderModule += GetNeedSubArea(curFace, listGirderSy, True)
                zmBrushInfo.interLLModule += GetNeedSubArea(curFace, listllSy, True)
                zmBrushInfo.interTQModule += GetNeedSubArea(curFace, listTqSy, True)
                zmBrushInfo.interXJBModule += GetNeedSubArea(curFace, listXjbSy, True)
                zmBrushInfo.interDcModule += GetNeedSubArea(curFace, listDcSy, True)
                zmBrushInfo.interZMModule += GetNeedSubArea(curFace, listZmSy, True)
            End If
        Next


        ' The dt pass touches only dtArea and col3DCheckIdSide, never vmRtn or the two breakdowns.
        ' dtArea is accumulated onto the caller's value rather than reset here, so it should be
        ' zeroed beforehand if a fresh figure is wanted.
        If isAddDt Then
            For Each curFaceItem As Face In dtFaceArr
                ' Revit reports face areas in square feet, and 0.3048 * 0.3048 converts them to
                ' square metres. A 10 ft² face adds about 0.929 to dtArea before any covered area
                ' is subtracted from it.
                dtArea += curFaceItem.Area * 0.3048 * 0.3048
                If TypeOf curFaceItem Is PlanarFace Then
                    Dim bSection As Boolean = False '水平面
                    ' Same horizontal test as in the main loop. Here bSection only selects the
                    ' transform and the set of category lists; it no longer decides which
                    ' collection an id goes to.
                    If Math.Abs(curFaceItem.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                        Math.Abs(curFaceItem.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        bSection = True
                    End If

                    ' As in the main loop, a face whose coordinate frame cannot be built keeps its
                    ' full area in dtArea, because nothing is subtracted for it.
                    If CalcGeometry3D.GetRelativeCoordinate(curFaceItem, areaPt1, areaPt2, areaPt3, areaPt4, originPt, xyzRef) Then
                        axisInfo.axisX = areaPt1
                        axisInfo.axisY = areaPt2
                        axisInfo.originPt = areaPt3
                        axisInfo.vectorX = areaPt4
                        axisInfo.vectorY = originPt
                        axisInfo.yRef = axisLenY
                        axisInfo.xRef = axisLenX
                        axisInfo.xyzRef = xyzRef

                        Dim arrGraphyGroup As CptLib.GraphicsWithHole() = Nothing
                        If bSection Then
                            CalcTransform.TransformFaceToAreaGraphy(curFaceItem, arrGraphyGroup)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(curFaceItem, axisInfo, arrGraphyGroup)
                        End If

                        '把当前处理的Face转换为平面面域
                        If Not arrGraphyGroup Is Nothing Then
                            ' Category regions are gathered with the same codes and lists as in
                            ' the main loop. Here the codes affect only the resolution in
                            ' GetModuleOverObj, because every resolved region is subtracted from
                            ' dtArea whatever its code.
                            For Each graphyGroup As GraphicsWithHole In arrGraphyGroup
                                Dim ltInterObj As List(Of BasicOverObjClass1) = Nothing
                                '先处理被剪切的物体，经过坐标系变换后的面域
                                GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterZjOut, ltInterZjIn, axisInfo, 1, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterHjdOut, ltInterHjdIn, axisInfo, 2, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterMtjOut, ltInterMtjIn, axisInfo, 3, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterDljcOut, ltInterDljcIn, axisInfo, 4, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterZdOut, ltInterZdIn, axisInfo, 5, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterJsjOut, ltInterJsjIn, axisInfo, 6, ltInterObj)
                                GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterPoleOut, ltInterPoleIn, axisInfo, 7, ltInterObj)

                                If bSection Then
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterTxjcOut, ltInterTxjcIn, axisInfo, 8, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterTxjcOut2, ltInterTxjcIn2, axisInfo, 9, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterKjzOut1, ltInterKjzIn1, axisInfo, 10, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterQzOut1, ltInterQzIn1, axisInfo, 11, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterGirderOut1, ltInterGirderIn1, axisInfo, 12, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterllOut1, ltInterllIn1, axisInfo, 13, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterTqOut1, ltInterTqIn1, axisInfo, 14, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterXjbOut1, ltInterXjbIn1, axisInfo, 15, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterDcOut1, ltInterDcIn1, axisInfo, 16, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterZmOut1, ltInterZmIn1, axisInfo, 17, ltInterObj)
                                Else
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterDc1Out, ltInterDc1In, axisInfo, 8, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterDc2Out, axisInfo, 8, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterTxjcOut1, axisInfo, 9, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterKjzOut, axisInfo, 10, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterQzOut, axisInfo, 11, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterGirderOut, axisInfo, 12, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterllOut, axisInfo, 13, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterTqOut, axisInfo, 14, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterXjbOut, axisInfo, 15, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterDcOut, axisInfo, 16, ltInterObj)
                                    GetAreaGraphyParam(graphyGroup, curFaceItem, bSection, ltInterZmOut, axisInfo, 17, ltInterObj)
                                End If

                                If ltInterObj Is Nothing OrElse ltInterObj.Count = 0 Then
                                    Continue For
                                End If


                                '定义当前的面域定义的属性，按照优先级进行处理
                                Dim basicObj As New BasicOverObjClass1()
                                basicObj.priority = 0
                                basicObj.obj = graphyGroup
                                '求属性的优先级最小的面域
                                Dim ltResultObj As List(Of BasicOverObjClass) = Nothing
                                GetModuleOverObj(basicObj, ltInterObj, ltResultObj)
                                If ltResultObj Is Nothing OrElse ltResultObj.Count = 0 Then
                                    Continue For
                                End If

                                '循环解析位于面域里面的器件
                                For Each pBasicObj As BasicOverObjClass In ltResultObj
                                    ' Each resolved region's area, scaled the same way as in the
                                    ' main loop, is taken off dtArea. For example, a 0.929 m² face
                                    ' with a 400,000-unit region on it ends at about 0.529.
                                    Dim intAddArea As Double = pBasicObj.obj.CalcArea() / 1000 / 1000
                                    dtArea -= intAddArea
                                    ' dt contacts are always recorded in the side collection, even
                                    ' when they lie on a horizontal face, with the same
                                    ' duplicate-key guard as above.
                                    If Not col3DCheckIdSide.Contains(pBasicObj.id.ToString()) Then
                                        col3DCheckIdSide.Add(pBasicObj.id, pBasicObj.id.ToString())
                                    End If

                                Next
                            Next
                        End If
                    End If
                Else
                    ' This block runs only if no non-planar face occurred in curFaceArr. Otherwise
                    ' the lists built there are reused as they are.
                    If isInter Then
                        listZJSy = GetInterSolid(jclInterElem.colInterZJ, resultSolid, collTotal, False)
                        listHJDSy = GetInterSolidHJD(jclInterElem.colInterDBHJD, resultSolid, collTotal, False)
                        listMTJSy = GetInterSolid(colTmp, resultSolid, collTotal, False)
                        listDJCSy = GetInterSolid(jclInterElem.colInterDLJC, resultSolid, collTotal, False)
                        listZDSy = GetInterSolid(jclInterElem.colInterZD, resultSolid, collTotal, False)
                        listJSJSy = GetInterSolid(jclInterElem.colInterJSJ, resultSolid, collTotal, False)
                        listPoleSy = GetInterSolid(jclInterElem.colInterPole, resultSolid, collTotal, False)
                        listJclSy = GetInterSolid(jclInterElem.colInterJCL1, resultSolid, collTotal, False)
                        listJcl1Sy = GetInterSolid(jclInterElem.colInterJCL2, resultSolid, collTotal, False)
                        listTxJcSy = GetInterSolid(jclInterElem.colInterTXJC, resultSolid, collTotal, False)
                        listKjzSy = GetInterSolid(jclInterElem.colInterKJZ, resultSolid, collTotal, False)
                        listQZSy = GetInterSolid(jclInterElem.colInterQZ, resultSolid, collTotal, False)
                        listGirderSy = GetInterSolid(jclInterElem.colInterGirder, resultSolid, collTotal, False)
                        listllSy = GetInterSolid(jclInterElem.colInterLL, resultSolid, collTotal, False)
                        listTqSy = GetInterSolid(jclInterElem.colInterTQ, resultSolid, collTotal, False)
                        listXjbSy = GetInterSolid(jclInterElem.colInterXJB, resultSolid, collTotal, False)
                        listDcSy = GetInterSolid(colInterDC, resultSolid, collTotal, False)
                        listZmSy = GetInterSolid(jclInterElem.colInterZM, resultSolid, collTotal, False)
                        isInter = False
                    End If

                    ' For curved dt faces, the covered area of every category, JCL1 and JCL2
                    ' included, is subtracted from dtArea using the same GetNeedSubArea calls as
                    ' the main loop.
                    dtArea -= GetNeedSubArea(curFaceItem, listZJSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listHJDSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listMTJSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listDJCSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listZDSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listJSJSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listPoleSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listJclSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listJcl1Sy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listTxJcSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listKjzSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listQZSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listGirderSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listllSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listTqSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listXjbSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listDcSy, True)
                    dtArea -= GetNeedSubArea(curFaceItem, listZmSy, True)
                End If
            Next
        End If

        '错误信息收集
        AddErrorInfo(curEle, collTotal, calcItem)
        ' AddErrorInfo runs just above and is reached only on this path, after both face passes;
        ' the early returns on isError skip it. vmRtn is returned while the two breakdowns, dtArea
        ' and the id collections reach the caller through their ByRef parameters.
        Return vmRtn
    End Function

#End Region

End Class
