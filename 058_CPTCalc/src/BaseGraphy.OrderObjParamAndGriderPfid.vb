' Works out drawing geometry for quantity calculation. It gives the area and formula text for a
' shape made of one arc and two straight edges, and distances between parallel lines or arcs. It
' splits a host line or arc into segments at the end points of the objects along it. It also picks
' one representative Revit element for a run of connected beams of the same kind. OrderObjParam
' reads a flat collection of four-item records and returns alternating graphic/value pairs. Beam
' grouping runs GetGriderPfid1, which calls the recursive GetOtherGrider1 (using IsSameGrider1 and
' GetGriderCptclass1) and then OrderPoly1, all reading the shared m_doc and m_app. The result is
' cached in the caller's collection.
Imports System.Windows
Imports System.Windows.Controls

Imports Microsoft.Win32

Imports ProjectXmlAndImge
Imports BaseControlLib.LibRibbonSelBizData
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports CptLib
Imports RevitLib
Imports CadLib
Imports Autodesk.Revit.DB
Imports System.Math
Imports RevitEWDrawConversionLib
Imports ElevationLib.MemoryProperDataClass

Partial Public Class BaseGraphy

    '获取异形房间的面积
    Private Sub GetSXArea(UnionObj As UnionBlock, ByRef Formula As String, ByRef Area As Double)
        ' Runs only for a union of exactly three pieces; otherwise Formula and Area keep whatever
        ' the caller passed in. The Collection is 1-based, hence the loop from 1.
        If UnionObj IsNot Nothing AndAlso UnionObj.data.Count = 3 Then
            Dim ArcObj As ArcBlock = Nothing
            Dim polyLineObj As PolyLineBlock = Nothing
            Dim polyLineObj1 As PolyLineBlock = Nothing
            Dim radius As Double
            Dim endang As Double
            Dim startang As Double
            Dim leth As Double
            ' Sorts the pieces: the last ArcBlock seen becomes the arc, and the first and second
            ' other pieces, cast to PolyLineBlock, become the two straight edges.
            For i = 1 To UnionObj.data.Count
                Dim GraphyObj As GraphicsBlock = DirectCast(UnionObj.data(i), GraphicsBlock)
                If TypeOf GraphyObj Is ArcBlock Then
                    ArcObj = DirectCast(GraphyObj, ArcBlock)
                Else
                    If polyLineObj Is Nothing Then
                        polyLineObj = DirectCast(GraphyObj, PolyLineBlock)
                    Else
                        polyLineObj1 = DirectCast(GraphyObj, PolyLineBlock)
                    End If
                End If
            Next
            Dim Originpt As PointDouble = GetOriginPtByMbr(ArcObj.DblMbr)
            radius = GetRadiusByMbr(ArcObj.DblMbr)
            ' Angles are mirrored as 360 minus the angle, which swaps start and end, so startang -
            ' endang equals EndAng - StartAng; e.g. StartAng 0 and EndAng 90 give 360 - 270 = 90
            ' degrees of span.
            endang = 360 - ArcObj.EndAng
            startang = 360 - ArcObj.StartAng
            leth = polyLineObj.CalcLen

            ' A sector formula is written only when both edges have the same length and that
            ' length equals the radius, each within 0.1; Area comes from CalcArea in every branch,
            ' only the Formula text differs.
            If System.Math.Abs(polyLineObj1.CalcLen - leth) < 0.1 Then
                If Math.Abs(leth - radius) < 0.1 Then
                    Area = UnionObj.CalcArea
                    ' Example: radius 2000 and a 90 degree span give "2*2*3.14159...*90/360" once
                    ' CTDbl has formatted each factor.
                    Formula = CTDbl(radius / 1000) & "*" & CTDbl(radius / 1000) & "*" & CTDbl(Math.PI) & "*" & CTDbl(startang - endang) & "/360"
                Else
                    Area = UnionObj.CalcArea
                    ' Any other shape reports its area as a single number, divided by 1000 twice
                    ' to match the radius/1000 scaling of the sector formula.
                    Formula = CTDbl(Area / 1000 / 1000)
                End If
            Else
                Area = UnionObj.CalcArea
                Formula = CTDbl(Area / 1000 / 1000)
            End If
        End If
    End Sub

    '获取两个部件之间的距离
    Public Function GetTwoObjDist(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Double
        ' For two polylines, GetPtToLine measures from obj2's first point to the line through
        ' obj1's first two points. Returns -1 when the two kinds differ; an obj1 that is neither
        ' kind falls through and the function returns the Double default 0.
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                Dim pt1 As PointDouble = DirectCast(obj1, PolyLineBlock).ps(0)
                Dim pt2 As PointDouble = DirectCast(obj1, PolyLineBlock).ps(1)
                Dim pt3 As PointDouble = DirectCast(obj2, PolyLineBlock).ps(0)
                Dim pt4 As PointDouble = DirectCast(obj2, PolyLineBlock).ps(1)
                Return GetPtToLine(pt1, pt2, pt3)
            End If
            Return -1
        ElseIf TypeOf obj1 Is ArcBlock Then
            ' For two arcs the distance is the absolute difference of their radii, which is the
            ' gap between them when they share a centre; e.g. radii 3000 and 2800 give 200.
            If TypeOf obj2 Is ArcBlock Then
                Dim r1 As Double = GetRadiusByMbr(obj1.DblMbr)

                Dim r2 As Double = GetRadiusByMbr(obj2.DblMbr)

                Return System.Math.Abs(r1 - r2)
            End If
            Return -1
        End If
    End Function

    '排序对象
    Public Sub OrderObjParam(ByVal GraphyObj As GraphicsBlock, ByVal ObjParam As Collection, _
                                  ByRef reObjParam As Collection, _
                                  ByRef regirderInWall As Collection)
        Dim findex As Integer
        Dim ltouchbeg As Integer
        Dim ltouchend As Integer

        ' Both outputs are replaced before anything else, so a null or empty ObjParam yields two
        ' empty collections.
        reObjParam = New Collection
        regirderInWall = New Collection

        If Not ObjParam Is Nothing Then
            Dim polyls() As PointDouble = Nothing
            ' ObjParam is a flat list of four-item records: graphic, index, begin value, end
            ' value. Each graphic's two end points are appended, so polyls holds two points per
            ' record before OrderLineArc reorders them against GraphyObj.
            For i = 1 To ObjParam.Count Step 4
                Dim obj As GraphicsBlock = DirectCast(ObjParam.Item(i), GraphicsBlock)
                Dim linechain(1) As PointDouble
                obj.GetBegEndPoint(linechain(0), linechain(1))
                If polyls Is Nothing Then
                    ReDim polyls(1)
                Else
                    ReDim Preserve polyls(polyls.Length + 1)
                End If
                polyls(polyls.Length - 2) = linechain(0)
                polyls(polyls.Length - 1) = linechain(1)
            Next

            If (polyls Is Nothing) OrElse polyls.Length = 0 Then Return
            OrderLineArc(polyls, GraphyObj)
            ltouchbeg = 0
            ltouchend = 0
            Dim lpbegpt As Integer = 0
            Dim lpendpt As Integer = 0

            If TypeOf GraphyObj Is PolyLineBlock Then
                ' Each pair of consecutive points in polyls is a candidate segment; zero-length
                ' pairs, where two records share an end point, are skipped.
                For i1 = 0 To polyls.Length - 2 Step 1
                    If IsSamePoint(polyls(i1), polyls(i1 + 1)) = True Then Continue For
                    Dim pbegpts() As Integer = Nothing
                    Dim pendpts() As Integer = Nothing


                    For i = 1 To ObjParam.Count Step 4
                        Dim obj As GraphicsBlock = DirectCast(ObjParam.Item(i), GraphicsBlock)
                        findex = CInt(ObjParam.Item(i + 1))

                        lpbegpt = CInt(ObjParam.Item(i + 2))
                        lpendpt = CInt(ObjParam.Item(i + 3))
                        ' The record's own end points are ordered the same way so that its index 0
                        ' is comparable with the segment start.
                        Dim polyls0() As PointDouble = New PointDouble(1) {}
                        obj.GetBegEndPoint(polyls0(0), polyls0(1))
                        OrderLineArc(polyls0, obj)

                        ' A record covers the segment when it starts exactly at the segment start,
                        ' or when IsBreakLine finds the start on its line; a record that only ends
                        ' there adds nothing.
                        If IsSamePoint(polyls(i1), polyls0(0)) Then
                            If pbegpts Is Nothing Then
                                ReDim pbegpts(0)
                                ReDim pendpts(0)
                                pbegpts(0) = lpbegpt
                                pendpts(0) = lpendpt
                            Else
                                ' A covering record's begin/end range replaces the first stored
                                ' range for which IsCrossMax succeeds, using the bounds it
                                ' returns; when none succeeds, kl ends past the last index and the
                                ' range is appended as a new entry.
                                Dim kl As Integer = 0
                                For kl = 0 To pbegpts.Length - 1
                                    If (IsCrossMax(pbegpts(kl), pendpts(kl), _
                                               lpbegpt, lpendpt, _
                                               ltouchbeg, ltouchend) = True) Then
                                        pbegpts(kl) = ltouchbeg
                                        pendpts(kl) = ltouchend
                                        Exit For
                                    End If
                                Next
                                If (kl > pbegpts.Length - 1) Then
                                    ReDim Preserve pbegpts(pbegpts.Length - 1 + 1)
                                    ReDim Preserve pendpts(pendpts.Length - 1 + 1)
                                    pbegpts(pbegpts.Length - 1) = lpbegpt
                                    pendpts(pendpts.Length - 1) = lpendpt
                                End If
                            End If

                        ElseIf IsSamePoint(polyls(i1), polyls0(1)) Then
                        ElseIf IsBreakLine(polyls0(0), polyls0(1), polyls(i1)) Then
                            If pbegpts Is Nothing Then
                                ReDim pbegpts(0)
                                ReDim pendpts(0)
                                pbegpts(0) = lpbegpt
                                pendpts(0) = lpendpt
                            Else
                                Dim kl As Integer = 0
                                For kl = 0 To pbegpts.Length - 1
                                    If (IsCrossMax(pbegpts(kl), pendpts(kl), _
                                               lpbegpt, lpendpt, _
                                               ltouchbeg, ltouchend) = True) Then
                                        pbegpts(kl) = ltouchbeg
                                        pendpts(kl) = ltouchend
                                        Exit For
                                    End If
                                Next
                                If (kl > pbegpts.Length - 1) Then
                                    ReDim Preserve pbegpts(pbegpts.Length - 1 + 1)
                                    ReDim Preserve pendpts(pendpts.Length - 1 + 1)
                                    pbegpts(pbegpts.Length - 1) = lpbegpt
                                    pendpts(pendpts.Length - 1) = lpendpt
                                End If
                            End If
                        End If
                    Next

                    ' One output per stored range: reObjParam gets the segment followed by begin
                    ' minus end (e.g. begin 300, end 100 gives 200), and regirderInWall gets a
                    ' separately built copy of the segment.
                    If pbegpts IsNot Nothing Then
                        For i2 = 0 To pbegpts.Length - 1 Step 1
                            reObjParam.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(polyls(i1), polyls(i1 + 1)))
                            reObjParam.Add(pbegpts(i2) - pendpts(i2))
                            regirderInWall.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(polyls(i1), polyls(i1 + 1)))
                        Next
                    End If
                Next
            Else
                ' Arc case: GraphyObj's centre and radius serve both to test where points lie and
                ' to build the output arc pieces.
                Dim origin As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
                Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)
                For i1 = 0 To polyls.Length - 2 Step 1
                    If (IsSamePoint(polyls(i1), polyls(i1 + 1)) = True) Then
                        Continue For
                    End If

                    Dim pbegpts() As Integer = Nothing
                    Dim pendpts() As Integer = Nothing
                    For i = 1 To ObjParam.Count Step 4
                        Dim obj As GraphicsBlock = DirectCast(ObjParam.Item(i), GraphicsBlock)
                        findex = CInt(ObjParam.Item(i + 1))
                        lpbegpt = CInt(ObjParam.Item(i + 2))
                        lpendpt = CInt(ObjParam.Item(i + 3))
                        Dim polyls0() As PointDouble = New PointDouble(1) {}
                        obj.GetBegEndPoint(polyls0(0), polyls0(1))
                        OrderLineArc(polyls0, obj)

                        ' Every record must be an ArcBlock here, since DirectCast throws
                        ' otherwise; its angles are mirrored as 360 minus the angle, as in
                        ' GetSXArea, which swaps start and end.
                        Dim begang As Double = (360 - DirectCast(obj, ArcBlock).EndAng)
                        Dim endang As Double = (360 - DirectCast(obj, ArcBlock).StartAng)

                        ' Same merge rules as the line case, but the on-object test is IsBreakArc
                        ' against GraphyObj's circle limited to this record's angular span.
                        If (IsSamePoint(polyls(i1), polyls0(0)) = True) Then
                            If pbegpts Is Nothing Then
                                ReDim pbegpts(0)
                                ReDim pendpts(0)
                                pbegpts(0) = lpbegpt
                                pendpts(0) = lpendpt
                            Else
                                Dim kl As Integer = 0
                                For kl = 0 To pbegpts.Length - 1
                                    Dim bret As Boolean = IsCrossMax(pbegpts(kl), pendpts(kl), lpbegpt, lpendpt, ltouchbeg, ltouchend)
                                    If (bret = True) Then
                                        pbegpts(kl) = ltouchbeg
                                        pendpts(kl) = ltouchend
                                        Exit For
                                    End If
                                Next
                                If kl > pbegpts.Length - 1 Then
                                    ReDim Preserve pbegpts(pbegpts.Length - 1 + 1)
                                    ReDim Preserve pendpts(pendpts.Length - 1 + 1)
                                    pbegpts(pbegpts.Length - 1) = lpbegpt
                                    pendpts(pendpts.Length - 1) = lpendpt
                                End If
                            End If
                        ElseIf (IsSamePoint(polyls(i1), polyls0(1)) = True) Then
                        ElseIf GraphicsMathLib.ComponentMath.IsBreakArc(origin, radius, begang, endang, polyls(i1)) = True Then
                            If pbegpts Is Nothing Then
                                ReDim pbegpts(0)
                                ReDim pendpts(0)
                                pbegpts(0) = lpbegpt
                                pendpts(0) = lpendpt
                            Else
                                Dim kl As Integer = 0
                                For kl = 0 To pbegpts.Length - 1
                                    Dim bret As Boolean = IsCrossMax(pbegpts(kl), pendpts(kl), lpbegpt, lpendpt, ltouchbeg, ltouchend)
                                    If (bret = True) Then
                                        pbegpts(kl) = ltouchbeg
                                        pendpts(kl) = ltouchend
                                        Exit For
                                    End If
                                Next
                                If kl > pbegpts.Length - 1 Then
                                    ReDim Preserve pbegpts(pbegpts.Length - 1 + 1)
                                    ReDim Preserve pendpts(pendpts.Length - 1 + 1)
                                    pbegpts(pbegpts.Length - 1) = lpbegpt
                                    pendpts(pendpts.Length - 1) = lpendpt
                                End If
                            End If
                        End If

                    Next

                    If pbegpts IsNot Nothing Then
                        For i2 = 0 To pbegpts.Length - 1 Step 1
                            Dim begang As Double = 0
                            Dim endang As Double = 0
                            ' The output arc piece spans the angles of the two segment points on
                            ' GraphyObj, while regirderInWall receives the straight piece between
                            ' the same points.
                            GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(polyls(i1), polyls(i1 + 1), GraphyObj, begang, endang)
                            reObjParam.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy1(origin, radius, begang, endang))
                            reObjParam.Add(pbegpts(i2) - pendpts(i2))
                            regirderInWall.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(polyls(i1), polyls(i1 + 1)))
                        Next
                    End If
                Next
            End If
        End If
    End Sub

    '获取T形梁的主体
    Public Function GetGriderPfid1(ByVal girder As Element, ByRef lfidscol As Collection) As Integer
        ' lfidscol maps an element id string to the representative element of its group; a hit
        ' returns that element's id at once.
        Dim lfid As Integer = girder.Id.IntegerValue
        If lfidscol.Contains(CStr(girder.Id.IntegerValue)) Then
            lfid = DirectCast(lfidscol(CStr(girder.Id.IntegerValue)), Element).Id.IntegerValue
            Return lfid
        Else
            Dim col As New Collection
            ' The group starts with girder under its own id key, so col(1) is girder and the key
            ' check in GetOtherGrider1 keeps it from being added again.
            col.Add(girder, CStr(girder.Id.IntegerValue))
            GetOtherGrider1(girder, col)
            ' A girder with no matching neighbours returns its own id and is not stored in
            ' lfidscol.
            If col.Count = 1 Then Return lfid
            lfid = DirectCast(col(1), Element).Id.IntegerValue

            Dim graphyObj As PolyLineBlock = DirectCast(GetComponentLineGraphy(m_doc, m_app, m_doc.GetElement(New ElementId(lfid))), PolyLineBlock)
            ' Keeps whichever member OrderPoly1 ranks first, starting from girder; for horizontal
            ' beams that is the one whose first point has the smallest X.
            For i = 2 To col.Count

                Dim tmpfid As Integer = DirectCast(col(i), Element).Id.IntegerValue
                Dim tmpGraphyObj As PolyLineBlock = DirectCast(GetComponentLineGraphy(m_doc, m_app, m_doc.GetElement(New ElementId(tmpfid))), PolyLineBlock)
                If OrderPoly1(tmpGraphyObj, graphyObj) = True Then
                    lfid = tmpfid
                    graphyObj = tmpGraphyObj
                End If
            Next

            ' Every member of the group maps to the chosen element, so later calls for any member
            ' return the same id from the cache; entries already present are left as they were.
            For i = 1 To col.Count
                Dim tmpfid As Integer = DirectCast(col(i), Element).Id.IntegerValue
                If lfidscol.Contains(CStr(tmpfid)) = False Then
                    lfidscol.Add(m_doc.GetElement(New ElementId(lfid)), CStr(tmpfid))
                End If
            Next
            Return lfid
        End If
    End Function
    Private Function OrderPoly1(ByVal obj As PolyLineBlock, ByVal tempobj As PolyLineBlock) As Boolean
        ''默认水平或者垂直方向

        Dim lAng As Double = GetLineAngle(obj.ps(0), obj.ps(1))

        ' Lines within 1 degree of 90 or 270 count as vertical and compare by Y, all others by X.
        ' Returns True when obj's first point lies below or left of tempobj's first point, or of
        ' its second point when the first points coincide; e.g. horizontal obj from X 100 against
        ' tempobj from X 500 gives True.
        If Abs(lAng - 90) < 1 OrElse Abs(lAng - 270) < 1 Then
            If IsSamePoint(obj.ps(0), tempobj.ps(0)) = False Then
                If obj.ps(0).Y < tempobj.ps(0).Y Then
                    Return True
                Else : Return False

                End If
            Else
                If obj.ps(0).Y < tempobj.ps(1).Y Then
                    Return True
                Else : Return False

                End If
            End If
        Else
            If IsSamePoint(obj.ps(0), tempobj.ps(0)) = False Then
                If obj.ps(0).X < tempobj.ps(0).X Then
                    Return True
                Else : Return False
                End If
            Else
                If obj.ps(0).X < tempobj.ps(1).X Then
                    Return True
                Else : Return False
                End If
            End If
        End If
    End Function

    Private Sub GetOtherGrider1(ByVal girder As Element, ByRef col As Collection)
        Dim girderObj As GraphicsBlock = Nothing
        ' Walks neighbours depth first: each qualifying neighbour is added to col and then
        ' searched in turn, and the id key check stops any element being visited twice, which ends
        ' the recursion. It stops early when girder has no graphic, is not a polyline, has no
        ' intersecting elements or has no class name.
        girderObj = GetComponentLineGraphy(m_doc, m_app, girder)

        If Not girderObj Is Nothing Then
            If TypeOf girderObj Is PolyLineBlock Then
                Dim height As Integer
                Dim thickness As Integer
                GetGriderHeight(m_doc, girder, 0, height, Nothing)

                Dim colall As List(Of Element) = Intersect.GetAllIntersectElemInBox(m_doc, girder, False, False, False)
                If (colall Is Nothing) OrElse colall.Count = 0 Then Exit Sub
                Dim typeName As String = ""
                Dim fullname As String = ""
                If GetGriderCptclass1(girder, typeName, fullname) = False Then Exit Sub
                Dim tmpGraphy As GraphicsBlock = Nothing
                Dim otherCptname As String = ""
                Dim otherfullCptname As String = ""
                For i = 0 To colall.Count - 1

                    Dim tmpFullName As String = GetComponentClassName(colall(i), m_doc, "CPT_FullName")
                    ' Only elements whose CPT_FullName is one of these five classes are
                    ' considered, and they must also share girder's element name and full name.
                    If tmpFullName = "板式楼梯" OrElse tmpFullName = "平台板" OrElse _
                        tmpFullName = "横梁" OrElse tmpFullName = "边梁" OrElse tmpFullName = "框架柱" Then
                        tmpGraphy = GetComponentLineGraphy(m_doc, m_app, colall(i))
                        If (tmpGraphy IsNot Nothing) AndAlso TypeOf tmpGraphy Is PolyLineBlock AndAlso GetGriderCptclass1(colall(i), otherCptname, otherfullCptname) Then
                            If typeName = otherCptname AndAlso fullname = otherfullCptname Then
                                GetGriderHeight(m_doc, colall(i), 0, thickness, Nothing)
                                ' The allowed gap is the mean of the two heights; e.g. 601 and 400
                                ' give 500.5, which CInt rounds to the even 500, so ends up to 505
                                ' apart still join.
                                If (IsSameGrider1(DirectCast(girderObj, PolyLineBlock), DirectCast(tmpGraphy, PolyLineBlock), CInt((height + thickness) / 2))) Then
                                    If col.Contains(CStr(colall(i).Id.IntegerValue)) = False Then
                                        col.Add(colall(i), CStr(colall(i).Id.IntegerValue))
                                        GetOtherGrider1(colall(i), col)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only parallel lines can match. They match when any end points coincide, or when one of the
    ''' four obj-to-tempobj end point pairings passes IsLineChLine against obj's line and is no
    ''' longer than width plus 5.
    ''' </summary>
    Private Function IsSameGrider1(ByVal obj As PolyLineBlock, ByVal tempobj As PolyLineBlock, ByVal width As Integer) As Boolean
        ''判断是否在同一边梁上
        If IsParallel(obj.ps(0), obj.ps(1), tempobj.ps(0), tempobj.ps(1)) Then
            ''平行
            If IsSamePoint(obj.ps(0), tempobj.ps(0)) _
                OrElse IsSamePoint(obj.ps(0), tempobj.ps(1)) _
                OrElse IsSamePoint(obj.ps(1), tempobj.ps(0)) _
                OrElse IsSamePoint(obj.ps(1), tempobj.ps(1)) Then
                Return True
            Else

                If IsLineChLine(obj.ps(0), tempobj.ps(0), obj.ps(0), obj.ps(1)) Then
                    If CalcDistance(obj.ps(0), tempobj.ps(0)) <= width + 5 Then
                        Return True
                    End If
                End If

                If IsLineChLine(obj.ps(0), tempobj.ps(1), obj.ps(0), obj.ps(1)) Then
                    If CalcDistance(obj.ps(0), tempobj.ps(1)) <= width + 5 Then
                        Return True
                    End If
                End If


                If IsLineChLine(obj.ps(1), tempobj.ps(0), obj.ps(0), obj.ps(1)) Then
                    If CalcDistance(obj.ps(1), tempobj.ps(0)) <= width + 5 Then
                        Return True
                    End If
                End If

                If IsLineChLine(obj.ps(1), tempobj.ps(1), obj.ps(0), obj.ps(1)) Then
                    If CalcDistance(obj.ps(1), tempobj.ps(1)) <= width + 5 Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Callers receive the element Name in their typeName variable and the CPT_FullName class in
    ''' fullname. Returns False for a null element or an empty class name, leaving the strings
    ''' partly set.
    ''' </summary>
    Private Function GetGriderCptclass1(ByVal girder As Element, ByRef name As String, ByRef typename As String) As Boolean
        If girder Is Nothing Then Return False
        name = girder.Name
        typename = GetComponentClassName(girder, m_doc, "CPT_FullName")
        If typename Is Nothing OrElse typename = "" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Overridable with an empty body, so in this class Values and Formulas come back as passed;
    ''' subclasses may override it to fill them.
    ''' </summary>
    Public Overridable Sub CalcCountItemValue(ByVal calcountItem As Collection, _
                                              ByRef Values As Collection, _
                                              ByRef Formulas As Collection)

    End Sub
    '获取结算值
    Public Sub GetFormulaResult(ByVal rule As Collection, Values As Collection, Formulas As Collection, ByRef formula As String, ByRef result As Double)
    End Sub
End Class
