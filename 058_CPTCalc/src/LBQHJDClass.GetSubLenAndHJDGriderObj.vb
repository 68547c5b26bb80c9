' Measures how much of a linear element's plan graphic is covered by neighbouring poles, girders,
' walls and boards, and collects girder pieces and deduction faces for HJD regions. GetSubLen
' first checks whether each neighbour's absolute height band crosses the current element's
' bounding-box height range. It then clips the line graphic against that neighbour's area graphic,
' reorders the clipped pieces, and adds their lengths to one of four ByRef totals chosen by
' component class. GetHJDGriderObj walks element pairs, clips each girder's line graphic, and
' gathers the faces to deduct into one FaceArray. Both methods use the class's m_doc, m_app and
' CadObj.
Option Strict Off
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports BaseControlLib.PubClass
Imports CadLib
Imports System.Math
Imports RevitEWDrawConversionLib
Imports GraphicsMathLib
Imports ComponentLib
Imports CptLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy
    ''' <summary>
    ''' lineGraphy is the graphic being cut, and xs is a ratio compared with 1 to filter boards. The
    ''' four totals are only added to and never reset, so the caller must zero them. col3DCheckId
    ''' must be non-null whenever any piece survives ordering, because Contains is called on it.
    ''' </summary>
    Private Sub GetSubLen(curEle As Element, host As Element, lineGraphy As GraphicsBlock, xs As Double, colCrossPole As Collection, colCrossGirder As Collection, _
        colCrossWall As Collection, colCrossBoard As Collection, _
        ByRef poleSubLen As Double, ByRef girderSubLen As Double, ByRef wallSubLen As Double, ByRef boardSubLen As Double, ByRef col3DCheckId As Collection)
        ' The whole body runs only when at least one neighbour collection has items; otherwise
        ' every output is left untouched.
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0 _
            OrElse colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 _
            OrElse colCrossWall IsNot Nothing AndAlso colCrossWall.Count <> 0 _
            OrElse colCrossBoard IsNot Nothing AndAlso colCrossBoard.Count <> 0 Then
            '返回相邻单体的顺序
            Dim arrPole As New Collection
            ' Each class name is used as its own key. These collections are only handed to
            ' GetOrderObjParamWithoutRepeat and are not used by the summing loop below.
            arrPole.Add(c_strSinglePole, c_strSinglePole)
            arrPole.Add(c_strDoublePole, c_strDoublePole)

            Dim arrWall As New Collection
            arrWall.Add(c_strSingleWall, c_strSingleWall)
            arrWall.Add(c_strDoubleWall, c_strDoubleWall)
            Dim arrGirder As New Collection
            arrGirder.Add(c_strSingleGirder, c_strSingleGirder)
            arrGirder.Add(c_strDoubleGirder, c_strDoubleGirder)
            arrGirder.Add(c_strVerticalGirder, c_strVerticalGirder)
            arrGirder.Add(c_strXletterGirder, c_strXletterGirder)

            ' The box is taken in the element's owner view, and Z is converted from feet to
            ' millimetres by 304.8 (10 ft gives 3048 mm). All height comparisons below are
            ' therefore in millimetres.
            Dim eleBoundingBox As BoundingBoxXYZ = curEle.get_BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
            Dim curMax As Double
            Dim curMin As Double
            curMax = eleBoundingBox.Max.Z * 304.8
            curMin = eleBoundingBox.Min.Z * 304.8

            ' Despite its name, this collects pieces from all four neighbour kinds as flat groups
            ' of four: clipped piece, upper height, lower height and element id. The later loop
            ' depends on that stride of 4.
            Dim colOverPoleObj As New Collection
            Dim tqd, ksdj As Integer
            'pole
            If colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0 Then
                For Each pole As Element In colCrossPole
                    tqd = 0 : ksdj = 0
                    ' Heights come back in millimetres. The area graphic is built and clipped only
                    ' when this band crosses curMin..curMax.
                    Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, tqd, ksdj)
                    Dim HdCheck As Double = 0
                    If IsCross(tqd, ksdj, curMax, curMin, HdCheck) Then
                        Dim poleGraphy As GraphicsBlock = Nothing
                        Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, poleGraphy)
                        If poleGraphy IsNot Nothing Then
                            Dim overObjs() As GraphicsBlock = Nothing
                            ' GetOverObj1Graphy returns the parts of lineGraphy lying over the
                            ' pole's area. Each part is stored as its own group, repeating the
                            ' same heights and id.
                            Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, poleGraphy, overObjs)
                            If overObjs IsNot Nothing Then
                                For Each tempObj As GraphicsBlock In overObjs
                                    colOverPoleObj.Add(tempObj)
                                    colOverPoleObj.Add(tqd)
                                    colOverPoleObj.Add(ksdj)
                                    colOverPoleObj.Add(pole.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
                Next
            End If
            '大梁
            If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                For Each qfElem As Element In colCrossGirder
                    ' The host girder is skipped, so it contributes no cut length.
                    If qfElem.Id.IntegerValue = host.Id.IntegerValue Then Continue For
                    Dim tqd2, ksdj2 As Integer
                    tqd2 = 0 : ksdj2 = 0
                    ' This routine takes its height outputs in lower-then-upper order (ksdj2
                    ' before tqd2), unlike the pole lookup above.
                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, qfElem, ksdj2, tqd2)
                    Dim HdCheck As Double = 0
                    If IsCross(tqd2, ksdj2, curMax, curMin, HdCheck) Then
                        Dim girderGraphy As GraphicsBlock = ConstructGirderAreaObj(qfElem)
                        If girderGraphy IsNot Nothing Then
                            Dim overObjs() As GraphicsBlock = Nothing
                            Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, girderGraphy, overObjs)
                            If overObjs IsNot Nothing Then
                                For Each tempObj As GraphicsBlock In overObjs
                                    colOverPoleObj.Add(tempObj)
                                    colOverPoleObj.Add(tqd2)
                                    colOverPoleObj.Add(ksdj2)
                                    colOverPoleObj.Add(qfElem.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
                Next
            End If
            'wall
            If colCrossWall IsNot Nothing AndAlso colCrossWall.Count <> 0 Then
                For Each wallItem As Element In colCrossWall
                    Dim Hd3, Ksdj3 As Integer
                    Hd3 = 0 : Ksdj3 = 0
                    ' Wall heights are read through the wall's own Document rather than m_doc.
                    Call MemoryProperDataClass.GetWallAbsoluteUDHeight(wallItem.Document, wallItem, Hd3, Ksdj3)
                    Dim HdCheck As Double = 0
                    If IsCross(Hd3, Ksdj3, curMax, curMin, HdCheck) Then
                        Dim wallGraphy As GraphicsBlock = GetWallGraphy(wallItem)
                        If wallGraphy IsNot Nothing Then
                            Dim overObjs() As GraphicsBlock = Nothing
                            Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, wallGraphy, overObjs)
                            If overObjs IsNot Nothing Then
                                For Each tempObj As GraphicsBlock In overObjs
                                    colOverPoleObj.Add(tempObj)
                                    colOverPoleObj.Add(Hd3)
                                    colOverPoleObj.Add(Ksdj3)
                                    colOverPoleObj.Add(wallItem.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
                Next
            End If
            '辅助梁（桥式槽盒）
            If colCrossBoard IsNot Nothing AndAlso colCrossBoard.Count <> 0 Then
                For Each qfElem As Element In colCrossBoard
                    ' FamilyInstance boards keep a ratio of 1; other boards read theirs from
                    ' BoardClass.GetBoardXS.
                    Dim ratio As Double = 1
                    If Not TypeOf qfElem Is FamilyInstance Then
                        ratio = BoardClass.GetBoardXS(qfElem.Document, m_app, qfElem, False)
                    End If
                    ' When xs differs from 1, boards whose ratio is 1 are skipped. Both
                    ' comparisons treat values within 0.0001 of 1 as equal.
                    If Abs(xs - 1) > 0.0001 AndAlso Abs(ratio - 1) < 0.0001 Then
                        Continue For
                    End If
                    Dim Hd3, Ksdj3 As Integer
                    Hd3 = 0 : Ksdj3 = 0
                    ' A ratio of 1 uses the stored absolute heights; any other ratio derives the
                    ' band from the board's bounding box.
                    If Abs(ratio - 1) < 0.0001 Then
                        Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, qfElem, Hd3, Ksdj3)
                    Else
                        Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, qfElem)
                        Dim boardBoundingBox As BoundingBoxXYZ = qfElem.get_BoundingBox(m_doc.GetElement(qfElem.OwnerViewId))
                        Dim max As Double = boardBoundingBox.Max.Z * 304.8 '槽盒上边缘
                        Dim min As Double = boardBoundingBox.Min.Z * 304.8 '槽盒下边缘
                        If ply = 0 Then
                            Hd3 = max
                            Ksdj3 = min
                        Else
                            ' This builds a band of thickness ply centred on the box midpoint: max
                            ' 3000, min 2800 and ply 120 give Hd3 2960 and Ksdj3 2840. Under
                            ' Option Strict Off, assigning the Double to Integer rounds it. A ply
                            ' of 0 uses the full box instead.
                            Hd3 = (max + min + ply) / 2
                            Ksdj3 = (max + min - ply) / 2
                        End If
                    End If
                    Dim HdCheck As Double = 0
                    If IsCross(Hd3, Ksdj3, curMax, curMin, HdCheck) Then
                        ' Boards are clipped against their bottom area, not a full area graphic.
                        Dim boardGraphy As GraphicsBlock = GetBoardBottomAreaObj(qfElem)
                        If boardGraphy IsNot Nothing Then
                            Dim overObjs() As GraphicsBlock = Nothing
                            Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, boardGraphy, overObjs)
                            If overObjs IsNot Nothing Then
                                For Each tempObj As GraphicsBlock In overObjs
                                    colOverPoleObj.Add(tempObj)
                                    colOverPoleObj.Add(Hd3)
                                    colOverPoleObj.Add(Ksdj3)
                                    colOverPoleObj.Add(qfElem.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
                Next
            End If

            ' If nothing overlapped, the totals and col3DCheckId stay unchanged.
            If colOverPoleObj.Count = 0 Then Exit Sub

            '重排所有图元顺序
            Dim allOverObj As Collection = Nothing
            ' allOverObj keeps the same four-item layout, so it is read with Step 4 and the id
            ' sits at offset 3.
            GetOrderObjParamWithoutRepeat(lineGraphy, arrPole, arrWall, arrGirder, colOverPoleObj, allOverObj)
            If allOverObj IsNot Nothing AndAlso allOverObj.Count > 0 Then
                For ii As Integer = 1 To allOverObj.Count Step 4
                    ' An id of 0 marks a lead-line entry, which adds no length and records no id.
                    If allOverObj.Item(ii + 3) = 0 Then
                        '指引线
                        Continue For
                    End If
                    '获取碰到的单体类型
                    Dim componentType As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(allOverObj.Item(ii + 3)))), m_doc, c_str3DBlockClassName)
                    If componentType = c_strSinglePole OrElse componentType = c_strDoublePole OrElse componentType = c_strCurve Then
                        poleSubLen += DirectCast(allOverObj.Item(ii), GraphicsBlock).CalcLen()
                    ElseIf componentType = c_strSingleGirder OrElse componentType = c_strDoubleGirder OrElse componentType = c_strVerticalGirder OrElse componentType = c_strXletterGirder Then
                        girderSubLen += DirectCast(allOverObj.Item(ii), GraphicsBlock).CalcLen()
                    ElseIf componentType = c_strSingleWall OrElse componentType = c_strDoubleWall Then
                        wallSubLen += DirectCast(allOverObj.Item(ii), GraphicsBlock).CalcLen()
                    ElseIf componentType = c_strSingleBoard Then
                        boardSubLen += DirectCast(allOverObj.Item(ii), GraphicsBlock).CalcLen()
                    End If

                    ' Ids are keyed by their string form, so an element with several pieces is
                    ' recorded once.
                    If Not col3DCheckId.Contains(allOverObj.Item(ii + 3).ToString) Then
                        col3DCheckId.Add(allOverObj.Item(ii + 3), allOverObj.Item(ii + 3).ToString)
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' arrGirderHJD is read in pairs: item i is either a FilledRegion or an element supplying the
    ''' area graphic and solid, and item i+1 is the girder. girderObjs and girderElem are parallel
    ''' arrays, so entry k of one belongs with entry k of the other. Both stay Nothing if no piece
    ''' is found. girderTQD, girderKSDJ, girderMsx and girderHnttype end up holding values from the
    ''' last pair that produced pieces, while girderModuleFaceArr accumulates across all pairs.
    ''' </summary>
    Private Sub GetHJDGriderObj(ByVal arrGirderHJD As Collection,
                                   ByRef girderObjs() As GraphicsBlock,
                                   ByRef girderElem() As Element,
                                   ByRef girderTQD As Integer,
                                   ByRef girderKSDJ As Integer,
                                   ByRef girderMsx As Boolean,
                                   ByRef girderHnttype As String,
                                   ByRef girderModuleFaceArr As FaceArray)

        girderModuleFaceArr = New FaceArray
        girderObjs = Nothing
        girderElem = Nothing

        If arrGirderHJD IsNot Nothing AndAlso arrGirderHJD.Count <> 0 Then
            For i As Integer = 1 To arrGirderHJD.Count Step 2
                Dim solid2 As Solid = Nothing
                Dim girderGraphy2 As GraphicsBlock = Nothing

                If TypeOf arrGirderHJD(i) Is FilledRegion Then
                    Dim tqdFD As Double = 0, ksdjFD As Double = 0
                    ' For a region, the girder's millimetre heights are converted back to feet so
                    ' the region can be extruded between them. The result is intersected with the
                    ' girder's medium-detail solid, so only the part inside the region counts. The
                    ' area graphic comes from the CurGraphy member rather than from the region
                    ' itself.
                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, arrGirderHJD(i + 1), ksdjFD, tqdFD)
                    Dim HJDSolid As Solid = GetHJDSolid(arrGirderHJD(i), tqdFD / 304.8, ksdjFD / 304.8)
                    solid2 = Intersect.GetIntersectSolid(CalcGeometry3D.GetSolid(arrGirderHJD(i + 1), ViewDetailLevel.Medium), HJDSolid)
                    girderGraphy2 = CurGraphy
                Else
                    ' Otherwise the whole solid and the area graphic of item i are used.
                    solid2 = CalcGeometry3D.GetSolid(arrGirderHJD(i), ViewDetailLevel.Medium)
                    Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, arrGirderHJD(i), girderGraphy2)
                End If

                If girderGraphy2 IsNot Nothing Then
                    ' The girder's own line graphic (item i+1) is clipped against the area
                    ' graphic.
                    Dim girderLine2 As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, arrGirderHJD(i + 1))
                    If girderLine2 IsNot Nothing Then
                        Dim overObjs() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverObj1Graphy(CadObj, girderLine2, girderGraphy2, overObjs)
                        If overObjs IsNot Nothing Then
                            For j As Integer = 0 To overObjs.Length - 1
                                ' The first piece creates one-element arrays. Each later piece
                                ' grows both arrays by one with ReDim Preserve, keeping their
                                ' lengths equal.
                                If girderObjs Is Nothing Then
                                    ReDim girderObjs(0)
                                    ReDim girderElem(0)
                                Else
                                    ReDim Preserve girderObjs(UBound(girderObjs) + 1)
                                    ReDim Preserve girderElem(UBound(girderElem) + 1)
                                End If
                                girderObjs(girderObjs.Length - 1) = overObjs(j)
                                girderElem(girderElem.Length - 1) = arrGirderHJD(i + 1)
                            Next

                            Dim girderOHType As String = String.Empty
                            ' GetTQD overwrites the height and type outputs on every pair that
                            ' yields pieces, and girderMsx is derived from the returned type
                            ' string.
                            Call GetTQD(arrGirderHJD(i + 1), "", girderTQD, girderKSDJ, girderOHType, girderHnttype)
                            girderMsx = IsMs(girderOHType)
                            '扣除工作面
                            Dim girderPointList As New List(Of Face)
                            Dim curGirderbaseFace As Face = Nothing
                            Dim listGirderTopFace As New List(Of Face)
                            Dim girderObj As New GriderClass

                            ' This call is used only for the faces it fills, girderPointList and
                            ' curGirderbaseFace; the numeric and Nothing arguments are
                            ' placeholders.
                            girderObj.GetPolygonGirderMBLength(m_app, arrGirderHJD(i + 1), 0, 0, 0, Nothing, _
                                                              curGirderbaseFace, 0, 0, _
                                                               girderPointList, New List(Of Face))

                            '扣除工作面
                            For Each girderPointItem As Face In girderPointList
                                ' GetNeedDedctionFace1 trims each face against solid2, and the
                                ' resulting faces are appended to the array shared across all
                                ' pairs.
                                For Each actualFace As Face In GetNeedDedctionFace1(girderPointItem, solid2)
                                    girderModuleFaceArr.Append(actualFace)
                                Next
                            Next
                            For Each actualFace As Face In GetNeedDedctionFace1(curGirderbaseFace, solid2)
                                girderModuleFaceArr.Append(actualFace)
                            Next
                        End If
                    End If
                End If
            Next
        End If
    End Sub
End Class
