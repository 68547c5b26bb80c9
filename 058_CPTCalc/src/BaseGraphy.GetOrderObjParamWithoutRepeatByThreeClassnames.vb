' Splits a host line/polyline or arc into pieces at the ends of nearby parallel objects, and gives
' each piece the integer values of one object that covers it, so each stretch of the host is
' emitted once. The input ObjParam and the output reObjParam are flat Collections of groups of
' four: a GraphicsBlock, two integers, and a fourth integer that is also read as a Revit element
' id. Candidates are first filtered and their endpoints merged with the host's into one point
' list, which ComponentMath.OrderLineArc arranges against the host; each consecutive pair of
' distinct points then becomes one output piece. When several candidates cover a piece, the class
' name read from each candidate's Revit element through m_doc decides whose values win, in the
' order colClassname1, colClassname2, colClassname3, and IsCrossMax combines the values of the
' rest.
Imports System.Data.SQLite
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CadLib.AutoCAD
Imports CadLib.Colors
Imports CadLib.Layers
Imports CadLib.Templates
Imports GraphicsMathLib
Imports RevitLib
Imports BaseControlLib
Imports Autodesk.Windows
Imports Autodesk.Revit.UI.Selection
Imports ComponentLib
Imports System.Windows.Controls.Primitives
Imports System.Windows.Forms
Imports System.Data.SqlClient

Partial Public Class BaseGraphy

