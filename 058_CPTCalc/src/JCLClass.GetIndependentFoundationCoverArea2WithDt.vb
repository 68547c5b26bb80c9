' Measures how much of a foundation solid's faces is covered by sixteen groups of neighbouring
' members and, optionally, how much of a second face set is left uncovered. The element
' collections in jclInterElem are first intersected with the solid into SolidInfo lists. Each face
' is then handled by type: planar faces are projected to 2D outlines, overlapped with those lists
' and resolved by GetModuleOverObj into priority-tagged parts, while curved faces get their
' covered area from GetNeedSubArea. Covered areas are summed per group into the returned total;
' horizontal planar faces also go to bottomFaceModuleInfo and all other faces to zmBrushInfo. When
' isAddDt is set, dtFaceArr faces add their full area to dtArea and subtract their covered parts,
' and the problems gathered in colInterMerge are reported last.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib.ModelOperate
Imports ProjectXmlAndImge.GetInfoFunc
Imports SqlDbOperating.DbCpt
Imports SqlDbOperating.OperateDB
Imports CptLib
Imports ConversionCx
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI.Selection
Imports RevBasicOpeFuncs
Imports CptLib.BasicOperateFunc
Imports CPTCalc.EnumDataType
Imports CPTCalc.g_App
Imports Autodesk.Revit
Imports CPTCalc.JCLClass

