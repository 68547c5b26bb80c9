' Measures how much of one face of a wall-like element is covered by neighbouring elements of
' sixteen categories, and accumulates a side-area figure for one category, tagged with priority 4.
' GetWQMSubArea clips the host solid against each category's intersecting elements and flattens a
' planar face into 2D outlines. It tags each category's clipped solids with a priority from 1 to
' 16 and lets GetModuleOverObj split the face among them. Each resulting piece's area is added to
' the matching field of a decSubAreaInfo. GetInterAndDiffSolidMCD does the clipping for the
' priority-4 category, split into whole, intersecting and remaining solids.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports CADLib
Imports RevitLib
Imports BaseLib
Imports Graph2DLib
Imports ComponentProper
Imports CPTCalc.BaoWen
Imports CommonLib
Imports ProjectTable
Imports CptLib
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports UIFramework
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Returns an empty decSubAreaInfo for a null or non-planar face, or when no local axes can be
    ''' built. McdSideArea is only ever added to and is never reset here, so one running total can
    ''' span several faces. Ids of every piece that received area are added to col3DCheckId.
    ''' </summary>
    Private Function GetWQMSubArea(ByVal elem As Element, ByVal curSolid As Solid, ByVal curFace As Face, lineGraphy As GraphicsBlock, isDedGirderEnd As Boolean, isDedGirder As Boolean, decInterElem As decInterElem, col3DCheckId As Collection, countItem As String, ByRef McdSideArea As Double, ByRef wallply As Double) As decSubAreaInfo
        Dim decSubAreaInfo As New decSubAreaInfo
        ' All area fields keep their defaults when there is no face to measure.
        If curFace Is Nothing Then
            Return decSubAreaInfo
        End If
        Dim decSolid As Solid = curSolid
        '获取相交和不相交的实体。
        Dim colDiffSolid As Collection = New Collection
        Dim colSolid As List(Of SolidInfo) = New List(Of SolidInfo)
        Dim colDiffSolid1 As List(Of SolidInfo) = New List(Of SolidInfo)
        ' Each call fills one pair of lists for one category from its element collection in
        ' decInterElem. The lists are later handed to GetAreaGraphyParam with that category's
        ' priority number.
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterPole, colSolid, colDiffSolid1, colDiffSolid)
        Dim colSolid1 As New List(Of SolidInfo)
        Dim ColDiffSolid2 As New List(Of SolidInfo)
        ' The priority-2 clipping also takes lineGraphy and the two girder flags. Only its
        ' remainder list, ColDiffSolid2, is used later.
        GetInterAndDiffSolidL(decSolid, decInterElem.ColInterGirder, lineGraphy, isDedGirderEnd, isDedGirder, colSolid1, ColDiffSolid2, colDiffSolid)
        Dim SolidBoard As List(Of SolidInfo), colBoardSolid As List(Of SolidInfo)
        SolidBoard = New List(Of SolidInfo)
        colBoardSolid = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterBoard, SolidBoard, colBoardSolid, colDiffSolid)

        Dim ColInterMcdSolid As List(Of SolidInfo), ColDiffMcdSolid1 As List(Of SolidInfo), ColDiffMcdSolid2 As List(Of SolidInfo)
        ColInterMcdSolid = New List(Of SolidInfo)
        ColDiffMcdSolid1 = New List(Of SolidInfo)
        ColDiffMcdSolid2 = New List(Of SolidInfo)
        ' ColDiffMcdSolid2 receives each priority-4 element solid whole, ColInterMcdSolid the
        ' parts overlapping decSolid, and ColDiffMcdSolid1 the leftovers, matching the parameter
        ' order of GetInterAndDiffSolidMCD.
        GetInterAndDiffSolidMCD(decSolid, decInterElem.ColInterMcd, ColDiffMcdSolid2, ColInterMcdSolid, _
                                       ColDiffMcdSolid1, colDiffSolid)
        Dim ColSolidQQ As List(Of SolidInfo), ColDiffSolidQQ As List(Of SolidInfo)
        ColSolidQQ = New List(Of SolidInfo)
        ColDiffSolidQQ = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterQQ, ColSolidQQ, ColDiffSolidQQ, colDiffSolid)
        Dim ColInterTJXSolid As List(Of SolidInfo), ColDiffTJXSolid As List(Of SolidInfo)
        ColInterTJXSolid = New List(Of SolidInfo)
        ColDiffTJXSolid = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterTJX, ColInterTJXSolid, ColDiffTJXSolid, colDiffSolid)
        Dim ColInterStairSolid As List(Of SolidInfo), ColDiffStairSolid As List(Of SolidInfo)
        ColInterStairSolid = New List(Of SolidInfo)
        ColDiffStairSolid = New List(Of SolidInfo)
        GetInterAndDiffSolidStair(decSolid, decInterElem.ColInterStair, ColInterStairSolid, ColDiffStairSolid, colDiffSolid)
        Dim ColInterStepSolid As List(Of SolidInfo), ColDiffStepSolid As List(Of SolidInfo)
        ColInterStepSolid = New List(Of SolidInfo)
        ColDiffStepSolid = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterStep, ColInterStepSolid, ColDiffStepSolid, colDiffSolid)
        Dim col_InterSolid_TYTG As List(Of SolidInfo), col_DiffSolid_TYTG As List(Of SolidInfo)
        col_InterSolid_TYTG = New List(Of SolidInfo)
        col_DiffSolid_TYTG = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterTYTG, col_InterSolid_TYTG, col_DiffSolid_TYTG, colDiffSolid)
        Dim col_InterSolid_YX As List(Of SolidInfo), col_DiffSolid_YX As List(Of SolidInfo)
        col_InterSolid_YX = New List(Of SolidInfo)
        col_DiffSolid_YX = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterYX, col_InterSolid_YX, col_DiffSolid_YX, colDiffSolid)
        Dim col_InterSolid_KTB As List(Of SolidInfo), col_DiffSolid_KTB As List(Of SolidInfo)
        col_InterSolid_KTB = New List(Of SolidInfo)
        col_DiffSolid_KTB = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterKTB, col_InterSolid_KTB, col_DiffSolid_KTB, colDiffSolid)
        Dim col_InterSolid_gl As List(Of SolidInfo), col_DiffSolid_gl As List(Of SolidInfo)
        col_InterSolid_gl = New List(Of SolidInfo)
        col_DiffSolid_gl = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterGL, col_InterSolid_gl, col_DiffSolid_gl, colDiffSolid)

        Dim col_InterSolid_CT As List(Of SolidInfo), col_DiffSolid_CT As List(Of SolidInfo)
        col_InterSolid_CT = New List(Of SolidInfo)
        col_DiffSolid_CT = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterCT, col_InterSolid_CT, col_DiffSolid_CT, colDiffSolid)
        Dim col_InterSolid_YP As List(Of SolidInfo), col_DiffSolid_YP As List(Of SolidInfo)
        col_InterSolid_YP = New List(Of SolidInfo)
        col_DiffSolid_YP = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterYP, col_InterSolid_YP, col_DiffSolid_YP, colDiffSolid)

        Dim col_InterSolid_Rampway As List(Of SolidInfo), col_DiffSolid_Rampway As List(Of SolidInfo)
        col_InterSolid_Rampway = New List(Of SolidInfo)
        col_DiffSolid_Rampway = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterRampway, col_InterSolid_Rampway, col_DiffSolid_Rampway, colDiffSolid)
        Dim col_InterSolid_YD As List(Of SolidInfo), col_DiffSolid_YD As List(Of SolidInfo)
        col_InterSolid_YD = New List(Of SolidInfo)
        col_DiffSolid_YD = New List(Of SolidInfo)
        GetInterAndDiffSolid(decSolid, decInterElem.ColInterYD, col_InterSolid_YD, col_DiffSolid_YD, colDiffSolid)

        Dim axisX As Line = Nothing
        Dim axisY As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        ' xRef and yRef stay 0 and are copied into axisInf unchanged.
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        ' The decrypted string is passed to GetRelativeCoordinate and also stored in
        ' axisInf.xyzRef.
        Dim xyzRef As String = BTCptLib.DecEncrypt.Decrypt(6834)
        Dim axisInf As New MTJClass.AxisInformation
        If TypeOf curFace Is PlanarFace Then
            Dim isZFace As Boolean = False
            ' The normal is sampled at UV (0.5, 0.5). A Z component within PRECISION of +1 or -1
            ' marks a horizontal face, which is flattened without the local axes.
            If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse _
               Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                isZFace = True
            End If
            ' A False result leaves no axes to project onto, so an empty result is returned before
            ' any area is counted.
            If CalcGeometry3D.GetRelativeCoordinate(curFace, axisX, axisY, originPt, vectorX, vectorY, xyzRef) = False Then
                Return decSubAreaInfo
            End If
            axisInf.axisX = axisX
            axisInf.axisY = axisY
            axisInf.originPt = originPt
            axisInf.vectorX = vectorX
            axisInf.vectorY = vectorY
            axisInf.yRef = yRef
            axisInf.xRef = xRef
            axisInf.xyzRef = xyzRef
            Dim listGraphy As GraphicsWithHole() = Nothing
            '如果是最上面，则判断是否是向上的面
            If isZFace Then
                CalcTransform.TransformFaceToAreaGraphy(curFace, listGraphy)
            Else
                CalcTransform.TransformFaceToAreaGraphy(curFace, axisInf, listGraphy)
            End If
            ' Returning here when flattening produced nothing means none of the clipped solids are
            ' used.
            If listGraphy Is Nothing Then
                Return decSubAreaInfo
            End If
            ' Each flattened outline, with its holes, is measured on its own. Areas and side
            ' lengths from all outlines add into the same totals.
            For Each curGraphy As GraphicsWithHole In listGraphy
                Dim col_InterParamInfo As List(Of BasicOverObjClass1) = Nothing
                ' Gathers the 2D footprints of the whole priority-4 solids on this outline. These
                ' footprints, not the clipped ones, drive the side-area additions in this loop and
                ' in Case 4 below.
                GetAreaGraphyParam1(curGraphy, curFace, isZFace, ColDiffMcdSolid2, axisInf, 4, col_InterParamInfo)
                For Each item1 As BasicOverObjClass1 In col_InterParamInfo
                    '模板
                    If OverlayClass.IsOverGraphy1(item1.obj.areaObj, curGraphy.areaObj) = False Then
                        Dim ColOverObjGraphy As GraphicsBlock() = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curGraphy.areaObj, item1.obj.areaObj, ColOverObjGraphy)
                        If ColOverObjGraphy Is Nothing Then
                            Continue For
                        End If
                        For Each cpg1 As GraphicsBlock In ColOverObjGraphy
                            Dim thickness1 As Double = 0
                            ' The value comes from the element type's parameter named by the
                            ' decrypted string. It defaults to 0 when it is missing or not
                            ' numeric, so the full wallply is then used.
                            Dim strthickness1 As String = GetProperValue(m_doc.GetElement(m_doc.GetElement(New ElementId(item1.id)).GetTypeId), m_doc, BTCptLib.DecEncrypt.Decrypt(6736))
                            If strthickness1 IsNot Nothing AndAlso IsNumeric(strthickness1) = True Then
                                thickness1 = CDbl(strthickness1)
                            End If
                            ' Each overlap length adds half of (wallply minus the parameter value)
                            ' times that length. For example, length 3000, wallply 200 and value
                            ' 100 give 3000 * 100 / 2 = 150000.
                            McdSideArea = McdSideArea + cpg1.CalcLen * (wallply - thickness1) / 2

                        Next
                    End If
                    ' The same length-to-area rule is applied to overlaps between each hole
                    ' outline and the footprint.
                    If curGraphy.holeObjs IsNot Nothing Then
                        For Each curHole1 As GraphicsBlock In curGraphy.holeObjs
                            Dim ColOverObjGraphy As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curHole1, item1.obj.areaObj, ColOverObjGraphy)
                            If ColOverObjGraphy Is Nothing Then
                                Continue For
                            End If
                            For Each cpg1 As GraphicsBlock In ColOverObjGraphy
                                Dim thickness1 As Double = 0
                                Dim strthickness1 As String = GetProperValue(m_doc.GetElement(m_doc.GetElement(New ElementId(item1.id)).GetTypeId), m_doc, BTCptLib.DecEncrypt.Decrypt(6736))
                                If strthickness1 IsNot Nothing AndAlso IsNumeric(strthickness1) = True Then
                                    thickness1 = CDbl(strthickness1)
                                End If
                                McdSideArea = McdSideArea + cpg1.CalcLen * (wallply - thickness1) / 2
                            Next
                        Next
                    End If
                Next
                Dim col_InterParamInfo1 As List(Of BasicOverObjClass1) = Nothing
                ' Every category adds its entries into the same col_InterParamInfo1 list, tagged
                ' with its priority number. The Select Case below relies on these numbers, so a
                ' number and its field must be changed together.
                GetAreaGraphyParam(curGraphy, curFace, isZFace, colDiffSolid1, colSolid, axisInf, 1, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, ColDiffSolid2, axisInf, 2, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, colBoardSolid, axisInf, 3, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, ColDiffMcdSolid1, ColInterMcdSolid, axisInf, 4, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, ColDiffSolidQQ, ColSolidQQ, axisInf, 5, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, ColDiffTJXSolid, ColInterTJXSolid, axisInf, 6, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, ColDiffStairSolid, ColInterStairSolid, axisInf, 7, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, ColDiffStepSolid, ColInterStepSolid, axisInf, 8, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, col_DiffSolid_TYTG, col_InterSolid_TYTG, axisInf, 9, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, col_DiffSolid_YX, col_InterSolid_YX, axisInf, 10, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, col_DiffSolid_KTB, col_InterSolid_KTB, axisInf, 11, col_InterParamInfo1)
                ' Priorities 12 and 13, like 2 and 3, pass only the remainder list through the
                ' single-list form of GetAreaGraphyParam.
                GetAreaGraphyParam(curGraphy, curFace, isZFace, col_DiffSolid_gl, axisInf, 12, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, col_DiffSolid_CT, axisInf, 13, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, col_DiffSolid_YP, col_InterSolid_YP, axisInf, 14, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, col_DiffSolid_Rampway, col_InterSolid_Rampway, axisInf, 15, col_InterParamInfo1)
                GetAreaGraphyParam(curGraphy, curFace, isZFace, col_DiffSolid_YD, col_InterSolid_YD, axisInf, 16, col_InterParamInfo1)

                ' An outline that no category touches adds nothing.
                If col_InterParamInfo1 Is Nothing OrElse col_InterParamInfo1.Count = 0 Then
                    Continue For
                End If
                ' The outline itself enters the overlay as priority 0, a value the Select Case
                ' ignores.
                Dim ageObj1 As New BasicOverObjClass1
                ageObj1.priority = 0
                ageObj1.obj = curGraphy
                Dim listOverObjs As List(Of BasicOverObjClass) = Nothing
                ' listOverObjs holds the pieces of the outline assigned to categories. Each piece
                ' carries the priority and id of the element it was given to.
                GetModuleOverObj(ageObj1, col_InterParamInfo1, listOverObjs)
                If listOverObjs Is Nothing OrElse listOverObjs.Count = 0 Then
                    Continue For
                End If
                For Each overObj1 As BasicOverObjClass In listOverObjs
                    ' The raw area is divided by 1000 twice, so a piece of 2,500,000 adds 2.5 to
                    ' its field.
                    Dim curArea As Double = overObj1.obj.CalcArea / 1000 / 1000
                    Select Case overObj1.priority
                        Case 1
                            decSubAreaInfo.InterPoleArea += curArea
                        Case 2
                            decSubAreaInfo.InterGirderArea += curArea
                        Case 3
                            decSubAreaInfo.InterBoardArea += curArea
                        Case 4
                            decSubAreaInfo.InterMcdArea += curArea
                            ' Besides the area, Case 4 adds side area for edges of the piece that
                            ' lie on a priority-4 footprint boundary but do not run along the
                            ' outline's own edges.
                            If col_InterParamInfo IsNot Nothing Then
                                Dim colObjGraphy As Collection
                                colObjGraphy = BaseGraphy.TransAreaobjToLineObj(overObj1.obj)
                                Dim colOverObjGraphy As Collection
                                colOverObjGraphy = BaseGraphy.TransAreaobjToLineObj(curGraphy.areaObj)
                                For Each cpg As GraphicsBlock In colObjGraphy
                                    For Each item As BasicOverObjClass1 In col_InterParamInfo
                                        If OverlayClass.IsOnObjPath(item.obj.areaObj, cpg) Then
                                            ' When the edge is on the footprint but not on the
                                            ' piece's path, the remaining footprints are skipped
                                            ' for this edge.
                                            If OverlayClass.IsOnObjPath(overObj1.obj, cpg) = False Then
                                                Exit For
                                            End If
                                            Dim bb As Boolean = False
                                            ' bb becomes True when the edge shares more than
                                            ' PRECISION of length with any edge of the outline,
                                            ' meaning it lies on the face boundary and gets no
                                            ' side area.
                                            For Each curOverObjGraphy1 As GraphicsBlock In colOverObjGraphy
                                                Dim x1, y1, x2, y2 As PointDouble
                                                x1 = New PointDouble
                                                y1 = New PointDouble
                                                x2 = New PointDouble
                                                y2 = New PointDouble
                                                cpg.GetBegEndPoint(x1, y1)
                                                curOverObjGraphy1.GetBegEndPoint(x2, y2)
                                                If GraphicsMathLib.ComponentMath.GetOverLineLen(x1, y1, x2, y2) > PRECISION Then
                                                    bb = True
                                                End If
                                            Next
                                            ' Only interior edges reach here. The Exit For stops
                                            ' after the first matching footprint, so an edge is
                                            ' counted at most once per piece.
                                            If bb = False Then
                                                Dim thickness1 As Double = 0
                                                Dim strthickness1 As String = GetProperValue(m_doc.GetElement(m_doc.GetElement(New ElementId(item.id)).GetTypeId), m_doc, BTCptLib.DecEncrypt.Decrypt(6736))
                                                If strthickness1 IsNot Nothing AndAlso IsNumeric(strthickness1) = True Then
                                                    thickness1 = CDbl(strthickness1)
                                                End If
                                                McdSideArea = McdSideArea + cpg.CalcLen * (wallply - thickness1) / 2
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                            End If
                        Case 5
                            decSubAreaInfo.InterQQArea += curArea
                        Case 6
                            decSubAreaInfo.InterTJXArea += curArea
                        Case 7
                            decSubAreaInfo.InterStairArea += curArea
                        Case 8
                            decSubAreaInfo.InterStepArea += curArea
                        Case 9
                            decSubAreaInfo.InterTYTGArea += curArea
                        Case 10
                            decSubAreaInfo.InterYXArea += curArea
                        Case 11
                            decSubAreaInfo.InterKTBArea += curArea
                        Case 12
                            decSubAreaInfo.InterGLArea += curArea
                        Case 13
                            decSubAreaInfo.InterCTArea += curArea
                        Case 14
                            decSubAreaInfo.InterYPArea += curArea
                        Case 15
                            decSubAreaInfo.InterRampwayArea += curArea
                        Case 16
                            decSubAreaInfo.InterYDArea += curArea
                    End Select
                    ' A keyed Collection throws on a duplicate key, so the id string is checked
                    ' first. This keeps one entry per element across pieces, outlines and calls.
                    If col3DCheckId.Contains(overObj1.id.ToString) = False Then
                        col3DCheckId.Add(overObj1.id, overObj1.id.ToString)
                    End If
                Next
            Next


        End If
        ' Non-planar faces reach here directly with every area at its default.
        Return decSubAreaInfo
    End Function


    ''' <summary>
    ''' Sorts the solids of the given elements into three caller-owned lists that are appended to,
    ''' never cleared. Elements whose boolean operation throws are logged into colErrorCpt and set
    ''' isError to True, which is never reset to False.
    ''' </summary>
    Public Sub GetInterAndDiffSolidMCD(curSolid As Solid, _
                                       colInterElem As Collection, _
                                       ByRef colSolid As List(Of SolidInfo), _
                                       ByRef colInterSolid As List(Of SolidInfo), _
                                        ByRef colDiffSolid As List(Of SolidInfo), _
                                       ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        ' With no elements, all lists and isError keep their incoming state.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Exit Sub
        End If
        Dim decSolid As Solid = Nothing
        Dim decSolid1 As Solid = Nothing
        For Each elem As Element In colInterElem
            Dim curElem As Element = elem
            Dim elevation As XYZ = Nothing
            ' Elements without a solid from GetMCDSolid are skipped and appear in none of the
            ' lists.
            decSolid = BaseGraphy.GetMCDSolid(curElem, elevation)
            If decSolid Is Nothing Then
                Continue For
            End If
            ' Every element with a solid is recorded here whole, whether or not it meets curSolid.
            colSolid.Add(New SolidInfo(elem.Id.IntegerValue, decSolid))
            decSolid1 = Nothing
            Try
                decSolid1 = Intersect.GetIntersectSolidNotTry(curSolid, decSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
                isError = True
            End Try
            ' A non-intersecting element goes whole into colDiffSolid and no difference is
            ' attempted.
            If decSolid1 Is Nothing Then
                '不相交的
                colDiffSolid.Add(New SolidInfo(elem.Id.IntegerValue, decSolid))
                Continue For
            Else
                colInterSolid.Add(New SolidInfo(elem.Id.IntegerValue, decSolid1))
            End If
            Try
                ' The part of the element outside the intersection is added to colDiffSolid when
                ' one exists. An element fully inside curSolid then appears only in colInterSolid.
                Dim decSolid2 As Solid = Intersect.GetDifferenceSolidNotTry(decSolid, decSolid1)
                If decSolid2 IsNot Nothing Then
                    colDiffSolid.Add(New SolidInfo(elem.Id.IntegerValue, decSolid2))
                End If
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
                isError = True
            End Try
        Next
    End Sub

End Class