#Region "排列对象"

    Public Sub GetOrderObjParamWithoutRepeat(ByVal GraphyObj As GraphicsBlock, ByVal colClassname1 As Collection, ByVal colClassname2 As Collection, ByVal colClassname3 As Collection, _
                            ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' Created before any early exit, so the caller always gets a Collection, which is empty
        ' when ObjParam is Nothing or empty.
        reObjParam = New Collection
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Exit Sub
        ' pts starts with the host's own two endpoints, so if no candidate qualifies, one piece
        ' from begin to end is still emitted with zero values.
        Dim pts() As PointDouble = Nothing
        ReDim pts(1)
        GraphyObj.GetBegEndPoint(pts(0), pts(1))
        Dim ccObjParam As New Collection
        ' ObjParam is read in steps of four: item i is the geometry and items i+1 to i+3 are its
        ' values, so the count must be a multiple of four or the reads run past the end.
        For i As Integer = 1 To ObjParam.Count Step (4)
            Dim curgraphy As GraphicsBlock = ObjParam(i)
            ' Only candidates at least 1 long, parallel to the host and closer than 1 (absolute
            ' GetTwoObjDist) are kept; the rest take no part in splitting or in the values.
            If curgraphy.CalcLen() < 1 Then Continue For
            If LayerObjectClass.IsParallelObj(GraphyObj, curgraphy) = False Then Continue For
            Dim DistancK As Double = Math.Abs(GetTwoObjDist(GraphyObj, curgraphy))
            If Not (DistancK < 1) Then Continue For
            ' The whole group of four is copied, so indices j to j+3 in ccObjParam keep the same
            ' layout as ObjParam.
            ccObjParam.Add(ObjParam(i), )
            ccObjParam.Add(ObjParam(i + 1), )
            ccObjParam.Add(ObjParam(i + 2), )
            ccObjParam.Add(ObjParam(i + 3), )
            Dim curpts() As PointDouble = Nothing
            ReDim curpts(1)
            curgraphy.GetBegEndPoint(curpts(0), curpts(1))
            If pts Is Nothing Then
                ReDim pts(1)
            Else
                ' Each kept candidate adds two slots, so pts ends with 2 + 2 × kept points;
                ' coincident points are allowed here and are skipped when pieces are formed.
                ReDim Preserve pts(pts.Length - 1 + 2)
            End If
            pts(pts.Length - 2) = curpts(0)
            pts(pts.Length - 1) = curpts(1)

        Next
        If pts Is Nothing OrElse pts.Length = 0 Then Exit Sub
        ' After this call, each pair of neighbouring entries in pts is taken as the two ends of
        ' one piece of the host; everything below relies on that arrangement.
        ComponentMath.OrderLineArc(pts, GraphyObj)
        ' pt1 and pt2 are passed to IsCrossMax, and their values are read back as the merged pair;
        ' they are declared once and are not reset between pieces.
        Dim pt1 As Integer = 0, pt2 As Integer = 0, pt3 As Integer = 0, pt4 As Integer = 0
        If TypeOf GraphyObj Is PolyLineBlock Then
            For i As Integer = 0 To pts.Length - 2 Step (1)
                ' Coincident neighbours, such as a candidate end that matches the host end,
                ' produce no piece.
                If ComponentMath.IsSamePoint(pts(i), pts(i + 1)) Then Continue For
                ' TempObjParam collects the 1-based ccObjParam indices of candidates covering the
                ' piece that starts at pts(i). Example: host 0..10 on the x axis, A over 0..6 at
                ' index 1, B over 4..10 at index 5. With pts arranged as 0,0,4,6,10,10 the pieces
                ' are 0–4 {1}, 4–6 {1,5} (A runs through 4, B starts there) and 6–10 {5}.
                Dim TempObjParam() As Integer = Nothing
                For j As Integer = 1 To ccObjParam.Count Step (4)
                    Dim tempGeo As GraphicsBlock = CType(ccObjParam(j), GraphicsBlock)
                    Dim tempPts() As PointDouble = Nothing
                    ReDim tempPts(1)
                    tempGeo.GetBegEndPoint(tempPts(0), tempPts(1))
                    ' Candidate ends are arranged against the host, so they compare in the same
                    ' direction as pts.
                    ComponentMath.OrderLineArc(tempPts, GraphyObj)
                    If ComponentMath.IsSamePoint(pts(i), tempPts(0)) Then
                        If TempObjParam Is Nothing Then
                            ReDim TempObjParam(0)
                        Else
                            ReDim Preserve TempObjParam(TempObjParam.Length - 1 + 1)
                        End If
                        TempObjParam(TempObjParam.Length - 1) = j

                    ElseIf ComponentMath.IsSamePoint(pts(i), tempPts(1)) Then
                        ' A candidate that ends exactly at the piece start lies wholly before the
                        ' piece, so it is not recorded.
                        Continue For
                    ElseIf ComponentMath.IsBreakLine(tempPts(0), tempPts(1), pts(i)) Then
                        ' Reached when ComponentMath.IsBreakLine accepts pts(i) against the
                        ' candidate's two ends, as for a start point lying inside the candidate.
                        If TempObjParam Is Nothing Then
                            ReDim TempObjParam(0)
                        Else
                            ReDim Preserve TempObjParam(TempObjParam.Length - 1 + 1)
                        End If
                        TempObjParam(TempObjParam.Length - 1) = j
                    End If
                Next
                Dim passCount As Integer = 0
                If TempObjParam Is Nothing Then
                    ' No candidate covers this piece, so it is emitted with all three values set
                    ' to zero.
                    reObjParam.Add(LayerObjectClass.ConstructGraphy(pts(i), pts(i + 1)), )
                    reObjParam.Add(0, )
                    reObjParam.Add(0, )
                    reObjParam.Add(0, )
                Else
                    ' The first covering candidate supplies the default values, so when only one
                    ' candidate covers the piece, its values are used unchanged.
                    Dim XHmm As Integer = TempObjParam(0)
                    Dim TmpPt3 As Integer = 0, TmpPt4 As Integer = 0
                    Dim TmpGeo As GraphicsBlock = ccObjParam(XHmm)
                    TmpPt3 = ccObjParam(XHmm + 1)
                    TmpPt4 = ccObjParam(XHmm + 2)
                    passCount = ccObjParam(XHmm + 3)
                    ' The fourth value is turned into an ElementId, and GetProperValue of that
                    ' element gives the class name that sets the candidate's priority.
                    Dim Temp5 As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(CInt(ccObjParam(XHmm + 3)))), m_doc)
                    ' On a Visual Basic Collection, Contains matches keys, so the class-name
                    ' collections must be keyed by the names. If the first candidate is in class
                    ' 1, it wins at once and the others are not examined.
                    If Temp5.Length > 0 AndAlso colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(Temp5) = True Then
                        reObjParam.Add(LayerObjectClass.ConstructGraphy(pts(i), pts(i + 1)), )
                        reObjParam.Add(TmpPt3, )
                        reObjParam.Add(TmpPt4, )
                        reObjParam.Add(passCount, )
                        Continue For
                    End If
                    ' maxPriority records the best class taken so far. Once a class 2 match is
                    ' taken, later class 2 or class 3 matches cannot replace it, but a class 1
                    ' match still does and ends the search.
                    Dim maxPriority As Integer = Integer.MaxValue
                    For p As Integer = 0 To TempObjParam.Length - 1
                        XHmm = TempObjParam(p)
                        Dim tempGeo As GraphicsBlock = CType(ccObjParam(XHmm), GraphicsBlock)
                        pt3 = ccObjParam(XHmm + 1)
                        pt4 = ccObjParam(XHmm + 2)
                        Dim Temp1 As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(CInt(ccObjParam(XHmm + 3)))), m_doc)
                        Dim tempPts() As PointDouble = Nothing
                        ReDim tempPts(1)
                        tempGeo.GetBegEndPoint(tempPts(0), tempPts(1))
                        ComponentMath.OrderLineArc(tempPts, GraphyObj)
                        ' Candidates with an empty class name skip the class lists and go straight
                        ' to IsCrossMax.
                        If Temp1.Length > 0 Then
                            If colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(Temp1) = True Then
                                TmpPt3 = ccObjParam(XHmm + 1)
                                TmpPt4 = ccObjParam(XHmm + 2)
                                passCount = ccObjParam(XHmm + 3)
                                Exit For
                            ElseIf colClassname2 IsNot Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(Temp1) = True AndAlso maxPriority > 2 Then
                                TmpPt3 = ccObjParam(XHmm + 1)
                                TmpPt4 = ccObjParam(XHmm + 2)
                                passCount = ccObjParam(XHmm + 3)
                                maxPriority = 2
                                Continue For
                            ElseIf colClassname3 IsNot Nothing AndAlso colClassname3.Count > 0 AndAlso colClassname3.Contains(Temp1) = True AndAlso maxPriority > 3 Then
                                TmpPt3 = ccObjParam(XHmm + 1)
                                TmpPt4 = ccObjParam(XHmm + 2)
                                passCount = ccObjParam(XHmm + 3)
                                maxPriority = 3
                                Continue For
                            End If
                        End If
                        ' Candidates not claimed by a class list fall through to here, including
                        ' further matches of an already taken class. When IsCrossMax returns True,
                        ' pt1 and pt2 become the new pair.
                        If IsCrossMax(TmpPt3, TmpPt4, pt3, pt4, pt1, pt2) Then
                            ' passCount moves to this candidate's element only when its pair is
                            ' reversed (pt4 below pt3) and the current second value exceeds pt2;
                            ' otherwise it stays with the earlier choice.
                            If pt4 < pt3 Then
                                If TmpPt4 > pt2 Then
                                    passCount = ccObjParam(XHmm + 3)
                                End If
                                TmpPt3 = pt1
                                TmpPt4 = pt2
                            Else
                                TmpPt3 = pt1
                                TmpPt4 = pt2
                            End If
                        End If
                    Next
                    ' Exactly one group of four is emitted per piece, however many candidates
                    ' covered it.
                    reObjParam.Add(LayerObjectClass.ConstructGraphy(pts(i), pts(i + 1)), )
                    reObjParam.Add(TmpPt3, )
                    reObjParam.Add(TmpPt4, )
                    reObjParam.Add(passCount, )
                End If
            Next
        Else
            ' The centre and radius come from the host's bounding rectangle DblMbr and are reused
            ' for every arc piece emitted below.
            Dim CenterPt As PointDouble = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)
            For i As Integer = 0 To pts.Length - 2 Step (1)
                If ComponentMath.IsSamePoint(pts(i), pts(i + 1)) Then Continue For
                Dim TempObjParam() As Integer = Nothing
                For j As Integer = 1 To ccObjParam.Count Step (4)
                    Dim tempGeo As GraphicsBlock = CType(ccObjParam(j), GraphicsBlock)
                    Dim tempPts() As PointDouble = Nothing
                    ReDim tempPts(1)
                    tempGeo.GetBegEndPoint(tempPts(0), tempPts(1))
                    ' Unlike the line branch, each candidate is arranged against itself rather
                    ' than against the host.
                    ComponentMath.OrderLineArc(tempPts, tempGeo)
                    ' Every kept candidate is cast to ArcBlock here, so a non-arc candidate raises
                    ' InvalidCastException. The span is mirrored to 360 − EndAng .. 360 −
                    ' StartAng; for example, StartAng 30 and EndAng 90 give 270 to 330 for
                    ' IsBreakArc.
                    Dim tmpst As Double = 360 - CType(tempGeo, ArcBlock).EndAng
                    Dim tmped As Double = 360 - CType(tempGeo, ArcBlock).StartAng
                    If ComponentMath.IsSamePoint(pts(i), tempPts(0)) Then
                        If TempObjParam Is Nothing Then
                            ReDim TempObjParam(0)
                        Else
                            ReDim Preserve TempObjParam(TempObjParam.Length - 1 + 1)
                        End If
                        TempObjParam(TempObjParam.Length - 1) = j

                    ElseIf ComponentMath.IsSamePoint(pts(i), tempPts(1)) Then
                        Continue For
                    ElseIf ComponentMath.IsBreakArc(CenterPt, radius, tmpst, tmped, pts(i)) Then
                        ' Reached when ComponentMath.IsBreakArc accepts pts(i) against the host
                        ' centre, the radius and the candidate's mirrored span.
                        If TempObjParam Is Nothing Then
                            ReDim TempObjParam(0)
                        Else
                            ReDim Preserve TempObjParam(TempObjParam.Length - 1 + 1)
                        End If
                        TempObjParam(TempObjParam.Length - 1) = j
                    End If
                Next
                Dim passCount As Integer = 0
                If TempObjParam Is Nothing Then
                    Dim BegAng As Double = 0.0
                    Dim EndAng As Double = 0.0
                    ' GetBegEndPtAngle turns the two piece ends into angles on the host, so the
                    ' piece is rebuilt as an arc with the host's centre and radius.
                    LayerObjectClass.GetBegEndPtAngle(pts(i), pts(i + 1), GraphyObj, BegAng, EndAng)
                    reObjParam.Add(LayerObjectClass.ConstructGraphy(CenterPt, radius, BegAng, EndAng), )
                    reObjParam.Add(0, )
                    reObjParam.Add(0, )
                    reObjParam.Add(0, )
                Else
                    Dim XHmm As Integer = TempObjParam(0)
                    Dim TmpPt3 As Integer = 0, TmpPt4 As Integer = 0
                    Dim TmpGeo As GraphicsBlock = ccObjParam(XHmm)
                    TmpPt3 = ccObjParam(XHmm + 1)
                    TmpPt4 = ccObjParam(XHmm + 2)
                    passCount = ccObjParam(XHmm + 3)
                    ' As in the line branch, a first candidate whose element's class name is in
                    ' colClassname1 wins outright.
                    Dim Temp5 As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(CInt(ccObjParam(XHmm + 3)))), m_doc)
                    If Temp5.Length > 0 AndAlso colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(Temp5) = True Then
                        Dim FirstBegAng As Double = 0.0
                        Dim FirstEndAng As Double = 0.0
                        LayerObjectClass.GetBegEndPtAngle(pts(i), pts(i + 1), GraphyObj, FirstBegAng, FirstEndAng)
                        reObjParam.Add(LayerObjectClass.ConstructGraphy(CenterPt, radius, FirstBegAng, FirstEndAng), )
                        reObjParam.Add(TmpPt3, )
                        reObjParam.Add(TmpPt4, )
                        reObjParam.Add(passCount, )
                        Continue For
                    End If
                    '是否有优先级为2的图元
                    Dim maxPriority As Integer = Integer.MaxValue
                    ' The same priority rules as in the line branch: class 1 ends the search, and
                    ' classes 2 and 3 are taken only if nothing better has been taken yet.
                    For p As Integer = 0 To TempObjParam.Length - 1 Step (1)
                        XHmm = TempObjParam(p)
                        Dim tempGeo As GraphicsBlock = CType(ccObjParam(XHmm), GraphicsBlock)
                        pt3 = ccObjParam(XHmm + 1)
                        pt4 = ccObjParam(XHmm + 2)
                        Dim Temp1 As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(CInt(ccObjParam(XHmm + 3)))), m_doc)
                        Dim tempPts() As PointDouble = Nothing
                        ReDim tempPts(1)
                        tempGeo.GetBegEndPoint(tempPts(0), tempPts(1))
                        ComponentMath.OrderLineArc(tempPts, tempGeo)
                        If Temp1.Length > 0 Then
                            If colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(Temp1) = True Then
                                TmpPt3 = ccObjParam(XHmm + 1)
                                TmpPt4 = ccObjParam(XHmm + 2)
                                passCount = ccObjParam(XHmm + 3)
                                Exit For
                            ElseIf colClassname2 IsNot Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(Temp1) = True AndAlso maxPriority > 2 Then
                                TmpPt3 = ccObjParam(XHmm + 1)
                                TmpPt4 = ccObjParam(XHmm + 2)
                                passCount = ccObjParam(XHmm + 3)
                                maxPriority = 2
                                Continue For
                            ElseIf colClassname3 IsNot Nothing AndAlso colClassname3.Count > 0 AndAlso colClassname3.Contains(Temp1) = True AndAlso maxPriority > 3 Then
                                TmpPt3 = ccObjParam(XHmm + 1)
                                TmpPt4 = ccObjParam(XHmm + 2)
                                passCount = ccObjParam(XHmm + 3)
                                maxPriority = 3
                                Continue For
                            End If
                        End If
                        ' Unclaimed candidates are merged through IsCrossMax exactly as in the
                        ' line branch.
                        If IsCrossMax(TmpPt3, TmpPt4, pt3, pt4, pt1, pt2) Then
                            If pt4 < pt3 Then
                                If TmpPt4 > pt2 Then
                                    passCount = ccObjParam(XHmm + 3)
                                End If
                                TmpPt3 = pt1
                                TmpPt4 = pt2
                            Else
                                TmpPt3 = pt1
                                TmpPt4 = pt2
                            End If
                        End If
                    Next
                    Dim BegAng As Double = 0.0
                    Dim EndAng As Double = 0.0
                    ' Angles are computed for each piece after its winning values are chosen, and
                    ' the piece is emitted as one group of four.
                    LayerObjectClass.GetBegEndPtAngle(pts(i), pts(i + 1), GraphyObj, BegAng, EndAng)
                    reObjParam.Add(LayerObjectClass.ConstructGraphy(CenterPt, radius, BegAng, EndAng), )
                    reObjParam.Add(TmpPt3, )
                    reObjParam.Add(TmpPt4, )
                    reObjParam.Add(passCount, )
                End If
            Next
        End If

    End Sub

#End Region

End Class