Partial Public Class JCLClass
    Inherits BasicClass
    ''' <summary>
    ''' 独立基础盖底的面积
    ''' </summary>
    Private Function GetIndependentFoundationCoverArea2(ByVal JCL As Element, ByVal curSolid As Solid, ByVal curFaceArr As FaceArray, ByVal dtFaceArr As FaceArray,
                                                        ByVal isAddDt As Boolean, ByVal jclInterElem As JCLInterElem,
                                                        ByRef bottomFaceModuleInfo As VolumeModuleInfo, ByRef zmBrushInfo As VolumeModuleInfo,
                                                        ByRef dtArea As Double, ByRef col3DCheckIdSide As Collection, ByRef col3DCheckIdBottom As Collection,
                                                        ByVal calcItem As String) As VolumeModuleInfo
        ' toTal receives every deduction whatever the face orientation. The two ByRef outputs are
        ' replaced with fresh objects here, so values the caller passed in are discarded rather
        ' than accumulated. dtArea is different: it is only added to and subtracted from, never
        ' reset.
        Dim toTal As New VolumeModuleInfo
        bottomFaceModuleInfo = New VolumeModuleInfo
        zmBrushInfo = New VolumeModuleInfo

        ' With no solid or no faces there is nothing to measure. The caller gets an all-zero total
        ' and the two freshly created outputs, dtArea is left unchanged even when isAddDt is True,
        ' and AddErrorInfo is not reached.
        If curSolid Is Nothing OrElse curFaceArr Is Nothing OrElse curFaceArr.Size = 0 Then Return toTal

        '计算出所有标高之下的桩承台，去除桩承台
        Dim colInterDC As Collection = Nothing
        ' FilterDc fills colInterDC from the raw list in jclInterElem. The filtered collection,
        ' not jclInterElem.colInterDC, is what every Dc step below uses (priority 15).
        FilterDc(JCL, jclInterElem.colInterDC, colInterDC)
        ' Every intersection list, including those later used for the dtFaceArr faces, is computed
        ' against this one solid. The assignment copies the reference, so it is the same object as
        ' curSolid.
        Dim curBottomSolid As Solid = curSolid
        Dim colInterMerge As New Collection '花篮梁、基础梁、基础墙、桩、集水墩等
        Dim colInterBottom As New Collection
        Dim colInterOverCast As Collection = Nothing
        ' Mtj and slab-edge members are merged so that both are subtracted under priority 2 on
        ' planar faces, and together on curved faces too.
        AddTwoCollection(jclInterElem.colInterMtj, jclInterElem.colInterSlabEdge, colInterOverCast)

        Dim lstInterHJD As New List(Of SolidInfo)
        Dim lstBottomHJD As New List(Of SolidInfo)
        Dim lstCrossHJD As New List(Of SolidInfo)
        ' The first group goes through GetInterSolidHJD rather than GetInterSolid and fills the
        ' bottom and cross lists that planar faces read as priority 1. Each lstInterX list
        ' declared beside its group stays empty until the first curved face is met; it is then
        ' replaced by a list from another overload.
        GetInterSolidHJD(curBottomSolid, jclInterElem.colInterDBHJD, lstBottomHJD, lstCrossHJD, colInterMerge, False)
        Dim lstInterZJ As New List(Of SolidInfo)
        Dim lstBottomZJ As New List(Of SolidInfo)
        Dim lstCrossZJ As New List(Of SolidInfo)
        ' Each GetInterSolid call fills the group's bottom and cross lists from the same
        ' collection and solid. Planar faces then pass both lists together to GetAreaGraphyParam,
        ' and every call also receives colInterMerge.
        GetInterSolid(curBottomSolid, jclInterElem.colInterZJ, lstBottomZJ, lstCrossZJ, colInterMerge, False)
        Dim lstInterMtj As New List(Of SolidInfo)
        Dim lstBottomMtj As New List(Of SolidInfo)
        Dim lstCrossMtj As New List(Of SolidInfo)
        ' colInterOverCast, the merged collection built above, supplies the lists used for
        ' priority 2.
        GetInterSolid(curBottomSolid, colInterOverCast, lstBottomMtj, lstCrossMtj, colInterMerge, False)
        Dim lstInterDlct As New List(Of SolidInfo)
        Dim lstBottomDlct As New List(Of SolidInfo)
        Dim lstCrossDlct As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterDLJC, lstBottomDlct, lstCrossDlct, colInterMerge, False)
        Dim lstInterZD As New List(Of SolidInfo)
        Dim lstBottomZD As New List(Of SolidInfo)
        Dim lstCrossZD As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterZD, lstBottomZD, lstCrossZD, colInterMerge, False)
        Dim lstInterJSJ As New List(Of SolidInfo)
        Dim lstBottomJSJ As New List(Of SolidInfo)
        Dim lstCrossJSJ As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterJSJ, lstBottomJSJ, lstCrossJSJ, colInterMerge, False)
        Dim lstInterPole As New List(Of SolidInfo)
        Dim lstBottomPole As New List(Of SolidInfo)
        Dim lstCrossPole As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterPole, lstBottomPole, lstCrossPole, colInterMerge, False)
        Dim lstInterJCL1 As New List(Of SolidInfo)
        Dim lstBottomJCL1 As New List(Of SolidInfo)
        Dim lstCrossJCL1 As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterJCL1, lstBottomJCL1, lstCrossJCL1, colInterMerge, False)
        Dim lstInterJCL2 As New List(Of SolidInfo)
        Dim lstSideJCL2 As New List(Of SolidInfo)
        Dim lstDifferenceJCL2 As New List(Of SolidInfo)
        ' The JCL2 group only goes through GetInterAndDiffSolid. Its difference list is used on
        ' non-horizontal planar faces under priority 7, next to the JCL1 cross and bottom lists.
        ' Horizontal faces take the colBottomCrossJcl lists below for the same priority.
        GetInterAndDiffSolid(curBottomSolid, jclInterElem.colInterJCL2, lstSideJCL2, lstDifferenceJCL2, colInterMerge, False)
        Dim lstBottomJcl As New List(Of SolidInfo)
        Dim lstBottomCrossJcl As New List(Of SolidInfo)
        ' colBottomCrossJcl feeds only horizontal planar faces, under priority 7. As a result, the
        ' three JCL sources all add into interJCLModule, depending on face orientation.
        GetInterSolid(curBottomSolid, jclInterElem.colBottomCrossJcl, lstBottomJcl, lstBottomCrossJcl, colInterMerge, False)
        Dim lstInterTXJC As New List(Of SolidInfo)
        Dim lstSideTXJC As New List(Of SolidInfo)
        Dim lstDifferenceTXJC As New List(Of SolidInfo)
        ' From TXJC onward each group is intersected twice. GetInterAndDiffSolid supplies the side
        ' and difference lists, and the difference list serves non-horizontal planar faces.
        ' GetInterSolid supplies the bottom and cross lists used on horizontal ones. Adding a new
        ' group here needs both calls, both planar branches in each loop and both curved-face
        ' steps.
        GetInterAndDiffSolid(curBottomSolid, jclInterElem.colInterTXJC, lstSideTXJC, lstDifferenceTXJC, colInterMerge, False)
        Dim lstBottomTXJC As New List(Of SolidInfo)
        Dim lstCrossTXJC As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterTXJC, lstBottomTXJC, lstCrossTXJC, colInterMerge, False)
        '处理基坑支护,增加与基础梁、基础墙、桩与基坑支护
        Dim lstInterKJZ As New List(Of SolidInfo)
        Dim lstSideKJZ As New List(Of SolidInfo)
        Dim lstDifferenceKJZ As New List(Of SolidInfo)
        GetInterAndDiffSolid(curBottomSolid, jclInterElem.colInterKJZ, lstSideKJZ, lstDifferenceKJZ, colInterMerge, False)
        Dim lstBottomKJZ As New List(Of SolidInfo)
        Dim lstCrossKJZ As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterKJZ, lstBottomKJZ, lstCrossKJZ, colInterMerge, False)
        Dim lstInterQZ As New List(Of SolidInfo)
        Dim lstSideQZ As New List(Of SolidInfo)
        Dim lstDifferenceQZ As New List(Of SolidInfo)
        GetInterAndDiffSolid(curBottomSolid, jclInterElem.colInterQZ, lstSideQZ, lstDifferenceQZ, colInterMerge, False)
        Dim lstBottomQZ As New List(Of SolidInfo)
        Dim lstCrossQZ As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterQZ, lstBottomQZ, lstCrossQZ, colInterMerge, False)
        Dim lstInterGirder As New List(Of SolidInfo)
        Dim lstSideGirder As New List(Of SolidInfo)
        Dim lstDifferenceGirder As New List(Of SolidInfo)
        GetInterAndDiffSolid(curBottomSolid, jclInterElem.colInterGirder, lstSideGirder, lstDifferenceGirder, colInterMerge, False)
        Dim lstBottomGirder As New List(Of SolidInfo)
        Dim lstCrossGirder As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterGirder, lstBottomGirder, lstCrossGirder, colInterMerge, False)
        Dim lstInterLL As New List(Of SolidInfo)
        Dim lstSideLL As New List(Of SolidInfo)
        Dim lstDifferenceLL As New List(Of SolidInfo)
        GetInterAndDiffSolid(curBottomSolid, jclInterElem.colInterLL, lstSideLL, lstDifferenceLL, colInterMerge, False)
        Dim lstBottomLL As New List(Of SolidInfo)
        Dim lstCrossLL As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterLL, lstBottomLL, lstCrossLL, colInterMerge, False)
        Dim lstInterTQ As New List(Of SolidInfo)
        Dim lstSideTQ As New List(Of SolidInfo)
        Dim lstDifferenceTQ As New List(Of SolidInfo)
        GetInterAndDiffSolid(curBottomSolid, jclInterElem.colInterTQ, lstSideTQ, lstDifferenceTQ, colInterMerge, False)
        Dim lstBottomTQ As New List(Of SolidInfo)
        Dim lstCrossTQ As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterTQ, lstBottomTQ, lstCrossTQ, colInterMerge, False)
        Dim lstInterXJB As New List(Of SolidInfo)
        Dim lstSideXJB As New List(Of SolidInfo)
        Dim lstDifferenceXJB As New List(Of SolidInfo)
        GetInterAndDiffSolid(curBottomSolid, jclInterElem.colInterXJB, lstSideXJB, lstDifferenceXJB, colInterMerge, False)
        Dim lstBottomXJB As New List(Of SolidInfo)
        Dim lstCrossXJB As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterXJB, lstBottomXJB, lstCrossXJB, colInterMerge, False)
        Dim lstInterDc As New List(Of SolidInfo)
        Dim lstSideDc As New List(Of SolidInfo)
        Dim lstDifferenceDc As New List(Of SolidInfo)
        ' Dc is the one group whose source is the filtered colInterDC rather than a jclInterElem
        ' member, for both its difference list and its bottom and cross lists.
        GetInterAndDiffSolid(curBottomSolid, colInterDC, lstSideDc, lstDifferenceDc, colInterMerge, False)
        Dim lstBottomDc As New List(Of SolidInfo)
        Dim lstCrossDc As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, colInterDC, lstBottomDc, lstCrossDc, colInterMerge, False)
        Dim lstInterZM As New List(Of SolidInfo)
        Dim lstSideZM As New List(Of SolidInfo)
        Dim lstDifferenceZM As New List(Of SolidInfo)
        GetInterAndDiffSolid(curBottomSolid, jclInterElem.colInterZM, lstSideZM, lstDifferenceZM, colInterMerge, False)
        Dim lstBottomZM As New List(Of SolidInfo)
        Dim lstCrossZM As New List(Of SolidInfo)
        GetInterSolid(curBottomSolid, jclInterElem.colInterZM, lstBottomZM, lstCrossZM, colInterMerge, False)

        ' lv, lw, lx, ly and lz are shared scratch values that GetRelativeCoordinate fills for
        ' each face before they are copied into axisInfo. They are reused by both loops.
        Dim lv As Line = Nothing
        Dim lw As Line = Nothing
        Dim lx As XYZ = Nothing
        Dim ly As XYZ = Nothing
        Dim lz As XYZ = Nothing
        ' xRef and yRef are never changed in this method, so axisInfo gets 0 for both on every
        ' face.
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        ' xyzRef starts as "Z" and is handed to GetRelativeCoordinate for every face. Whatever it
        ' holds after that call is copied into axisInfo.
        Dim xyzRef As String = "Z"
        ' A single axisInfo object serves every face of both loops. All eight fields set below are
        ' rewritten before each projection, so the frame of an earlier face does not carry into a
        ' later one.
        Dim axisInfo As New MTJClass.AxisInformation
        ' isFirst makes the curved-face lists be built at most once, on the first non-planar face
        ' seen in either loop. It is never reset, so the dtFaceArr loop reuses lists built in the
        ' main loop. If no face is curved, those calls never run.
        Dim isFirst As Boolean = True

        ' Each face takes one of two routes. Planar faces are measured as 2D outlines and split by
        ' orientation. Every other face is measured directly against the curved-face lists by
        ' GetNeedSubArea.
        For Each currFace As Face In curFaceArr
            If TypeOf currFace Is PlanarFace Then
                Dim isInTolerance As Boolean = False
                ' A face counts as horizontal when the Z part of its normal at the middle of its
                ' parameter range is within PRECISION of +1 or -1, so top and bottom faces both
                ' qualify. A normal of (0, 0, -1) gives |-1 + 1| = 0 and passes. A sloped normal
                ' of (0.6, 0, 0.8) gives 0.2 and 1.8, so it counts as inclined unless PRECISION
                ' exceeds 0.2.
                If Math.Abs(currFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(currFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isInTolerance = True
                End If
                ' When GetRelativeCoordinate returns False the face is skipped entirely. None of
                ' its area reaches any output and no ids are recorded for it.
                If CalcGeometry3D.GetRelativeCoordinate(currFace, lv, lw, lx, ly, lz, xyzRef) Then
                    axisInfo.axisX = lv
                    axisInfo.axisY = lw
                    axisInfo.originPt = lx
                    axisInfo.vectorX = ly
                    axisInfo.vectorY = lz
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef
                    Dim AreaGraphies() As GraphicsWithHole = Nothing
                    ' Horizontal faces are converted without a local frame. Inclined planar faces
                    ' are mapped through axisInfo, so their outlines are laid out in the frame
                    ' built from that face.
                    If isInTolerance Then
                        CalcTransform.TransformFaceToAreaGraphy(currFace, AreaGraphies)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(currFace, axisInfo, AreaGraphies)
                    End If
                    ' If the conversion leaves AreaGraphies as Nothing, the face adds no
                    ' deduction.
                    If AreaGraphies IsNot Nothing Then
                        ' One face may yield several outlines, each possibly with holes. Each
                        ' outline is resolved on its own, and its deductions are summed into the
                        ' accumulators below.
                        For Each AreaGraphy As GraphicsWithHole In AreaGraphies
                            '判断AreaGraphy与所有需要减去的构件是否相交，得到交集面
                            Dim lstOverObj1 As List(Of BasicOverObjClass1) = Nothing

                            ' Each call adds to lstOverObj1 the overlaps between this outline and
                            ' one group's solids, tagged with the priority number passed as its
                            ' seventh argument. The list starts as Nothing and is passed through
                            ' every call, so it may still be Nothing when no group overlaps; the
                            ' check below handles that case.
                            GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossHJD, lstBottomHJD, axisInfo, 1, lstOverObj1)
                            GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossMtj, lstBottomMtj, axisInfo, 2, lstOverObj1)
                            GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossDlct, lstBottomDlct, axisInfo, 3, lstOverObj1)
                            GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossZD, lstBottomZD, axisInfo, 4, lstOverObj1)
                            GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossJSJ, lstBottomJSJ, axisInfo, 5, lstOverObj1)
                            GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossPole, lstBottomPole, axisInfo, 6, lstOverObj1)
                            ' Priorities 1 to 6 use the same bottom and cross lists on every
                            ' planar face. From priority 7 on, horizontal faces use the
                            ' GetInterSolid bottom and cross lists. Inclined faces instead use the
                            ' JCL1 pair plus the difference lists, through a GetAreaGraphyParam
                            ' overload that takes a single list.
                            If isInTolerance Then
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstBottomCrossJcl, lstBottomJcl, axisInfo, 7, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossTXJC, lstBottomTXJC, axisInfo, 8, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossKJZ, lstBottomKJZ, axisInfo, 9, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossQZ, lstBottomQZ, axisInfo, 10, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossGirder, lstBottomGirder, axisInfo, 11, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossLL, lstBottomLL, axisInfo, 12, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossTQ, lstBottomTQ, axisInfo, 13, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossXJB, lstBottomXJB, axisInfo, 14, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossDc, lstBottomDc, axisInfo, 15, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossZM, lstBottomZM, axisInfo, 16, lstOverObj1)
                            Else
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossJCL1, lstBottomJCL1, axisInfo, 7, lstOverObj1)
                                ' JCL2's difference list shares priority 7 with the JCL1 pair on
                                ' the line above, so both land in interJCLModule.
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceJCL2, axisInfo, 7, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceTXJC, axisInfo, 8, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceKJZ, axisInfo, 9, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceQZ, axisInfo, 10, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceGirder, axisInfo, 11, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceLL, axisInfo, 12, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceTQ, axisInfo, 13, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceXJB, axisInfo, 14, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceDc, axisInfo, 15, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceZM, axisInfo, 16, lstOverObj1)
                            End If
                            '开始判断重叠
                            If lstOverObj1 IsNot Nothing AndAlso lstOverObj1.Count Then
                                Dim curOverObj As New BasicOverObjClass1
                                ' The outline itself enters the overlap resolution as priority 0,
                                ' apart from the deducted groups, which use 1 to 16.
                                curOverObj.priority = 0
                                curOverObj.obj = AreaGraphy
                                '需要的重叠部分
                                Dim needOveredParts As List(Of BasicOverObjClass) = Nothing
                                ' GetModuleOverObj takes the outline and all tagged overlaps. It
                                ' returns the parts to deduct as BasicOverObjClass items, each
                                ' with a priority, an id and a shape whose CalcArea gives its
                                ' area.
                                GetModuleOverObj(curOverObj, lstOverObj1, needOveredParts)
                                ' An empty or missing result means nothing is deducted for this
                                ' outline and no ids are recorded.
                                If needOveredParts IsNot Nothing AndAlso needOveredParts.Count Then
                                    Dim needOver As Double
                                    For Each BOC As BasicOverObjClass In needOveredParts
                                        ' Each part's area is divided by 1000 twice, so a CalcArea
                                        ' of 2,500,000 becomes 2.5 before it is added. The
                                        ' dtFaceArr loop uses the same scaling.
                                        needOver = BOC.obj.CalcArea / 1000 / 1000
                                        ' The priority picks the field: 1 to 16 each map to one
                                        ' inter…Module field, with 7 shared by all JCL sources.
                                        ' Each matched area is added to toTal and to exactly one
                                        ' of bottomFaceModuleInfo (horizontal) or zmBrushInfo
                                        ' (inclined planar). A priority outside 1 to 16 matches no
                                        ' Case, so its area reaches no accumulator, though its id
                                        ' is still recorded below.
                                        Select Case BOC.priority
                                            Case 1
                                                toTal.interHJDModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interHJDModule += needOver
                                                Else
                                                    zmBrushInfo.interHJDModule += needOver
                                                End If
                                            Case 2
                                                toTal.interMtjModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interMtjModule += needOver
                                                Else
                                                    zmBrushInfo.interMtjModule += needOver
                                                End If
                                            Case 3
                                                toTal.interDlctModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interDlctModule += needOver
                                                Else
                                                    zmBrushInfo.interDlctModule += needOver
                                                End If
                                            Case 4
                                                toTal.interZDModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interZDModule += needOver
                                                Else
                                                    zmBrushInfo.interZDModule += needOver
                                                End If
                                            Case 5
                                                toTal.interJsjModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interJsjModule += needOver
                                                Else
                                                    zmBrushInfo.interJsjModule += needOver
                                                End If
                                            Case 6
                                                toTal.interPoleModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interPoleModule += needOver
                                                Else
                                                    zmBrushInfo.interPoleModule += needOver
                                                End If
                                            Case 7
                                                toTal.interJCLModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interJCLModule += needOver
                                                Else
                                                    zmBrushInfo.interJCLModule += needOver
                                                End If
                                            Case 8
                                                toTal.interTXJCModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interTXJCModule += needOver
                                                Else
                                                    zmBrushInfo.interTXJCModule += needOver
                                                End If
                                            Case 9
                                                toTal.interKJZModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interKJZModule += needOver
                                                Else
                                                    zmBrushInfo.interKJZModule += needOver
                                                End If
                                            Case 10
                                                toTal.interQZModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interQZModule += needOver
                                                Else
                                                    zmBrushInfo.interQZModule += needOver
                                                End If
                                            Case 11
                                                toTal.interGirderModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interGirderModule += needOver
                                                Else
                                                    zmBrushInfo.interGirderModule += needOver
                                                End If
                                            Case 12
                                                toTal.interLLModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interLLModule += needOver
                                                Else
                                                    zmBrushInfo.interLLModule += needOver
                                                End If
                                            Case 13
                                                toTal.interTQModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interTQModule += needOver
                                                Else
                                                    zmBrushInfo.interTQModule += needOver
                                                End If
                                            Case 14
                                                toTal.interXJBModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interXJBModule += needOver
                                                Else
                                                    zmBrushInfo.interXJBModule += needOver
                                                End If
                                            Case 15
                                                toTal.interDcModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interDcModule += needOver
                                                Else
                                                    zmBrushInfo.interDcModule += needOver
                                                End If
                                            Case 16
                                                toTal.interZMModule += needOver
                                                If isInTolerance Then
                                                    bottomFaceModuleInfo.interZMModule += needOver
                                                Else
                                                    zmBrushInfo.interZMModule += needOver
                                                End If
                                        End Select
                                        ' Ids are recorded by orientation: horizontal faces go to
                                        ' col3DCheckIdBottom and inclined ones to
                                        ' col3DCheckIdSide. Both collections are used without a
                                        ' Nothing check, so the caller must create them.
                                        If isInTolerance Then
                                            ' The id's string form is the Collection key. VB's
                                            ' Collection.Add throws when a key is already present,
                                            ' so the Contains test stops an element that overlaps
                                            ' several outlines or faces from being added twice.
                                            If Not col3DCheckIdBottom.Contains(BOC.id.ToString) Then
                                                col3DCheckIdBottom.Add(BOC.id, BOC.id.ToString)
                                            End If
                                        Else
                                            If Not col3DCheckIdSide.Contains(BOC.id.ToString) Then
                                                col3DCheckIdSide.Add(BOC.id, BOC.id.ToString)
                                            End If
                                        End If

                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                ' The curved-face lists come from other GetInterSolidHJD and GetInterSolid
                ' overloads that return one list per group instead of filling bottom and cross
                ' lists. The same collections and solid as above are used, including the merged
                ' colInterOverCast and the filtered colInterDC.
                If isFirst Then
                    lstInterHJD = GetInterSolidHJD(jclInterElem.colInterDBHJD, curBottomSolid, colInterMerge, False)
                    lstInterMtj = GetInterSolid(colInterOverCast, curBottomSolid, colInterMerge, False)
                    lstInterDlct = GetInterSolid(jclInterElem.colInterDLJC, curBottomSolid, colInterMerge, False)
                    lstInterZD = GetInterSolid(jclInterElem.colInterZD, curBottomSolid, colInterMerge, False)
                    lstInterJSJ = GetInterSolid(jclInterElem.colInterJSJ, curBottomSolid, colInterMerge, False)
                    lstInterPole = GetInterSolid(jclInterElem.colInterPole, curBottomSolid, colInterMerge, False)
                    lstInterJCL1 = GetInterSolid(jclInterElem.colInterJCL1, curBottomSolid, colInterMerge, False)
                    lstInterJCL2 = GetInterSolid(jclInterElem.colInterJCL2, curBottomSolid, colInterMerge, False)
                    lstInterTXJC = GetInterSolid(jclInterElem.colInterTXJC, curBottomSolid, colInterMerge, False)
                    lstInterKJZ = GetInterSolid(jclInterElem.colInterKJZ, curBottomSolid, colInterMerge, False)
                    lstInterQZ = GetInterSolid(jclInterElem.colInterQZ, curBottomSolid, colInterMerge, False)
                    lstInterGirder = GetInterSolid(jclInterElem.colInterGirder, curBottomSolid, colInterMerge, False)
                    lstInterLL = GetInterSolid(jclInterElem.colInterLL, curBottomSolid, colInterMerge, False)
                    lstInterTQ = GetInterSolid(jclInterElem.colInterTQ, curBottomSolid, colInterMerge, False)
                    lstInterXJB = GetInterSolid(jclInterElem.colInterXJB, curBottomSolid, colInterMerge, False)
                    lstInterDc = GetInterSolid(colInterDC, curBottomSolid, colInterMerge, False)
                    lstInterZM = GetInterSolid(jclInterElem.colInterZM, curBottomSolid, colInterMerge, False)
                    isFirst = False
                End If
                ' On a curved face each group is measured on its own by GetNeedSubArea, with no
                ' GetModuleOverObj step between groups. No division by 1000 is applied to these
                ' results.
                toTal.interHJDModule = toTal.interHJDModule + GetNeedSubArea(currFace, lstInterHJD, True)
                toTal.interMtjModule = toTal.interMtjModule + GetNeedSubArea(currFace, lstInterMtj, True)
                toTal.interDlctModule = toTal.interDlctModule + GetNeedSubArea(currFace, lstInterDlct, True)
                toTal.interZDModule = toTal.interZDModule + GetNeedSubArea(currFace, lstInterZD, True)
                toTal.interJsjModule = toTal.interJsjModule + GetNeedSubArea(currFace, lstInterJSJ, True)
                toTal.interPoleModule = toTal.interPoleModule + GetNeedSubArea(currFace, lstInterPole, True)
                ' For curved faces JCL1 and JCL2 both add into interJCLModule, matching their
                ' shared priority 7 on planar faces.
                toTal.interJCLModule = toTal.interJCLModule + GetNeedSubArea(currFace, lstInterJCL1, True)
                toTal.interJCLModule = toTal.interJCLModule + GetNeedSubArea(currFace, lstInterJCL2, True)
                toTal.interTXJCModule = toTal.interTXJCModule + GetNeedSubArea(currFace, lstInterTXJC, True)
                toTal.interKJZModule = toTal.interKJZModule + GetNeedSubArea(currFace, lstInterKJZ, True)
                toTal.interQZModule = toTal.interQZModule + GetNeedSubArea(currFace, lstInterQZ, True)
                toTal.interGirderModule = toTal.interGirderModule + GetNeedSubArea(currFace, lstInterGirder, True)
                toTal.interLLModule = toTal.interLLModule + GetNeedSubArea(currFace, lstInterLL, True)
                toTal.interTQModule = toTal.interTQModule + GetNeedSubArea(currFace, lstInterTQ, True)
                toTal.interXJBModule = toTal.interXJBModule + GetNeedSubArea(currFace, lstInterXJB, True)
                toTal.interDcModule = toTal.interDcModule + GetNeedSubArea(currFace, lstInterDc, True)
                toTal.interZMModule = toTal.interZMModule + GetNeedSubArea(currFace, lstInterZM, True)

                ' Curved faces skip the orientation test and go only to zmBrushInfo, never to
                ' bottomFaceModuleInfo. GetNeedSubArea is called a second time with the same
                ' arguments rather than reusing the amounts just added to toTal.
                zmBrushInfo.interHJDModule = zmBrushInfo.interHJDModule + GetNeedSubArea(currFace, lstInterHJD, True)
                zmBrushInfo.interMtjModule = zmBrushInfo.interMtjModule + GetNeedSubArea(currFace, lstInterMtj, True)
                zmBrushInfo.interDlctModule = zmBrushInfo.interDlctModule + GetNeedSubArea(currFace, lstInterDlct, True)
                zmBrushInfo.interZDModule = zmBrushInfo.interZDModule + GetNeedSubArea(currFace, lstInterZD, True)
                zmBrushInfo.interJsjModule = zmBrushInfo.interJsjModule + GetNeedSubArea(currFace, lstInterJSJ, True)
                zmBrushInfo.interPoleModule = zmBrushInfo.interPoleModule + GetNeedSubArea(currFace, lstInterPole, True)
                zmBrushInfo.interJCLModule = zmBrushInfo.interJCLModule + GetNeedSubArea(currFace, lstInterJCL1, True)
                zmBrushInfo.interJCLModule = zmBrushInfo.interJCLModule + GetNeedSubArea(currFace, lstInterJCL2, True)
                zmBrushInfo.interTXJCModule = zmBrushInfo.interTXJCModule + GetNeedSubArea(currFace, lstInterTXJC, True)
                zmBrushInfo.interKJZModule = zmBrushInfo.interKJZModule + GetNeedSubArea(currFace, lstInterKJZ, True)
                zmBrushInfo.interQZModule = zmBrushInfo.interQZModule + GetNeedSubArea(currFace, lstInterQZ, True)
                zmBrushInfo.interGirderModule = zmBrushInfo.interGirderModule + GetNeedSubArea(currFace, lstInterGirder, True)
                zmBrushInfo.interLLModule = zmBrushInfo.interLLModule + GetNeedSubArea(currFace, lstInterLL, True)
                zmBrushInfo.interTQModule = zmBrushInfo.interTQModule + GetNeedSubArea(currFace, lstInterTQ, True)
                zmBrushInfo.interXJBModule = zmBrushInfo.interXJBModule + GetNeedSubArea(currFace, lstInterXJB, True)
                zmBrushInfo.interDcModule = zmBrushInfo.interDcModule + GetNeedSubArea(currFace, lstInterDc, True)
                zmBrushInfo.interZMModule = zmBrushInfo.interZMModule + GetNeedSubArea(currFace, lstInterZM, True)
            End If
        Next
        ' dtArea changes only when isAddDt is True. dtFaceArr is then enumerated without a Nothing
        ' check, so the caller must supply it. The value dtArea holds on entry is the starting
        ' point, not zero.
        If isAddDt Then
            For Each currFace As Face In dtFaceArr
                ' Face.Area is in Revit's internal square feet, and multiplying by 0.3048 twice
                ' gives square metres. A 10 ft² face therefore adds 10 × 0.09290304 ≈ 0.929 before
                ' its covered parts are taken away.
                dtArea = dtArea + currFace.Area * 0.3048 * 0.3048
                If TypeOf currFace Is PlanarFace Then
                    Dim isInTolerance As Boolean = False
                    ' The horizontal test and the projection match the main loop. Overlaps are
                    ' found with the lists built from curBottomSolid, so these faces are measured
                    ' against the members that intersect the main solid.
                    If Math.Abs(currFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(currFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isInTolerance = True
                    End If
                    If CalcGeometry3D.GetRelativeCoordinate(currFace, lv, lw, lx, ly, lz, xyzRef) Then
                        axisInfo.axisX = lv
                        axisInfo.axisY = lw
                        axisInfo.originPt = lx
                        axisInfo.vectorX = ly
                        axisInfo.vectorY = lz
                        axisInfo.yRef = yRef
                        axisInfo.xRef = xRef
                        axisInfo.xyzRef = xyzRef
                        Dim AreaGraphies() As GraphicsWithHole = Nothing
                        If isInTolerance Then
                            CalcTransform.TransformFaceToAreaGraphy(currFace, AreaGraphies)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(currFace, axisInfo, AreaGraphies)
                        End If
                        If AreaGraphies IsNot Nothing Then
                            For Each AreaGraphy As GraphicsWithHole In AreaGraphies
                                '判断AreaGraphy与所有需要减去的构件是否相交，得到交集面
                                Dim lstOverObj1 As List(Of BasicOverObjClass1) = Nothing

                                ' Group selection and priorities mirror the main loop exactly, so
                                ' any change to a branch there needs the same change here.
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossHJD, lstBottomHJD, axisInfo, 1, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossMtj, lstBottomMtj, axisInfo, 2, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossDlct, lstBottomDlct, axisInfo, 3, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossZD, lstBottomZD, axisInfo, 4, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossJSJ, lstBottomJSJ, axisInfo, 5, lstOverObj1)
                                GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossPole, lstBottomPole, axisInfo, 6, lstOverObj1)
                                If isInTolerance Then
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstBottomCrossJcl, lstBottomJcl, axisInfo, 7, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossTXJC, lstBottomTXJC, axisInfo, 8, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossKJZ, lstBottomKJZ, axisInfo, 9, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossQZ, lstBottomQZ, axisInfo, 10, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossGirder, lstBottomGirder, axisInfo, 11, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossLL, lstBottomLL, axisInfo, 12, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossTQ, lstBottomTQ, axisInfo, 13, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossXJB, lstBottomXJB, axisInfo, 14, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossDc, lstBottomDc, axisInfo, 15, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossZM, lstBottomZM, axisInfo, 16, lstOverObj1)
                                Else
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstCrossJCL1, lstBottomJCL1, axisInfo, 7, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceJCL2, axisInfo, 7, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceTXJC, axisInfo, 8, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceKJZ, axisInfo, 9, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceQZ, axisInfo, 10, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceGirder, axisInfo, 11, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceLL, axisInfo, 12, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceTQ, axisInfo, 13, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceXJB, axisInfo, 14, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceDc, axisInfo, 15, lstOverObj1)
                                    GetAreaGraphyParam(AreaGraphy, currFace, isInTolerance, lstDifferenceZM, axisInfo, 16, lstOverObj1)
                                End If
                                '开始判断重叠
                                If lstOverObj1 IsNot Nothing AndAlso lstOverObj1.Count Then
                                    ' As in the main loop, the outline enters the resolution as
                                    ' priority 0.
                                    Dim curOverObj As New BasicOverObjClass1
                                    curOverObj.priority = 0
                                    curOverObj.obj = AreaGraphy
                                    '需要的重叠部分
                                    Dim needOveredParts As List(Of BasicOverObjClass) = Nothing
                                    GetModuleOverObj(curOverObj, lstOverObj1, needOveredParts)
                                    If needOveredParts IsNot Nothing AndAlso needOveredParts.Count Then
                                        Dim needOver As Double
                                        For Each BOC As BasicOverObjClass In needOveredParts
                                            ' Covered parts are subtracted from dtArea whatever
                                            ' their priority or the face orientation. toTal and
                                            ' the two ByRef outputs are not touched here. A 0.929
                                            ' face with one part whose CalcArea is 400,000 leaves
                                            ' 0.929 - 0.4 = 0.529.
                                            needOver = BOC.obj.CalcArea / 1000 / 1000
                                            dtArea = dtArea - needOver
                                            ' Every deducted part's id goes to col3DCheckIdSide
                                            ' here, even for horizontal faces. The main loop sends
                                            ' horizontal ones to col3DCheckIdBottom instead.
                                            If Not col3DCheckIdSide.Contains(BOC.id.ToString) Then
                                                col3DCheckIdSide.Add(BOC.id, BOC.id.ToString)
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    ' If the main loop already met a curved face, the lists built there are reused
                    ' as they are. Otherwise they are built here once, against curBottomSolid.
                    If isFirst Then
                        lstInterHJD = GetInterSolidHJD(jclInterElem.colInterDBHJD, curBottomSolid, colInterMerge, False)
                        lstInterMtj = GetInterSolid(colInterOverCast, curBottomSolid, colInterMerge, False)
                        lstInterDlct = GetInterSolid(jclInterElem.colInterDLJC, curBottomSolid, colInterMerge, False)
                        lstInterZD = GetInterSolid(jclInterElem.colInterZD, curBottomSolid, colInterMerge, False)
                        lstInterJSJ = GetInterSolid(jclInterElem.colInterJSJ, curBottomSolid, colInterMerge, False)
                        lstInterPole = GetInterSolid(jclInterElem.colInterPole, curBottomSolid, colInterMerge, False)
                        lstInterJCL1 = GetInterSolid(jclInterElem.colInterJCL1, curBottomSolid, colInterMerge, False)
                        lstInterJCL2 = GetInterSolid(jclInterElem.colInterJCL2, curBottomSolid, colInterMerge, False)
                        lstInterTXJC = GetInterSolid(jclInterElem.colInterTXJC, curBottomSolid, colInterMerge, False)
                        lstInterKJZ = GetInterSolid(jclInterElem.colInterKJZ, curBottomSolid, colInterMerge, False)
                        lstInterQZ = GetInterSolid(jclInterElem.colInterQZ, curBottomSolid, colInterMerge, False)
                        lstInterGirder = GetInterSolid(jclInterElem.colInterGirder, curBottomSolid, colInterMerge, False)
                        lstInterLL = GetInterSolid(jclInterElem.colInterLL, curBottomSolid, colInterMerge, False)
                        lstInterTQ = GetInterSolid(jclInterElem.colInterTQ, curBottomSolid, colInterMerge, False)
                        lstInterXJB = GetInterSolid(jclInterElem.colInterXJB, curBottomSolid, colInterMerge, False)
                        lstInterDc = GetInterSolid(colInterDC, curBottomSolid, colInterMerge, False)
                        lstInterZM = GetInterSolid(jclInterElem.colInterZM, curBottomSolid, colInterMerge, False)
                        isFirst = False
                    End If
                    ' Each group's covered area on a curved face is subtracted independently.
                    ' There is no floor at zero, so deductions larger than the face area make
                    ' dtArea negative.
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterHJD, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterMtj, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterDlct, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterZD, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterJSJ, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterPole, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterJCL1, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterJCL2, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterTXJC, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterKJZ, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterQZ, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterGirder, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterLL, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterTQ, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterXJB, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterDc, True)
                    dtArea = dtArea - GetNeedSubArea(currFace, lstInterZM, True)
                End If
            Next
        End If

        ' colInterMerge, passed to every intersection call above, goes with calcItem to
        ' AddErrorInfo. This step runs only when the early return was not taken.
        AddErrorInfo(curEle, colInterMerge, calcItem)
        ' The combined total comes back by return value, and the orientation split comes back
        ' through bottomFaceModuleInfo and zmBrushInfo. For each group, toTal equals the sum of
        ' the matching fields in those two outputs, provided the repeated GetNeedSubArea calls
        ' give equal results.
        Return toTal
    End Function

End Class
