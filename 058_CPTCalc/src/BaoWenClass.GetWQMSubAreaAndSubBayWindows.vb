' Measures how much of an element face is covered by intersecting building parts, split by
' category, and builds a formula for bay-window areas. GetWQMSubArea cuts one solid against
' seventeen element collections and flattens the face into 2D outlines. Overlay routines then
' split each outline by priority, so each piece's area lands in one category total of a
' decSubAreaInfo. SubBayWindows picks a per-family routine by family name and joins the returned
' areas into a "JC=" string. GetSubBayWindowsArea1 sums perimeter-times-height strips over up to
' three vertical bands around the window. Revit lengths are converted from feet to millimetres
' with 304.8, and areas from square millimetres to square metres by dividing by 1000 twice.
Imports System.Data.SQLite
Imports Autodesk.Revit.DB
Imports CADLib
Imports CptLib
Imports RevitLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns per-category covered area in square metres. Ids of elements whose overlap produced a
    ''' piece are added to col3DCheckId, so a caller sharing that collection across faces sees each
    ''' id once.
    ''' </summary>
    Private Function GetWQMSubArea(ByVal elem As Element,
                                    ByVal curSolid As Solid,
                                    ByVal curFace As Face,
                                   ByVal decInterElem As decInterElem,
                                   ByVal col3DCheckId As Collection,
                                   ByVal countItem As String) As decSubAreaInfo
        ' The result starts fresh; every early return below hands it back with no areas added.
        Dim res As New decSubAreaInfo
        If (curFace Is Nothing) Then
            Return res
        End If
        ' One solid is cut against all seventeen categories. colDiffSolid is shared by every call,
        ' so it gathers output across categories, while each category keeps its own Inter and Diff
        ' lists.
        Dim mainSolid As Solid = curSolid
        Dim colDiffSolid As New Collection
        Dim listInterPoleSolid As New List(Of SolidInfo)
        Dim listPoleDiffSolid As New List(Of SolidInfo)
        ' Each call fills that category's Inter and Diff lists. They stay separate per category so
        ' the priority calls below can tag overlaps by their source.
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterPole, listInterPoleSolid, listPoleDiffSolid, colDiffSolid, False) '柱
        Dim listInterTWallSolid As New List(Of SolidInfo)
        Dim listTWallDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterTWall, listInterTWallSolid, listTWallDiffSolid, colDiffSolid, False) '剪力墙
        Dim listInterGirderSolid As New List(Of SolidInfo)
        Dim listGirderDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterGirder, listInterGirderSolid, listGirderDiffSolid, colDiffSolid, False) '梁
        Dim listInterLBanSolid As New List(Of SolidInfo)
        Dim listLBanDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterBoard, listInterLBanSolid, listLBanDiffSolid, colDiffSolid, False) '楼板
        Dim listInterMcdSolid As New List(Of SolidInfo)
        Dim listMcdDiffSolid As New List(Of SolidInfo)
        ' Door/window openings and stairs (the MCD and Stair variants) use dedicated routines; the
        ' other fifteen categories share GetInterAndDiffSolid with the same final False flag.
        GetInterAndDiffSolidMCD(mainSolid, decInterElem.ColInterMcd, listInterMcdSolid, listMcdDiffSolid, colDiffSolid, False) '门窗洞
        Dim listInterQQSolid As New List(Of SolidInfo)
        Dim listQQDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterQQ, listInterQQSolid, listQQDiffSolid, colDiffSolid, False) '墙裙
        Dim listInterTJXSolid As New List(Of SolidInfo)
        Dim listTJXDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterTJX, listInterTJXSolid, listTJXDiffSolid, colDiffSolid, False) '天井线
        Dim listInterStairSolid As New List(Of SolidInfo)
        Dim listStairDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolidStair(mainSolid, decInterElem.ColInterStair, listInterStairSolid, listStairDiffSolid, colDiffSolid, False) '楼梯
        Dim listInterStepSolid As New List(Of SolidInfo)
        Dim listStepDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterStep, listInterStepSolid, listStepDiffSolid, colDiffSolid, False) '台阶
        Dim listInterTYTGSolid As New List(Of SolidInfo)
        Dim listTYTGDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterTYTG, listInterTYTGSolid, listTYTGDiffSolid, colDiffSolid, False) '天圆地方
        Dim listInterYXSolid As New List(Of SolidInfo)
        Dim listYXDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterYX, listInterYXSolid, listYXDiffSolid, colDiffSolid, False) '烟囱
        Dim listInterKTBSolid As New List(Of SolidInfo)
        Dim listKTBDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterKTB, listInterKTBSolid, listKTBDiffSolid, colDiffSolid, False) '空调板
        Dim listInterGLSolid As New List(Of SolidInfo)
        Dim listGLDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterGL, listInterGLSolid, listGLDiffSolid, colDiffSolid, False) '隔栏
        Dim listInterCTSolid As New List(Of SolidInfo)
        Dim listCTDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterCT, listInterCTSolid, listCTDiffSolid, colDiffSolid, False) '架空层
        Dim listInterYPSolid As New List(Of SolidInfo)
        Dim listYPDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterYP, listInterYPSolid, listYPDiffSolid, colDiffSolid, False) '雨棚
        Dim listInterRampwaySolid As New List(Of SolidInfo)
        Dim listRampwayDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterRampway, listInterRampwaySolid, listRampwayDiffSolid, colDiffSolid, False) '坡道
        Dim listInterQWallSolid As New List(Of SolidInfo)
        Dim listQWallDiffSolid As New List(Of SolidInfo)
        GetInterAndDiffSolid(mainSolid, decInterElem.ColInterQWall, listInterQWallSolid, listQWallDiffSolid, colDiffSolid, False) '幕墙
        ' These locals receive the out values of GetRelativeCoordinate; xDis and yDis stay 0 and
        ' go straight into axisInfo as its references.
        Dim outerPlanar As Line = Nothing
        Dim outerWall As Line = Nothing
        Dim dirVec As XYZ = Nothing
        Dim tmpPt As XYZ = Nothing
        Dim rayVec As XYZ = Nothing
        Dim xDis = 0.0
        Dim yDis = 0.0
        Dim doorwindowdis = ""
        Dim axisInfo As New MTJClass.AxisInformation
        ' Only planar faces are measured; any other face type falls through to the return with no
        ' areas added.
        If TypeOf curFace Is PlanarFace Then
            Dim is3DFace As Boolean = False
            ' A planar face has one normal everywhere, so a single sample at UV (0.5, 0.5)
            ' suffices. A Z component within PRECISION of +1 or -1 marks a horizontal face.
            If (Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION) OrElse
                (Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - (-1)) < PRECISION) Then
                is3DFace = True
            End If
            ' Builds the face's local frame; if that fails, the face is skipped with an empty
            ' result.
            If Not CalcGeometry3D.GetRelativeCoordinate(curFace, outerPlanar, outerWall,
                                         dirVec, tmpPt, rayVec, doorwindowdis) Then
                Return res
            End If

            ' The seven out values are copied into axisInfo in the order they were returned, and
            ' this object is what the non-horizontal transform uses.
            axisInfo.axisX = outerPlanar
            axisInfo.axisY = outerWall
            axisInfo.originPt = dirVec
            axisInfo.vectorX = tmpPt
            axisInfo.vectorY = rayVec
            axisInfo.yRef = yDis
            axisInfo.xRef = xDis
            axisInfo.xyzRef = doorwindowdis

            Dim tmpfaceHole As GraphicsWithHole() = Nothing
            ' Horizontal faces go through the overload that takes no frame; all other planar faces
            ' are flattened through axisInfo.
            If is3DFace Then
                CalcTransform.TransformFaceToAreaGraphy(curFace, tmpfaceHole)
            Else
                CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, tmpfaceHole)
            End If


            ' No outlines means nothing to measure.
            If tmpfaceHole Is Nothing Then
                Return res
            End If
            ' Each outline, holes included, is processed on its own, and its pieces add to the
            ' same running totals.
            For Each curGraphyHole As GraphicsWithHole In tmpfaceHole

                ' Reset per outline so overlaps from one outline never carry into the next.
                Dim listOverObj As List(Of BasicOverObjClass1) = Nothing

                ' The seventeen calls share listOverObj and tag what they add with a fixed
                ' priority from 1 to 17, in the same order as the cuts above. TWall, Girder, LBan,
                ' GL, CT and QWall pass only their Diff list; the rest also pass their Inter list.
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listPoleDiffSolid,
                                   listInterPoleSolid, axisInfo, 1, listOverObj) '获取优先级
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listTWallDiffSolid,
                                   axisInfo, 2, listOverObj) '获取优先级
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listGirderDiffSolid,
                                   axisInfo, 3, listOverObj) '梁
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listLBanDiffSolid,
                                   axisInfo, 4, listOverObj) '楼板
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listMcdDiffSolid,
                                   listInterMcdSolid, axisInfo, 5, listOverObj) '门窗洞
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listQQDiffSolid,
                                   listInterQQSolid, axisInfo, 6, listOverObj) '墙裙
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listTJXDiffSolid,
                                   listInterTJXSolid, axisInfo, 7, listOverObj) '天井线
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listStairDiffSolid,
                                   listInterStairSolid, axisInfo, 8, listOverObj) '楼梯
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listStepDiffSolid,
                                   listInterStepSolid, axisInfo, 9, listOverObj) '台阶
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listTYTGDiffSolid,
                                   listInterTYTGSolid, axisInfo, 10, listOverObj) '天圆地方
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listYXDiffSolid,
                                   listInterYXSolid, axisInfo, 11, listOverObj) '烟囱
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listKTBDiffSolid,
                                   listInterKTBSolid, axisInfo, 12, listOverObj) '空调板
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listGLDiffSolid,
                                   axisInfo, 13, listOverObj) '隔栏
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listCTDiffSolid,
                                   axisInfo, 14, listOverObj) '架空层
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listYPDiffSolid,
                                   listInterYPSolid, axisInfo, 15, listOverObj) '雨棚
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listRampwayDiffSolid,
                                   listInterRampwaySolid, axisInfo, 16, listOverObj) '坡道
                GetAreaGraphyParam(curGraphyHole, curFace, is3DFace, listQWallDiffSolid,
                                   axisInfo, 17, listOverObj) '幕墙
                ' With no overlaps at all, the outline contributes nothing.
                If listOverObj Is Nothing OrElse listOverObj.Count = 0 Then
                    Continue For
                End If
                ' The outline itself enters the overlay at priority 0. Any returned piece left at
                ' priority 0 matches no Case below and adds no area.
                Dim polyClass As New BasicOverObjClass1
                polyClass.priority = 0
                polyClass.obj = curGraphyHole
                Dim listPolyClass As List(Of BasicOverObjClass) = Nothing
                ' GetModuleOverObj resolves the outline against the tagged overlaps into
                ' listPolyClass, each piece carrying the priority that picks its category.
                GetModuleOverObj(polyClass, listOverObj, listPolyClass)

                If listPolyClass Is Nothing OrElse listPolyClass.Count = 0 Then
                    Continue For
                End If
                For Each pol As BasicOverObjClass In listPolyClass
                    ' Dividing by 1000 twice converts square millimetres to square metres: a piece
                    ' of 1,200,000 adds 1.2.
                    Dim area As Double = (pol.obj.CalcArea) / 1000 / 1000
                    ' The Case numbers must match the priorities passed to GetAreaGraphyParam
                    ' above; renumbering one side without the other moves area into the wrong
                    ' field.
                    Select Case pol.priority
                        Case 1
                            res.InterPoleArea += area
                        Case 2
                            res.InterTWallArea += area
                        Case 3
                            res.InterGirderArea += area
                        Case 4
                            res.InterBoardArea += area
                        Case 5
                            res.InterMcdArea += area
                        Case 6
                            res.InterQQArea += area
                        Case 7
                            res.InterTJXArea += area
                        Case 8
                            res.InterStairArea += area
                        Case 9
                            res.InterStepArea += area
                        Case 10
                            res.InterTYTGArea += area
                        Case 11
                            res.InterYXArea += area
                        Case 12
                            res.InterKTBArea += area
                        Case 13
                            res.InterGLArea += area
                        Case 14
                            res.InterCTArea += area
                        Case 15
                            res.InterYPArea += area
                        Case 16
                            res.InterRampwayArea += area
                        Case 17
                            res.InterQWallArea += area
                    End Select
                    ' Collection.Add throws when the key already exists, so the Contains check
                    ' keeps ids repeated across pieces or faces from failing.
                    If Not col3DCheckId.Contains(pol.id.ToString) Then
                        col3DCheckId.Add(pol.id, pol.id.ToString)
                    End If
                Next
            Next
        End If

        Return res
    End Function
    ''' <summary>
    ''' 凸窗扣减计算
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="area">表面积</param>
    ''' <param name="formula"></param>
    ''' <remarks></remarks>
    Private Sub SubBayWindows(ByVal elem As Element,
                              ByVal colCorssBayWindows As Collection, ByRef area As Double, ByRef formula As String)

        ' A null or empty collection returns at once and leaves formula as it was passed in.
        If colCorssBayWindows Is Nothing OrElse colCorssBayWindows.Count = 0 Then
            Exit Sub
        End If
        Dim tmpString As String = ""
        ' The loop casts every item to FamilyInstance. A family name that matches no branch still
        ' adds a term, built from the initial 0, rather than being skipped.
        For Each bayWindow As FamilyInstance In colCorssBayWindows
            Dim tmparea = 0.0
            ' Some families share a routine: 凸窗01 and 凸窗C2 use GetSubBayWindowsArea1, while 凸窗7-9,
            ' 凸窗C3 and 凸窗05 all use GetSubBayWindowsArea5.
            If (CType(bayWindow.Symbol, ElementType).FamilyName = "凸窗01") OrElse
                    (CType(bayWindow.Symbol, ElementType).FamilyName = "凸窗C2") Then
                tmparea = GetSubBayWindowsArea1(elem, bayWindow) '凸窗1参数
            ElseIf (CType(bayWindow.Symbol, ElementType).FamilyName = "凸窗02") Then
                tmparea = GetSubBayWindowsArea2(elem, bayWindow) '凸窗2参数
            ElseIf (CType(bayWindow.Symbol, ElementType).FamilyName = "凸窗03") Then
                tmparea = GetSubBayWindowsArea3(elem, bayWindow) '凸窗3参数
            ElseIf (CType(bayWindow.Symbol, ElementType).FamilyName = "凸窗06") Then
                tmparea = GetSubBayWindowsArea6(elem, bayWindow) '凸窗6参数
            ElseIf (CType(bayWindow.Symbol, ElementType).FamilyName = "凸窗7-9") OrElse
                (CType(bayWindow.Symbol, ElementType).FamilyName = "凸窗C3") OrElse
                 (CType(bayWindow.Symbol, ElementType).FamilyName = "凸窗05") Then
                tmparea = GetSubBayWindowsArea5(elem, bayWindow) '凸窗7-9参数 C3
            ElseIf (CType(bayWindow.Symbol, ElementType).FamilyName = "凸窗04") Then
                tmparea = GetSubBayWindowsArea4(elem, bayWindow) '凸窗04参数
            End If
            ' Each area is divided by 1000 twice before CTDbl; two windows of 1,500,000 and
            ' 2,000,000 give the terms for 1.5 and 2, each followed by "+".
            tmpString = tmpString & CTDbl(tmparea / 1000 / 1000) & "+"
        Next
        ' Drops the trailing "+" left by the loop, so "1.5+2+" becomes "1.5+2".
        If tmpString IsNot Nothing AndAlso tmpString.Length > 0 Then
            tmpString = tmpString.Substring(0, tmpString.Length - 1)
        End If
        ' formula is overwritten, not appended to, and always ends with "| ".
        formula = "JC=" & tmpString & "| "
    End Sub
    ''' <summary>
    ''' 获取遮盖部分
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="bayWindow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSubBayWindowsArea1(ByVal elem As Element,
                                         ByVal bayWindow As FamilyInstance) As Double
        ' Sums the side areas of up to three horizontal bands where the bay window's shapes
        ' overlap Me.CurGraphy: the window body, an optional band above it, and a band below it.
        ' Each band counts only when IsCross accepts it against the host wall's height range.
        Dim res As Double = 0
        ' Absolute bottom and top heights of the wall elem, as whole numbers, used to clip every
        ' band.
        Dim curHostDownHeight As Integer = 0, curHostTopHeight As Integer = 0
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, curHostDownHeight, curHostTopHeight)

        ' The window is treated as point-based; the point's Z is the reference height for all
        ' three bands.
        Dim locationPoint As LocationPoint = bayWindow.Location '获取位置
        Dim l0 As Double = 0
        Dim l1 As Double = 0
        Dim l2 As Double = 0
        Dim l3 As Double = 0
        Dim l4 As Double = 0
        Dim l5 As Double = 0
        Dim l7 As Double = 0
        Dim l8 As Double = 0
        Dim hasLb As Boolean = False
        Dim hasC4 As Boolean = False
        Dim hasBetaCut As Boolean = False
        ' All dimensions come from the window's type, not the instance; a missing parameter leaves
        ' its length at 0.
        Dim L0Param As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L0")
        Dim L1Param As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L1")
        Dim L2Param As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L2")
        Dim L3Param As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L3")
        Dim L4Param As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L4")
        Dim L5Param As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L5")
        Dim L8Param As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L8")
        Dim L9Param As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L9")
        Dim param8 = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "是否遮盖外窗上楼板")
        Dim param4 = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "是否遮盖窗台")
        Dim param6 = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "是否遮盖窗过梁")
        ' Values are in feet: times 304.8 gives millimetres, and CInt rounds to a whole
        ' millimetre, so 1.5 ft becomes 457.2 and then 457.
        If L0Param IsNot Nothing Then
            l0 = CInt(L0Param.AsDouble() * 304.8)
        End If
        If L1Param IsNot Nothing Then
            l1 = CInt(L1Param.AsDouble() * 304.8)
        End If
        If L2Param IsNot Nothing Then
            l2 = CInt(L2Param.AsDouble() * 304.8)
        End If
        If L3Param IsNot Nothing Then
            l3 = CInt(L3Param.AsDouble() * 304.8)
        End If
        If L4Param IsNot Nothing Then
            l4 = CInt(L4Param.AsDouble() * 304.8)
        End If
        Dim l6 = 0.0
        Dim l7h = 0.0
        ' L8 and L9 are read again as l7h and l6. If either is 0 both are cleared, so l7h only
        ' counts when both are set.
        Dim l7hParam = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L8")
        Dim l6Param = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "L9")
        If l7hParam IsNot Nothing Then
            l7h = CInt(l7hParam.AsDouble() * 304.8)
        End If
        If l6Param IsNot Nothing Then
            l6 = CInt(l6Param.AsDouble() * 304.8)
        End If
        If l6 = 0 OrElse l7h = 0 Then
            l6 = 0
            l7h = 0
        End If

        ' Example: L1 of 1800 and L8 of 300 with L9 nonzero give l7 = 2100; with L9 at 0, l7 =
        ' 1800.
        l7 = l7h + l1 '将L6+也是l7，为了完全和旧版的一样
        ' The sill-cover flag is an integer parameter, nonzero meaning True; only then is L5 read,
        ' otherwise l5 stays 0.
        If param4 IsNot Nothing Then
            hasLb = CBool(param4.AsInteger)
            If hasLb AndAlso L5Param IsNot Nothing Then
                l5 = CInt(L5Param.AsDouble() * 304.8)
            End If
        End If
        ' The lintel-cover flag gates l8 in the same way, from L8, the parameter also read as l7h.
        If param6 IsNot Nothing Then
            hasC4 = CBool(param6.AsInteger)
            If hasC4 AndAlso L8Param IsNot Nothing Then
                l8 = CInt(L8Param.AsDouble() * 304.8)
            End If
        End If
        ' This flag alone decides whether the band above the window is measured.
        If param8 IsNot Nothing Then
            hasBetaCut = CBool(param8.AsInteger)
        End If
        ' Width stays 0 when the host is missing or not a Wall.
        Dim hostWallWidth = 0.0 '墙宽度
        Dim hostWall = bayWindow.Host
        If hostWall IsNot Nothing AndAlso TypeOf hostWall Is Wall Then
            Dim tmpWall = CType(hostWall, Wall)
            hostWallWidth = tmpWall.Width * 304.8
        End If
        Dim tmpC = 0.0
        Dim tmpD = 0.0
        Dim tmpJ = 0.0
        Dim tmpK = 0.0
        ' J, K, C and D are kept as unrounded millimetres. They take the place of l5 and l8 in the
        ' upper and lower bands when the matching cover flag is off.
        Dim tmpJParam = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "J")
        If tmpJParam IsNot Nothing Then
            tmpJ = CDbl(tmpJParam.AsDouble * 304.8)
        End If
        Dim tmpKParam = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "K")
        If tmpKParam IsNot Nothing Then
            tmpK = CDbl(tmpKParam.AsDouble * 304.8)
        End If
        Dim tmpCParam = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "C")
        If tmpCParam IsNot Nothing Then
            tmpC = CDbl(tmpCParam.AsDouble * 304.8)
        End If
        Dim tmpDParam = RevitVersionClass.GetElemParameter(m_doc.GetElement(bayWindow.GetTypeId), "D")
        If tmpDParam IsNot Nothing Then
            tmpD = CDbl(tmpDParam.AsDouble * 304.8)
        End If
        '获取绝对高度
        Dim absoluteHeight = locationPoint.Point.Z * 304.8
        ' Example: a window at Z of 10 ft sits at 3048 mm; with l7 of 2100, the body band runs
        ' from 3048 to 5148.
        Dim WCutHeight = absoluteHeight + l7
        ' test1 builds a shape from the location point, L0, the wall width and l5/l8, which is
        ' then overlaid on Me.CurGraphy.
        Dim tmpSolid = test1(locationPoint, l0, hostWallWidth, l5, l8)
        Dim tmpBottomHeight = 0.0
        ' IsCross takes the wall's bottom and top, then the band's top and bottom. When it returns
        ' True, its last argument holds the height that multiplies each overlapped length.
        If IsCross(curHostDownHeight, curHostTopHeight, WCutHeight, absoluteHeight, tmpBottomHeight) Then
            Dim tmpSlabCutGraphy As GraphicsBlock() = Nothing
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, tmpSolid, tmpSlabCutGraphy)
            If tmpSlabCutGraphy IsNot Nothing Then
                ' Each overlapped block adds its length times that height: 2000 mm at 600 mm adds
                ' 1,200,000.
                For Each pl In tmpSlabCutGraphy
                    Dim tmpLen = pl.CalcLen()
                    res += tmpLen * tmpBottomHeight '天花部分，侧面积为周长*高
                Next
            End If
        End If
        ' The upper band starts where the body band ends and rises by L3.
        If hasBetaCut Then
            Dim betaBottomHeight = WCutHeight
            Dim betaTopHeight = WCutHeight + l3
            ' Without sill cover, the third size is C instead of l5; without lintel cover, the
            ' fourth is D instead of l8.
            Dim tmpSolid1 = test1(locationPoint, l0, hostWallWidth, IIf(Not hasLb, tmpC, l5), IIf(Not hasC4, tmpD, l8))
            Dim tmpBottomHeight1 = 0.0
            If IsCross(curHostDownHeight, curHostTopHeight, betaTopHeight, betaBottomHeight, tmpBottomHeight1) Then
                Dim tmpSlabCutGraphy As GraphicsBlock() = Nothing
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, tmpSolid1, tmpSlabCutGraphy)
                If tmpSlabCutGraphy IsNot Nothing Then
                    For Each pl In tmpSlabCutGraphy
                        Dim tmpLen = pl.CalcLen()
                        res += tmpLen * tmpBottomHeight1 '天花部分，侧面积为周长*高
                    Next
                End If
            End If
        End If
        'L6
        Dim tmpBottomHeight2 = 0.0
        ' The lower band hangs L4 below the location point. J and K take the place of l5 and l8
        ' when the cover flags are off.
        Dim tmpSolid2Bottom = absoluteHeight - l4
        Dim tmpSolid2Top = absoluteHeight
        Dim tmpSolid2 = test1(locationPoint, l0, hostWallWidth, IIf(Not hasLb, tmpJ, l5), IIf(Not hasC4, tmpK, l8))
        If IsCross(curHostDownHeight, curHostTopHeight, tmpSolid2Top, tmpSolid2Bottom, tmpBottomHeight2) Then
            Dim tmpSlab2CutGraphy As GraphicsBlock() = Nothing
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, tmpSolid2, tmpSlab2CutGraphy)
            If tmpSlab2CutGraphy IsNot Nothing Then
                For Each pl In tmpSlab2CutGraphy
                    Dim tmpLen = pl.CalcLen()
                    res += tmpLen * tmpBottomHeight2 '天花部分，侧面积为周长*高
                Next
            End If
        End If

        ' The total stays in square millimetres; SubBayWindows divides it into square metres.
        Return res
    End Function

End Class
