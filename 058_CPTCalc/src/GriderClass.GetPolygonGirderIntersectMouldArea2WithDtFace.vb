' Works out, for one girder element, how much formwork (mould) face area is covered by each kind
' of neighbouring component, and optionally nets the same overlaps out of a second set of faces
' whose total is returned through DtArea. The girder solid is intersected up front with every
' category of neighbouring element held in a GirderModuleInterElem, giving intersection and
' difference solid lists per category. Each planar face is flattened into 2D GraphicsWithHole
' regions and tested against those lists with a numeric priority. GetModuleOverObj then yields the
' covered pieces, whose areas are summed into per-category fields. Non-planar faces use
' solid-based subtraction instead, built lazily once and shared by both face loops.
Imports AxEWDRAWLib
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI.Events
Imports System.Math
Imports System
Imports System.Web.UI

Imports Microsoft.Office.Interop

Imports System.Windows.Forms.Integration

Imports ProjectXmlAndImge
Imports CptLib
Imports EleInfoOper
Imports ElevationLib
Imports ComponentLib
Imports CadLib
Imports EleInfoConstruct
Imports GraphicsMathLib
Imports Graphics2DLib
Imports AdWindows
Imports RevitCXConversionLib
Imports Autodesk.Revit.Creation
Imports Microsoft.VisualBasic.CallType


Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports System.IO.StringReader
Imports SqlDB

Imports System.Windows

