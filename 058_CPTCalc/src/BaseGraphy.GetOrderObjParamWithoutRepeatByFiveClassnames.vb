' Splits one line or arc into consecutive pieces at the end points of other objects lying on it,
' and attaches to each piece the two integer values and element id of the object chosen to cover
' it. Input objects arrive in ObjParam as groups of four items (graphic, two integers, element
' id). The result uses the same group layout, with the first item replaced by a newly built piece.
' Only objects parallel to the host and within 1 unit of it take part: their end points are merged
' with the host's and ordered, and each non-empty gap between neighbouring points becomes a piece.
' When several objects cover a piece, the element name read through m_doc is checked against five
' class-name collections, with the first collection taking priority; otherwise IsCrossMax decides
' the values.
Imports CadLib.CadOperator
Imports CadLib.Element
Imports CadLib.plSuperposition
Imports CadLib
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports System.Math
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports CadLib.FormatConversion
Imports GraphicsMathLib.unit
Imports RevitLib.RevitDBOClass
Imports VB = Microsoft.VisualBasic

Partial Public Class BaseGraphy
#Region "获取顺序对象列表---2020.4.17"

    ''' <summary>
    ''' 获取当前图元的参数集合，不重复，避免有重叠的情况，目前只用按照阵列的布置来处理
    ''' </summary>
    ''' <param name="GraphyObj">当前图元</param>
    ''' <param name="colClassname1">构件名称1【墙，综合管廊，预制箱涵，预制圆涵】</param>
    ''' <param name="ObjParam">图元集合</param>
    ''' <param name="reObjParam">返回图元的参数集合</param>
    ''' <remarks>按照从小到大的顺序排序，根据起点，排序，如果起点相同，按照终点排序</remarks>
    Public Sub GetOrderObjParamWithoutRepeat(ByVal GraphyObj As GraphicsBlock, ByVal colClassname1 As VB.Collection, ByVal colClassname2 As VB.Collection, _
                                             ByVal colClassname3 As VB.Collection, ByVal colClassname4 As VB.Collection, ByVal colClassname5 As VB.Collection, _
                                             ByVal ObjParam As VB.Collection, ByRef reObjParam As VB.Collection)
        ' reObjParam is always replaced with a fresh collection, so callers get an empty
        ' collection rather than Nothing when ObjParam is empty.
        reObjParam = New VB.Collection
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Exit Sub
        End If
        ' Ptarr starts with the host's own two end points, and each qualifying object appends its
        ' two. The length therefore stays even: 2 plus 2 times the number of collected objects.
        Dim Ptarr() As PointDouble = Nothing
        ReDim Ptarr(1)
        GraphyObj.GetBegEndPoint(Ptarr(0), Ptarr(1))
        Dim colObj As New VB.Collection
        ' ObjParam is read in groups of four: item i is the graphic, i+1 and i+2 are two integer
        ' values, and i+3 is an element id. The count must be a multiple of four for the group
        ' reads to stay in range.
        For i As Integer = 1 To ObjParam.Count Step 4
            Dim tmpObj As CadLib.GraphicsBlock = ObjParam.Item(i)
            ' Objects shorter than 1 unit are ignored, so they add no near-duplicate break points.
            If tmpObj.CalcLen < 1 Then
                Continue For
            End If
            ' Only objects parallel to the host and less than 1 unit away are treated as lying on
            ' it. Their whole four-item group is copied into colObj, so later loops can use the
            ' same offsets.
            If IsParallelObj(GraphyObj, tmpObj) AndAlso Abs(GetTwoObjDist(GraphyObj, tmpObj)) < 1 Then
                colObj.Add(ObjParam.Item(i))
                colObj.Add(ObjParam.Item(i + 1))
                colObj.Add(ObjParam.Item(i + 2))
                colObj.Add(ObjParam.Item(i + 3))

                Dim pstM(1) As PointDouble
                tmpObj.GetBegEndPoint(pstM(0), pstM(1))

                If Ptarr Is Nothing Then
                    ReDim Ptarr(1)
                Else
                    ReDim Preserve Ptarr(Ptarr.Length + 1)
                End If
                ' After the array grows by two, the new object's begin and end points fill the
                ' last two slots. For example, with only the host present, length 2 becomes 4 and
                ' indices 2 and 3 receive the new points.
                Ptarr(Ptarr.Length - 2) = pstM(0)
                Ptarr(Ptarr.Length - 1) = pstM(1)
            End If

        Next
        Dim i1 As Integer = 0
        Dim j1 As Integer = 0
        Dim i2 As Integer = 0
        Dim j2 As Integer = 0
        If Ptarr Is Nothing OrElse Ptarr.Length = 0 Then
            Exit Sub
        End If
        ' OrderLineArc receives the merged points and the host, and the loops below treat each
        ' consecutive pair as bounding one piece along the host. Worked example: host (0,0)-(10,0)
        ' and one collected object (3,0)-(6,0) give points at x = 0, 3, 6, 10, so the pieces are
        ' 0-3, 3-6 and 6-10.
        Call OrderLineArc(Ptarr, GraphyObj)
        ' A polyline host is handled as a straight segment. Any other host type goes to the arc
        ' branch below, which reads angles through ArcBlock casts.
        If TypeOf GraphyObj Is PolyLineBlock Then
            For i As Integer = 0 To Ptarr.Length - 2
                ' Duplicated points, such as shared end points of neighbouring objects or an
                ' object ending on the host's end, would give zero-length pieces. Those pairs are
                ' skipped and produce no output group.
                If IsSamePoint(Ptarr(i), Ptarr(i + 1)) Then
                    Continue For
                End If
                Dim Index() As Integer = Nothing
                ' Index collects the 1-based group-start positions in colObj of objects that cover
                ' the piece beginning at Ptarr(i). These are objects starting exactly there, or
                ' objects passing through that point according to IsBreakLine. Each object's own
                ' end points are ordered first, so pt(0) is its start in the same direction as
                ' Ptarr.
                For j As Integer = 1 To colObj.Count Step 4
                    Dim tmpObj As CadLib.GraphicsBlock = colObj(j)
                    Dim pt(1) As PointDouble
                    tmpObj.GetBegEndPoint(pt(0), pt(1))
                    Call OrderLineArc(pt, tmpObj)
                    If IsSamePoint(Ptarr(i), pt(0)) Then
                        If Index Is Nothing Then
                            ReDim Index(0)
                        Else
                            ReDim Preserve Index(Index.Length)
                        End If
                        Index(Index.Length - 1) = j
                    ElseIf IsSamePoint(Ptarr(i), pt(1)) Then
                        Continue For
                    ElseIf IsBreakLine(pt(0), pt(1), Ptarr(i)) Then
                        If Index Is Nothing Then
                            ReDim Index(0)
                        Else
                            ReDim Preserve Index(Index.Length)
                        End If
                        Index(Index.Length - 1) = j
                    End If
                Next
                Dim j3 As Integer = 0
                ' When no object covers the piece, it is emitted with zeros for both integer
                ' values and the element id.
                If Index Is Nothing Then
                    reObjParam.Add(ConstructGraphy(Ptarr(i), Ptarr(i + 1)))
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                Else
                    ' The first covering object supplies the default values. Its element id is
                    ' turned into a Revit element so GetProperValue can give the name checked
                    ' against the class lists.
                    Dim tmpn As Integer = Index(0)
                    Dim tm1 As Integer = 0
                    Dim tm2 As Integer = 0
                    Dim tmp As CadLib.GraphicsBlock = colObj.Item(tmpn)

                    tm1 = colObj.Item(tmpn + 1)
                    tm2 = colObj.Item(tmpn + 2)
                    j3 = colObj.Item(tmpn + 3)

                    Dim tmpname As String = GetProperValue(m_doc.GetElement(New ElementId(CInt(colObj.Item(tmpn + 3)))), m_doc)

                    If tmpname.Length > 0 Then
                        ' A first cover whose name is in colClassname1 wins outright, and the
                        ' remaining covers are not examined. Continue For here moves on to the
                        ' next piece.
                        If Not colClassname1 Is Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(tmpname) Then
                            reObjParam.Add(ConstructGraphy(Ptarr(i), Ptarr(i + 1)))
                            reObjParam.Add(tm1)
                            reObjParam.Add(tm2)
                            reObjParam.Add(j3)
                            Continue For
                        End If

                    End If


                    ' Remaining covers are visited in colObj order. A name in colClassname1 takes
                    ' over and stops the search. A name in collections 2 to 5 also takes over, but
                    ' later covers may still replace it, so the last such match wins. Covers with
                    ' an empty or unlisted name fall through to IsCrossMax.
                    For j As Integer = 1 To Index.Length - 1
                        tmpn = Index(j)
                        tmp = colObj(tmpn)
                        j1 = colObj.Item(tmpn + 1)
                        j2 = colObj.Item(tmpn + 2)
                        tmpname = GetProperValue(m_doc.GetElement(New ElementId(CInt(colObj.Item(tmpn + 3)))), m_doc)
                        Dim ptN(1) As PointDouble
                        tmp.GetBegEndPoint(ptN(0), ptN(1))
                        Call OrderLineArc(ptN, tmp)
                        If tmpname.Length > 0 Then
                            If Not colClassname1 Is Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Exit For
                            End If
                            If Not colClassname2 Is Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Continue For
                            End If
                            If Not colClassname3 Is Nothing AndAlso colClassname3.Count > 0 AndAlso colClassname3.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Continue For
                            End If
                            If Not colClassname4 Is Nothing AndAlso colClassname4.Count > 0 AndAlso colClassname4.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Continue For
                            End If
                            If Not colClassname5 Is Nothing AndAlso colClassname5.Count > 0 AndAlso colClassname5.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Continue For
                            End If

                        End If
                        ' i1 and i2 are assigned nowhere else in this method, so the values copied
                        ' into tm1 and tm2 come from IsCrossMax, and they carry over between
                        ' covers and pieces. When j2 < j1, the element id switches to this cover
                        ' only if tm2 exceeded i2 before being replaced.
                        If IsCrossMax(tm1, tm2, j1, j2, i1, i2) Then
                            If j2 < j1 Then
                                If tm2 > i2 Then
                                    j3 = colObj.Item(tmpn + 3)
                                End If
                                tm1 = i1
                                tm2 = i2
                            Else
                                tm1 = i1
                                tm2 = i2
                            End If

                        End If
                    Next
                    ' Each piece yields one output group: the new segment built from the two
                    ' points, then the chosen two integers and element id.
                    reObjParam.Add(ConstructGraphy(Ptarr(i), Ptarr(i + 1)))
                    reObjParam.Add(tm1)
                    reObjParam.Add(tm2)
                    reObjParam.Add(j3)

                End If


            Next

        Else
            ' For an arc host, centre and radius come from its bounding rectangle, and every
            ' output piece is rebuilt on that same circle.
            Dim Tmppst As PointDouble = GetOriginPtByMbr(GraphyObj.DblMbr)
            Dim Tmpr As Double = GetRadiusByMbr(GraphyObj.DblMbr)
            For i As Integer = 0 To Ptarr.Length - 2
                If IsSamePoint(Ptarr(i), Ptarr(i + 1)) Then
                    Continue For
                End If
                Dim Index() As Integer = Nothing
                For j As Integer = 1 To colObj.Count Step 4
                    Dim tmpObj As CadLib.GraphicsBlock = colObj(j)
                    Dim pt(1) As PointDouble
                    tmpObj.GetBegEndPoint(pt(0), pt(1))
                    Call OrderLineArc(pt, tmpObj)
                    ' Collected objects must be ArcBlock here, or the cast throws. Their angles
                    ' are mirrored as 360 minus the end and start angles, which swaps their roles.
                    ' For example, StartAng 30 and EndAng 90 give the range 270 to 330, passed to
                    ' IsBreakArc with the host's centre and radius.
                    Dim tmps As Double = 360 - CType(tmpObj, ArcBlock).EndAng
                    Dim tmpe As Double = 360 - CType(tmpObj, ArcBlock).StartAng
                    ' The cover rules match the line branch: a start match counts, an end match is
                    ' excluded, and an interior point is tested with IsBreakArc.
                    If IsSamePoint(Ptarr(i), pt(0)) Then
                        If Index Is Nothing Then
                            ReDim Index(0)
                        Else
                            ReDim Preserve Index(Index.Length)
                        End If
                        Index(Index.Length - 1) = j
                    ElseIf IsSamePoint(Ptarr(i), pt(1)) Then
                        Continue For
                    ElseIf IsBreakArc(Tmppst, Tmpr, tmps, tmpe, Ptarr(i)) Then
                        If Index Is Nothing Then
                            ReDim Index(0)
                        Else
                            ReDim Preserve Index(Index.Length)
                        End If
                        Index(Index.Length - 1) = j
                    End If
                Next
                Dim j3 As Integer = 0
                If Index Is Nothing Then
                    Dim tmpBegAng As Double = 0
                    Dim tmpEndAng As Double = 0
                    ' GetBegEndPtAngle converts the two piece points into begin and end angles on
                    ' the host. The uncovered piece is then rebuilt as an arc with zero values.
                    Call LayerObjectClass.GetBegEndPtAngle(Ptarr(i), Ptarr(i + 1), GraphyObj, tmpBegAng, tmpEndAng)
                    reObjParam.Add(ConstructGraphy(Tmppst, Tmpr, tmpBegAng, tmpEndAng))
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                Else
                    Dim tmpn As Integer = Index(0)
                    Dim tm1 As Integer = 0
                    Dim tm2 As Integer = 0
                    Dim tmp As CadLib.GraphicsBlock = colObj.Item(tmpn)
                    tm1 = colObj.Item(tmpn + 1)
                    tm2 = colObj.Item(tmpn + 2)
                    j3 = colObj.Item(tmpn + 3)
                    Dim tmpname As String = GetProperValue(m_doc.GetElement(New ElementId(CInt(colObj.Item(tmpn + 3)))), m_doc)
                    ' Priority by class-name collection, then IsCrossMax, follows the line branch
                    ' exactly; only the way the output piece is built differs.
                    If tmpname.Length > 0 Then
                        If Not colClassname1 Is Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(tmpname) Then
                            Dim fBegAng As Double = 0
                            Dim fEndAng As Double = 0
                            Call LayerObjectClass.GetBegEndPtAngle(Ptarr(i), Ptarr(i + 1), GraphyObj, fBegAng, fEndAng)
                            reObjParam.Add(ConstructGraphy(Tmppst, Tmpr, fBegAng, fEndAng))
                            reObjParam.Add(tm1)
                            reObjParam.Add(tm2)
                            reObjParam.Add(j3)
                            Continue For
                        End If

                    End If

                    For j As Integer = 1 To Index.Length - 1
                        tmpn = Index(j)
                        tmp = colObj(tmpn)
                        j1 = colObj.Item(tmpn + 1)
                        j2 = colObj.Item(tmpn + 2)
                        tmpname = GetProperValue(m_doc.GetElement(New ElementId(CInt(colObj.Item(tmpn + 3)))), m_doc)
                        Dim ptN(1) As PointDouble
                        tmp.GetBegEndPoint(ptN(0), ptN(1))
                        Call OrderLineArc(ptN, tmp)
                        If tmpname.Length > 0 Then
                            If Not colClassname1 Is Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Exit For
                            End If
                            If Not colClassname2 Is Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Continue For
                            End If
                            If Not colClassname3 Is Nothing AndAlso colClassname3.Count > 0 AndAlso colClassname3.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Continue For
                            End If
                            If Not colClassname4 Is Nothing AndAlso colClassname4.Count > 0 AndAlso colClassname4.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Continue For
                            End If
                            If Not colClassname5 Is Nothing AndAlso colClassname5.Count > 0 AndAlso colClassname5.Contains(tmpname) Then
                                tm1 = colObj.Item(tmpn + 1)
                                tm2 = colObj.Item(tmpn + 2)
                                j3 = colObj.Item(tmpn + 3)
                                Continue For
                            End If

                        End If
                        If IsCrossMax(tm1, tm2, j1, j2, i1, i2) Then
                            If j2 < j1 Then
                                If tm2 > i2 Then
                                    j3 = colObj.Item(tmpn + 3)
                                End If
                                tm1 = i1
                                tm2 = i2
                            Else
                                tm1 = i1
                                tm2 = i2
                            End If
                        End If
                    Next
                    ' The emitted arc piece spans the angles of Ptarr(i) and Ptarr(i+1) on the
                    ' host circle, followed by the chosen values and element id.
                    Dim ts As Double = 0
                    Dim te As Double = 0
                    Call LayerObjectClass.GetBegEndPtAngle(Ptarr(i), Ptarr(i + 1), GraphyObj, ts, te)
                    reObjParam.Add(ConstructGraphy(Tmppst, Tmpr, ts, te))
                    reObjParam.Add(tm1)
                    reObjParam.Add(tm2)
                    reObjParam.Add(j3)
                End If


            Next
        End If

    End Sub

#End Region

End Class