Imports System.Runtime.InteropServices
Imports RevitGeometryLib
Imports RevitTranCxSolid
Imports RevitEWDrawConversionLib
Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns a GirderModuleInfo whose inter*Module fields hold the covered area per neighbouring
    ''' category for the faces in mouldFace. DtArea and col3DCheckId are ByRef outputs. DtArea is
    ''' added to, not reset, so the caller must initialise it. col3DCheckId is replaced by a new
    ''' collection holding the ids of every element that covered any processed face. bottomFace is
    ''' skipped unless isAddBottom is True. calcItem is only passed through to AddErrorInfo at the
    ''' end.
    ''' </summary>
    Private Function GetPolygonGirderIntersectMouldArea2(curEle As Element, isAddDt As Boolean, mouldFace As Microsoft.VisualBasic.Collection, dtface As Microsoft.VisualBasic.Collection, girderInterElem As GirderModuleInterElem, isAddBottom As Boolean, bottomFace As Face, ByRef DtArea As Double, ByRef col3DCheckId As Microsoft.VisualBasic.Collection, calcItem As String) As GirderModuleInfo
        Dim result As GirderModuleInfo
        ' The single accumulator that every branch below adds into. It is returned as is when
        ' nothing overlaps, and also in the empty-input case.
        Dim moduleInfo As New GirderModuleInfo
        ' With no mould faces the method returns at once. It does not reset col3DCheckId, does not
        ' touch DtArea, does not process dtface (even when isAddDt is True) and reports no errors.
        If mouldFace Is Nothing OrElse mouldFace.Count = 0 Then
            result = moduleInfo
        Else
            ' A new collection replaces whatever the caller passed, so ids from earlier calls are
            ' not kept. This happens only on the non-empty path.
            col3DCheckId = New Microsoft.VisualBasic.Collection
            ' One solid for the whole girder is built here. Every category below is intersected
            ' against this same solid, so it must come from curEle before any face is examined.
            Dim girderSolid As Solid = CreationClass.CreateGirderSolid(curEle)
            ' Shared error sink. Every solid operation in both face loops appends to it, and it is
            ' reported once through AddErrorInfo just before returning.
            Dim colError As New Microsoft.VisualBasic.Collection

            ' The sub* lists for each category stay empty here. They are filled only when a
            ' non-planar face is met (see the needCalcSolid block), because only that branch uses
            ' them.
            Dim subYZZ As New List(Of SolidInfo)
            Dim interYZZ As New List(Of SolidInfo)
            Dim diffYZZ As New List(Of SolidInfo)
            ' Fills interYZZ and diffYZZ from the girder solid and the YZZ elements. These two
            ' lists feed the priority-1 overlap test for every planar face in both loops.
            GetInterAndDiffSolidYZZ(girderSolid, girderInterElem.colInterYZZ, interYZZ, diffYZZ, colError)

            Dim subYZL As New List(Of SolidInfo)
            Dim interYZL As New List(Of SolidInfo)
            Dim diffYZL As New List(Of SolidInfo)
            ' The same pattern is used for the YZL, YZQ, YZB, YZYTB and YZKTB groups, each through
            ' its own helper. All six, plus YZLT, later share priority 1 and are told apart only
            ' by class name.
            GetInterAndDiffSolidYZL(girderSolid, girderInterElem.colInterYZL, interYZL, diffYZL, colError)

            Dim subYZQ As New List(Of SolidInfo)
            Dim interYZQ As New List(Of SolidInfo)
            Dim diffYZQ As New List(Of SolidInfo)
            GetInterAndDiffSolidYZQ(girderSolid, girderInterElem.colInterYZQ, interYZQ, diffYZQ, colError)

            Dim subYZB As New List(Of SolidInfo)
            Dim interYZB As New List(Of SolidInfo)
            Dim diffYZB As New List(Of SolidInfo)
            GetInterAndDiffSolidYZB(girderSolid, girderInterElem.colInterYZB, interYZB, diffYZB, colError)

            Dim subYZYTB As New List(Of SolidInfo)
            Dim interYZYTB As New List(Of SolidInfo)
            Dim diffYZYTB As New List(Of SolidInfo)
            GetInterAndDiffSolidYZYTB(girderSolid, girderInterElem.colInterYZYTB, interYZYTB, diffYZYTB, colError)

            Dim subYZKTB As New List(Of SolidInfo)
            Dim interYZKTB As New List(Of SolidInfo)
            Dim diffYZKTB As New List(Of SolidInfo)
            GetInterAndDiffSolidYZKTB(girderSolid, girderInterElem.colInterYZKTB, interYZKTB, diffYZKTB, colError)

            Dim subYZLT As New List(Of SolidInfo)
            Dim interYZLT As New List(Of SolidInfo)
            Dim diffYZLT As New List(Of SolidInfo)
            ' YZLT goes through the generic GetInterAndDiffSolid rather than a category-specific
            ' helper, yet it still joins the priority-1 group below.
            GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYZLT, interYZLT, diffYZLT, colError)

            Dim subMTJ As New List(Of SolidInfo)
            Dim interMTJ As New List(Of SolidInfo)
            Dim diffMTJ As New List(Of SolidInfo)
            ' MTJ, DLJC, JSJ, JCL, TXJC, SBJC, ZM, Pole, TWall and Girder1 use GetInterSolid. HJD
            ' uses its own GetInterSolidHJD. The remaining categories use GetInterAndDiffSolid or
            ' the stair variant. Every call fills the same pair of inter/diff list parameters.
            GetInterSolid(girderSolid, girderInterElem.colInterMTJ, interMTJ, diffMTJ, colError)

            Dim subDLJC As New List(Of SolidInfo)
            Dim interDLJC As New List(Of SolidInfo)
            Dim diffDLJC As New List(Of SolidInfo)
            GetInterSolid(girderSolid, girderInterElem.colInterDLJC, interDLJC, diffDLJC, colError)

            Dim subJSJ As New List(Of SolidInfo)
            Dim interJSJ As New List(Of SolidInfo)
            Dim diffJSJ As New List(Of SolidInfo)
            GetInterSolid(girderSolid, girderInterElem.colInterJSJ, interJSJ, diffJSJ, colError)

            Dim subJCL As New List(Of SolidInfo)
            Dim interJCL As New List(Of SolidInfo)
            Dim diffJCL As New List(Of SolidInfo)
            GetInterSolid(girderSolid, girderInterElem.colInterJCL, interJCL, diffJCL, colError)

            Dim subTXJC As New List(Of SolidInfo)
            Dim interTXJC As New List(Of SolidInfo)
            Dim diffTXJC As New List(Of SolidInfo)
            GetInterSolid(girderSolid, girderInterElem.colInterTXJC, interTXJC, diffTXJC, colError)

            Dim subSBJC As New List(Of SolidInfo)
            Dim interSBJC As New List(Of SolidInfo)
            Dim diffSBJC As New List(Of SolidInfo)
            GetInterSolid(girderSolid, girderInterElem.colInterSBJC, interSBJC, diffSBJC, colError)

            Dim subZM As New List(Of SolidInfo)
            Dim interZM As New List(Of SolidInfo)
            Dim diffZM As New List(Of SolidInfo)
            GetInterSolid(girderSolid, girderInterElem.colInterZM, interZM, diffZM, colError)

            Dim subPole As New List(Of SolidInfo)
            Dim interPole As New List(Of SolidInfo)
            Dim diffPole As New List(Of SolidInfo)
            GetInterSolid(girderSolid, girderInterElem.colInterPole, interPole, diffPole, colError)

            Dim subHJD As New List(Of SolidInfo)
            Dim interHJD As New List(Of SolidInfo)
            Dim diffHJD As New List(Of SolidInfo)
            GetInterSolidHJD(girderSolid, girderInterElem.colInterHJD, interHJD, diffHJD, colError)

            Dim subTWall As New List(Of SolidInfo)
            Dim interTWall As New List(Of SolidInfo)
            Dim diffTWall As New List(Of SolidInfo)
            GetInterSolid(girderSolid, girderInterElem.colInterTWall, interTWall, diffTWall, colError)

            Dim subGirder1 As New List(Of SolidInfo)
            Dim interGirder1 As New List(Of SolidInfo)
            Dim diffGirder1 As New List(Of SolidInfo)
            ' Girder1 goes through GetInterSolid and Girder2 through GetInterAndDiffSolid. Both
            ' end up with priority 12 and in the single interGirderModule field.
            GetInterSolid(girderSolid, girderInterElem.colInterGirder1, interGirder1, diffGirder1, colError)

            Dim subGirder2 As New List(Of SolidInfo)
            Dim interGirder2 As New List(Of SolidInfo)
            Dim diffGirder2 As New List(Of SolidInfo)
            GetInterAndDiffSolid(girderSolid, girderInterElem.colInterGirder2, interGirder2, diffGirder2, colError)

            Dim subBoard As New List(Of SolidInfo)
            Dim interBoard As New List(Of SolidInfo)
            Dim diffBoard As New List(Of SolidInfo)
            GetInterAndDiffSolid(girderSolid, girderInterElem.colInterBoard, interBoard, diffBoard, colError)

            Dim subTYTG As New List(Of SolidInfo)
            Dim interTYTG As New List(Of SolidInfo)
            Dim diffTYTG As New List(Of SolidInfo)
            GetInterAndDiffSolid(girderSolid, girderInterElem.colInterTYTG, interTYTG, diffTYTG, colError)

            Dim subYX As New List(Of SolidInfo)
            Dim interYX As New List(Of SolidInfo)
            Dim diffYX As New List(Of SolidInfo)
            GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYX, interYX, diffYX, colError)

            Dim subYP As New List(Of SolidInfo)
            Dim interYP As New List(Of SolidInfo)
            Dim diffYP As New List(Of SolidInfo)
            GetInterAndDiffSolid(girderSolid, girderInterElem.colInterYP, interYP, diffYP, colError)

            Dim subLJY As New List(Of SolidInfo)
            Dim interLJY As New List(Of SolidInfo)
            Dim diffLJY As New List(Of SolidInfo)
            GetInterAndDiffSolid(girderSolid, girderInterElem.colInterLJY, interLJY, diffLJY, colError)

            Dim subStairs As New List(Of SolidInfo)
            Dim interStairs As New List(Of SolidInfo)
            Dim diffStairs As New List(Of SolidInfo)
            ' Stairs alone use GetInterAndDiffSolidStair. Stair landings use the generic helper.
            GetInterAndDiffSolidStair(girderSolid, girderInterElem.colInterStairs, interStairs, diffStairs, colError)

            Dim subStairsLanding As New List(Of SolidInfo)
            Dim interStairsLanding As New List(Of SolidInfo)
            Dim diffStairsLanding As New List(Of SolidInfo)
            GetInterAndDiffSolid(girderSolid, girderInterElem.colInterStairsLanding, interStairsLanding, diffStairsLanding, colError)

            ' Local-axis outputs for the current planar face. They are overwritten for each face
            ' and copied into axisInfo, so they carry no meaning between faces once a face has
            ' been handled.
            Dim axisLineX As Line = Nothing
            Dim axisLineY As Line = Nothing
            Dim originPt As XYZ = Nothing
            Dim vectorX As XYZ = Nothing
            Dim vectorY As XYZ = Nothing
            ' xRef and yRef are never changed in this method, so axisInfo.xRef and axisInfo.yRef
            ' are always 0 here.
            Dim xRef As Double = 0
            Dim yRef As Double = 0
            ' Fixed reference value handed to GetRelativeCoordinate for every face and stored in
            ' axisInfo.xyzRef.
            Dim xyzRef As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)
            ' A single AxisInformation instance is reused and overwritten field by field for each
            ' planar face in both the mould and dt loops.
            Dim axisInfo As New MTJClass.AxisInformation
            ' Lazy flag shared by both face loops. The 26 sub* intersection lists are computed the
            ' first time any non-planar face appears, in either loop, and reused for every later
            ' non-planar face.
            Dim needCalcSolid As Boolean = True

            ' Each mould face is handled independently. Its contributions are simply added to
            ' moduleInfo, so the order of faces does not change the totals.
            For Each curFace As Face In mouldFace
                Dim isHorizontal As Boolean = False
                ' A face counts as horizontal when its normal, sampled at parameter (0.5, 0.5),
                ' has Z within PRECISION of +1 or -1. For example, a Z of 0.9999 with PRECISION
                ' 0.001 passes, and a sloping face with Z of 0.7 does not.
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isHorizontal = True
                End If
                ' The bottom face is skipped unless isAddBottom is set. Equals compares against
                ' the passed Face, so a Nothing bottomFace excludes nothing.
                If isAddBottom OrElse Not curFace.Equals(bottomFace) Then
                    ' Planar faces use the 2D polygon overlap route. Any other face type falls to
                    ' the solid-subtraction route in the Else branch.
                    If TypeOf curFace Is PlanarFace Then
                        ' If no local coordinate system can be built for the face, the face is
                        ' silently skipped. It adds nothing and records no ids.
                        If CalcGeometry3D.GetRelativeCoordinate(curFace, axisLineX, axisLineY, originPt, vectorX, vectorY, xyzRef) Then
                            axisInfo.axisX = axisLineX
                            axisInfo.axisY = axisLineY
                            axisInfo.originPt = originPt
                            axisInfo.vectorX = vectorX
                            axisInfo.vectorY = vectorY
                            axisInfo.yRef = yRef
                            axisInfo.xRef = xRef
                            axisInfo.xyzRef = xyzRef
                            Dim graphys() As GraphicsWithHole = Nothing
                            ' Horizontal faces are converted without axisInfo. Other faces are
                            ' projected through the local axes set just above, so axisInfo must be
                            ' filled before this call.
                            If isHorizontal Then
                                CalcTransform.TransformFaceToAreaGraphy(curFace, graphys)
                            Else
                                CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, graphys)
                            End If
                            ' The conversion may leave graphys as Nothing, and then the face
                            ' contributes nothing. A face can also yield several regions, each
                            ' processed separately.
                            If graphys IsNot Nothing Then
                                For Each graphy As GraphicsWithHole In graphys
                                    ' overList starts as Nothing and is built up across the calls
                                    ' below. Each call may add candidate overlap pieces tagged
                                    ' with the priority number passed to it.
                                    Dim overList As List(Of BasicOverObjClass1) = Nothing
                                    ' Priority 1 is shared by all seven YZ categories. Their areas
                                    ' are separated again later by looking up each covering
                                    ' element's class name.
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffYZZ, interYZZ, axisInfo, 1, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffYZL, interYZL, axisInfo, 1, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffYZQ, interYZQ, axisInfo, 1, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffYZB, interYZB, axisInfo, 1, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffYZYTB, interYZYTB, axisInfo, 1, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffYZKTB, interYZKTB, axisInfo, 1, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffYZLT, interYZLT, axisInfo, 1, overList)
                                    ' Priorities 2 to 19 map one-to-one onto moduleInfo fields in
                                    ' the Select Case below, so the number passed here decides
                                    ' which field the covered area lands in.
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffMTJ, interMTJ, axisInfo, 2, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffDLJC, interDLJC, axisInfo, 3, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffJSJ, interJSJ, axisInfo, 4, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffJCL, interJCL, axisInfo, 5, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffTXJC, interTXJC, axisInfo, 6, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffSBJC, interSBJC, axisInfo, 7, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffZM, interZM, axisInfo, 8, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffPole, interPole, axisInfo, 9, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffHJD, interHJD, axisInfo, 10, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffTWall, interTWall, axisInfo, 11, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffGirder1, interGirder1, axisInfo, 12, overList)
                                    ' Girder2 uses the overload that takes only the diff list,
                                    ' with the same priority 12 as Girder1.
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffGirder2, axisInfo, 12, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffBoard, interBoard, axisInfo, 13, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffTYTG, interTYTG, axisInfo, 14, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffYX, interYX, axisInfo, 15, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffYP, interYP, axisInfo, 16, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffLJY, interLJY, axisInfo, 17, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffStairs, interStairs, axisInfo, 18, overList)
                                    GetAreaGraphyParam(graphy, curFace, isHorizontal, diffStairsLanding, interStairsLanding, axisInfo, 19, overList)
                                    ' Only regions that collected at least one candidate go on to
                                    ' overlap resolution.
                                    If overList IsNot Nothing AndAlso overList.Count <> 0 Then
                                        Dim baseObj As New BasicOverObjClass1
                                        ' The face region itself is the base object with priority
                                        ' 0, and the collected candidates are resolved against it.
                                        baseObj.priority = 0
                                        baseObj.obj = graphy
                                        Dim overObjs As List(Of BasicOverObjClass) = Nothing
                                        ' Resolves the base region against all candidates and
                                        ' returns the covered pieces. Each piece carries a
                                        ' priority, which picks the category, and an element id.
                                        GetModuleOverObj(baseObj, overList, overObjs)
                                        If overObjs IsNot Nothing AndAlso overObjs.Count <> 0 Then
                                            For Each overObj As BasicOverObjClass In overObjs
                                                ' The piece area from CalcArea is divided by 1000
                                                ' twice before being added. For example, 2,500,000
                                                ' becomes 2.5.
                                                Dim area As Double = overObj.obj.CalcArea() / 1000 / 1000
                                                ' The priority set in the GetAreaGraphyParam calls
                                                ' picks the destination field. A priority with no
                                                ' Case adds nothing.
                                                Select Case overObj.priority
                                                    Case 1
                                                        ' For the shared priority 1, the element is fetched
                                                        ' from the active document by the piece's id, and
                                                        ' its component class name decides the YZ field.
                                                        Dim className As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(overObj.id)), PubModule.m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                                                        ' The name is compared with fixed values in order,
                                                        ' the first match wins, and two values both lead to
                                                        ' interYZQModule. If nothing matches, the area is
                                                        ' dropped, but the id is still recorded below.
                                                        If className = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11722) Then
                                                            moduleInfo.interYZLModule += area
                                                        ElseIf className = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11732) OrElse className = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11744) Then
                                                            moduleInfo.interYZQModule += area
                                                        ElseIf className = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11756) Then
                                                            moduleInfo.interYZNEQModule += area
                                                        ElseIf className = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11688) Then
                                                            moduleInfo.interYZBModule += area
                                                        ElseIf className = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11674) Then
                                                            moduleInfo.interYZYTBModule += area
                                                        ElseIf className = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11698) Then
                                                            moduleInfo.interYZKTBModule += area
                                                        ElseIf className = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11712) Then
                                                            moduleInfo.interYZZModule += area
                                                        ElseIf className = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12690) Then
                                                            moduleInfo.interYZLTModule += area
                                                        End If
                                                    Case 2
                                                        moduleInfo.interMTJModule += area
                                                    Case 3
                                                        moduleInfo.interDLJCModule += area
                                                    Case 4
                                                        moduleInfo.interJSJModule += area
                                                    Case 5
                                                        moduleInfo.interJCLModule += area
                                                    Case 6
                                                        moduleInfo.interTXJCModule += area
                                                    Case 7
                                                        moduleInfo.interSBJCModule += area
                                                    Case 8
                                                        moduleInfo.interZMModule += area
                                                    Case 9
                                                        moduleInfo.interPoleModule += area
                                                    Case 10
                                                        moduleInfo.interHJDModule += area
                                                    Case 11
                                                        moduleInfo.interTWallModule += area
                                                    Case 12
                                                        ' Girder1 and Girder2 pieces both accumulate here.
                                                        moduleInfo.interGirderModule += area
                                                    Case 13
                                                        moduleInfo.interBoardModule += area
                                                    Case 14
                                                        moduleInfo.interTYTGModule += area
                                                    Case 15
                                                        moduleInfo.interYXModule += area
                                                    Case 16
                                                        moduleInfo.interYPModule += area
                                                    Case 17
                                                        moduleInfo.interLJYModule += area
                                                    Case 18
                                                        moduleInfo.interStairsModule += area
                                                    Case 19
                                                        moduleInfo.interStairsLandingModule += area
                                                End Select
                                                ' Collection.Add throws on a duplicate key, so the
                                                ' id string is checked first. Each covering element
                                                ' is recorded once, however many faces or regions it
                                                ' covers.
                                                If Not col3DCheckId.Contains(overObj.id.ToString()) Then
                                                    col3DCheckId.Add(overObj.id, overObj.id.ToString())
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' The first non-planar face in either loop triggers one intersection pass
                        ' per category. The results are reused for later faces, because the girder
                        ' solid and element lists do not change within the call.
                        If needCalcSolid Then
                            subYZZ = GetInterSolidYZZ(girderInterElem.colInterYZZ, girderSolid, colError)
                            subYZL = GetInterSolidYZL(girderInterElem.colInterYZL, girderSolid, colError)
                            subYZQ = GetInterSolidYZQ(girderInterElem.colInterYZQ, girderSolid, colError)
                            subYZB = GetInterSolidYZB(girderInterElem.colInterYZB, girderSolid, colError)
                            subYZYTB = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, girderSolid, colError)
                            subYZKTB = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, girderSolid, colError)
                            subYZLT = GetInterSolid(girderInterElem.colInterYZLT, girderSolid, colError)
                            subMTJ = GetInterSolid(girderInterElem.colInterMTJ, girderSolid, colError)
                            subDLJC = GetInterSolid(girderInterElem.colInterDLJC, girderSolid, colError)
                            subJSJ = GetInterSolid(girderInterElem.colInterJSJ, girderSolid, colError)
                            subJCL = GetInterSolid(girderInterElem.colInterJCL, girderSolid, colError)
                            subTXJC = GetInterSolid(girderInterElem.colInterTXJC, girderSolid, colError)
                            subSBJC = GetInterSolid(girderInterElem.colInterSBJC, girderSolid, colError)
                            subZM = GetInterSolid(girderInterElem.colInterZM, girderSolid, colError)
                            subPole = GetInterSolid(girderInterElem.colInterPole, girderSolid, colError)
                            subHJD = GetInterSolidHJD(girderInterElem.colInterHJD, girderSolid, colError)
                            subTWall = GetInterSolid(girderInterElem.colInterTWall, girderSolid, colError)
                            subGirder1 = GetInterSolid(girderInterElem.colInterGirder1, girderSolid, colError)
                            subGirder2 = GetInterSolid(girderInterElem.colInterGirder2, girderSolid, colError)
                            subBoard = GetInterSolid(girderInterElem.colInterBoard, girderSolid, colError)
                            subTYTG = GetInterSolid(girderInterElem.colInterTYTG, girderSolid, colError)
                            subYX = GetInterSolid(girderInterElem.colInterYX, girderSolid, colError)
                            subYP = GetInterSolid(girderInterElem.colInterYP, girderSolid, colError)
                            subLJY = GetInterSolid(girderInterElem.colInterLJY, girderSolid, colError)
                            subStairs = GetInterSolid(girderInterElem.colInterStairs, girderSolid, colError)
                            subStairsLanding = GetInterSolid(girderInterElem.colInterStairsLanding, girderSolid, colError)
                            ' Cleared so the dt loop and later faces reuse these lists instead of
                            ' recomputing them.
                            needCalcSolid = False
                        End If
                        ' GetNeedSubArea's result is added to moduleInfo without the division by
                        ' 1000 twice used on the planar route.
                        moduleInfo.interYZZModule += GetNeedSubArea(curFace, subYZZ, True)
                        moduleInfo.interYZLModule += GetNeedSubArea(curFace, subYZL, True)
                        moduleInfo.interYZQModule += GetNeedSubArea(curFace, subYZQ, True)
                        moduleInfo.interYZBModule += GetNeedSubArea(curFace, subYZB, True)
                        moduleInfo.interYZYTBModule += GetNeedSubArea(curFace, subYZYTB, True)
                        moduleInfo.interYZKTBModule += GetNeedSubArea(curFace, subYZKTB, True)
                        moduleInfo.interYZLTModule += GetNeedSubArea(curFace, subYZLT, True)
                        moduleInfo.interMTJModule += GetNeedSubArea(curFace, subMTJ, True)
                        moduleInfo.interDLJCModule += GetNeedSubArea(curFace, subDLJC, True)
                        moduleInfo.interJSJModule += GetNeedSubArea(curFace, subJSJ, True)
                        moduleInfo.interJCLModule += GetNeedSubArea(curFace, subJCL, True)
                        moduleInfo.interTXJCModule += GetNeedSubArea(curFace, subTXJC, True)
                        moduleInfo.interSBJCModule += GetNeedSubArea(curFace, subSBJC, True)
                        moduleInfo.interZMModule += GetNeedSubArea(curFace, subZM, True)
                        moduleInfo.interPoleModule += GetNeedSubArea(curFace, subPole, True)
                        moduleInfo.interHJDModule += GetNeedSubArea(curFace, subHJD, True)
                        moduleInfo.interTWallModule += GetNeedSubArea(curFace, subTWall, True)
                        ' Girder1 and Girder2 are measured separately against the face, then
                        ' summed into the single girder field.
                        moduleInfo.interGirderModule += GetNeedSubArea(curFace, subGirder1, True)
                        moduleInfo.interGirderModule += GetNeedSubArea(curFace, subGirder2, True)
                        moduleInfo.interBoardModule += GetNeedSubArea(curFace, subBoard, True)
                        moduleInfo.interTYTGModule += GetNeedSubArea(curFace, subTYTG, True)
                        moduleInfo.interYXModule += GetNeedSubArea(curFace, subYX, True)
                        moduleInfo.interYPModule += GetNeedSubArea(curFace, subYP, True)
                        moduleInfo.interLJYModule += GetNeedSubArea(curFace, subLJY, True)
                        moduleInfo.interStairsModule += GetNeedSubArea(curFace, subStairs, True)
                        moduleInfo.interStairsLandingModule += GetNeedSubArea(curFace, subStairsLanding, True)
                    End If
                End If
            Next

            ' DtArea is processed only when isAddDt is set and dtface has faces. The same
            ' per-category lists and the same axisInfo instance are reused.
            If isAddDt AndAlso dtface IsNot Nothing AndAlso dtface.Count > 0 Then
                For Each dtFaceItem As Face In dtface
                    ' The full face area is added first. Face.Area is in square feet, so it is
                    ' multiplied by 304.8 squared to give square millimetres: 1 square foot adds
                    ' 92,903.04. This happens before the bottom-face and planarity tests, so every
                    ' dt face contributes its whole area.
                    DtArea = DtArea + dtFaceItem.Area * 304.8 * 304.8
                    Dim isDtHorizontal As Boolean = False
                    ' Same horizontal test as for mould faces. It chooses which
                    ' TransformFaceToAreaGraphy overload is used.
                    If Math.Abs(dtFaceItem.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(dtFaceItem.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isDtHorizontal = True
                    End If
                    ' When the bottom face is excluded here, its full area has already been added
                    ' to DtArea above, and only the overlap subtraction is skipped.
                    If isAddBottom OrElse Not dtFaceItem.Equals(bottomFace) Then
                        If TypeOf dtFaceItem Is PlanarFace Then
                            ' If no local axes are found, the face keeps its full area in DtArea
                            ' with nothing subtracted.
                            If CalcGeometry3D.GetRelativeCoordinate(dtFaceItem, axisLineX, axisLineY, originPt, vectorX, vectorY, xyzRef) Then
                                axisInfo.axisX = axisLineX
                                axisInfo.axisY = axisLineY
                                axisInfo.originPt = originPt
                                axisInfo.vectorX = vectorX
                                axisInfo.vectorY = vectorY
                                axisInfo.yRef = yRef
                                axisInfo.xRef = xRef
                                axisInfo.xyzRef = xyzRef
                                Dim dtGraphys() As GraphicsWithHole = Nothing
                                If isDtHorizontal Then
                                    CalcTransform.TransformFaceToAreaGraphy(dtFaceItem, dtGraphys)
                                Else
                                    CalcTransform.TransformFaceToAreaGraphy(dtFaceItem, axisInfo, dtGraphys)
                                End If
                                If dtGraphys IsNot Nothing Then
                                    For Each dtGraphy As GraphicsWithHole In dtGraphys
                                        Dim dtOverList As List(Of BasicOverObjClass1) = Nothing
                                        ' Builds the same candidate list with the same priorities
                                        ' as the mould loop. Here, though, the priority does not
                                        ' choose a destination, because every covered piece is
                                        ' subtracted from DtArea alike.
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffYZZ, interYZZ, axisInfo, 1, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffYZL, interYZL, axisInfo, 1, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffYZQ, interYZQ, axisInfo, 1, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffYZB, interYZB, axisInfo, 1, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffYZYTB, interYZYTB, axisInfo, 1, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffYZKTB, interYZKTB, axisInfo, 1, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffYZLT, interYZLT, axisInfo, 1, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffMTJ, interMTJ, axisInfo, 2, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffDLJC, interDLJC, axisInfo, 3, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffJSJ, interJSJ, axisInfo, 4, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffJCL, interJCL, axisInfo, 5, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffTXJC, interTXJC, axisInfo, 6, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffSBJC, interSBJC, axisInfo, 7, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffZM, interZM, axisInfo, 8, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffPole, interPole, axisInfo, 9, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffHJD, interHJD, axisInfo, 10, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffTWall, interTWall, axisInfo, 11, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffGirder1, interGirder1, axisInfo, 12, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffGirder2, axisInfo, 12, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffBoard, interBoard, axisInfo, 13, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffTYTG, interTYTG, axisInfo, 14, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffYX, interYX, axisInfo, 15, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffYP, interYP, axisInfo, 16, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffLJY, interLJY, axisInfo, 17, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffStairs, interStairs, axisInfo, 18, dtOverList)
                                        GetAreaGraphyParam(dtGraphy, dtFaceItem, isDtHorizontal, diffStairsLanding, interStairsLanding, axisInfo, 19, dtOverList)
                                        ' With no candidates the region's area stays fully counted
                                        ' in DtArea.
                                        If dtOverList IsNot Nothing AndAlso dtOverList.Count <> 0 Then
                                            Dim dtBaseObj As New BasicOverObjClass1
                                            dtBaseObj.priority = 0
                                            dtBaseObj.obj = dtGraphy
                                            Dim dtOverObjs As List(Of BasicOverObjClass) = Nothing
                                            GetModuleOverObj(dtBaseObj, dtOverList, dtOverObjs)
                                            If dtOverObjs IsNot Nothing AndAlso dtOverObjs.Count <> 0 Then
                                                For Each dtOverObj As BasicOverObjClass In dtOverObjs
                                                    ' The covered piece's area is subtracted exactly as
                                                    ' CalcArea reports it, with no division. moduleInfo
                                                    ' is not updated from dt faces.
                                                    Dim overArea As Double = dtOverObj.obj.CalcArea()
                                                    DtArea = DtArea - overArea
                                                    ' dt overlaps add to the same id collection as the
                                                    ' mould overlaps, with the same duplicate-key guard.
                                                    If Not col3DCheckId.Contains(dtOverObj.id.ToString()) Then
                                                        col3DCheckId.Add(dtOverObj.id, dtOverObj.id.ToString())
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            ' Reuses the lists if a non-planar mould face already built them.
                            ' Otherwise they are built here once.
                            If needCalcSolid Then
                                subYZZ = GetInterSolidYZZ(girderInterElem.colInterYZZ, girderSolid, colError)
                                subYZL = GetInterSolidYZL(girderInterElem.colInterYZL, girderSolid, colError)
                                subYZQ = GetInterSolidYZQ(girderInterElem.colInterYZQ, girderSolid, colError)
                                subYZB = GetInterSolidYZB(girderInterElem.colInterYZB, girderSolid, colError)
                                subYZYTB = GetInterSolidYZYTB(girderInterElem.colInterYZYTB, girderSolid, colError)
                                subYZKTB = GetInterSolidYZKTB(girderInterElem.colInterYZKTB, girderSolid, colError)
                                subYZLT = GetInterSolid(girderInterElem.colInterYZLT, girderSolid, colError)
                                subMTJ = GetInterSolid(girderInterElem.colInterMTJ, girderSolid, colError)
                                subDLJC = GetInterSolid(girderInterElem.colInterDLJC, girderSolid, colError)
                                subJSJ = GetInterSolid(girderInterElem.colInterJSJ, girderSolid, colError)
                                subJCL = GetInterSolid(girderInterElem.colInterJCL, girderSolid, colError)
                                subTXJC = GetInterSolid(girderInterElem.colInterTXJC, girderSolid, colError)
                                subSBJC = GetInterSolid(girderInterElem.colInterSBJC, girderSolid, colError)
                                subZM = GetInterSolid(girderInterElem.colInterZM, girderSolid, colError)
                                subPole = GetInterSolid(girderInterElem.colInterPole, girderSolid, colError)
                                subHJD = GetInterSolidHJD(girderInterElem.colInterHJD, girderSolid, colError)
                                subTWall = GetInterSolid(girderInterElem.colInterTWall, girderSolid, colError)
                                subGirder1 = GetInterSolid(girderInterElem.colInterGirder1, girderSolid, colError)
                                subGirder2 = GetInterSolid(girderInterElem.colInterGirder2, girderSolid, colError)
                                subBoard = GetInterSolid(girderInterElem.colInterBoard, girderSolid, colError)
                                subTYTG = GetInterSolid(girderInterElem.colInterTYTG, girderSolid, colError)
                                subYX = GetInterSolid(girderInterElem.colInterYX, girderSolid, colError)
                                subYP = GetInterSolid(girderInterElem.colInterYP, girderSolid, colError)
                                subLJY = GetInterSolid(girderInterElem.colInterLJY, girderSolid, colError)
                                subStairs = GetInterSolid(girderInterElem.colInterStairs, girderSolid, colError)
                                subStairsLanding = GetInterSolid(girderInterElem.colInterStairsLanding, girderSolid, colError)
                                needCalcSolid = False
                            End If
                            ' GetNeedSubArea is scaled by 1000 twice before subtraction, the
                            ' inverse of the mould-route division. Its result thus meets DtArea's
                            ' square-millimetre total on a matching scale. Each category is
                            ' subtracted on its own.
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subYZZ, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subYZL, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subYZQ, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subYZB, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subYZYTB, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subYZKTB, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subYZLT, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subMTJ, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subDLJC, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subJSJ, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subJCL, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subTXJC, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subSBJC, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subZM, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subPole, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subHJD, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subTWall, True) * 1000 * 1000
                            ' Girder1 and Girder2 are subtracted separately, as in the mould loop.
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subGirder1, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subGirder2, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subBoard, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subTYTG, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subYX, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subYP, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subLJY, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subStairs, True) * 1000 * 1000
                            DtArea = DtArea - GetNeedSubArea(dtFaceItem, subStairsLanding, True) * 1000 * 1000
                        End If
                    End If
                Next
            End If
            ' Reports everything gathered in colError from both loops for this element under
            ' calcItem. This runs only on the non-empty path.
            AddErrorInfo(curEle, colError, calcItem)
            result = moduleInfo
        End If
        ' Returns the accumulator. DtArea and col3DCheckId have already been written through their
        ' ByRef parameters.
        Return result
    End Function

End Class
