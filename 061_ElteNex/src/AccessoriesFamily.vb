' Measures a pipe fitting in a Revit model against one connected pipe, producing a length in
' millimetres, a centre point and a reference line for that pipe. The constructor caches the
' fitting's endpoints and its AccessoriesType. CalceAccessoriesLength then dispatches on that type
' to one private routine (Cap, BendAccess, Transition, There, Cross, Lateral, HYDAC or Junction).
' Each routine writes the shared fields _Length, _CentrePoint and, in some cases, _AppendLine and
' _RadianLength. Geometry is read in Revit's internal feet and converted with the 304.8 factor, so
' the properties are only meaningful after CalceAccessoriesLength has run, and a later call
' overwrites them.
Imports Autodesk.Revit.DB
Imports PeltaTia
Imports PeltaTia.PipeElemCommonClass
Imports RaldaZa.AzRevitBase.Common
Imports System.Math

''' <summary>
''' Fitting wrapper whose measurement state is filled lazily, per pipe, by CalceAccessoriesLength
''' rather than in the constructor.
''' </summary>
Friend Class AccessoriesFamily
    Inherits BasicsFamily
    Implements IAccessoriesBaseFamily
    ''' <summary>
    ''' Set by the measuring routines and never reset by CalceAccessoriesLength, so a routine that
    ''' does not assign it leaves the previous value.
    ''' </summary>
    Private _CentrePoint As XYZ = Nothing '中心点
    ''' <summary>
    ''' Holds millimetres after any routine has run; stays 0 until then.
    ''' </summary>
    Private _Length As Double = 0
    ''' <summary>
    ''' Length in millimetres of the single arc in a bend's geometry, or 0; only BendAccess sets it.
    ''' </summary>
    Private _RadianLength As Double = 0
    Private _Endpoints As IList(Of XYZ)
    ''' <summary>
    ''' May differ from the value CalceAccessoriesLength returns: Transition, HYDAC and Junction
    ''' store the full span here but return half of it.
    ''' </summary>
    Friend Overrides ReadOnly Property Length As Double
        Get
            Return _Length
        End Get
    End Property
    ''' <summary>
    ''' Points taken from the base class are kept only when at least one other base endpoint differs
    ''' from them, and duplicates are dropped. The constructor already fills _Endpoints, so this
    ''' merge only runs when that left it Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Endpoints As IList(Of XYZ)
        Get
            If (_Endpoints Is Nothing) Then
                Dim tpts As New List(Of XYZ)
                For Each nx In MyBase.Endpoints
                    For j = 0 To MyBase.Endpoints.Count - 1
                        If Not PointLineClass.IsXYZIdentical(nx, MyBase.Endpoints.Item(j)) Then
                            ' A lone point, or a set of points that all coincide, yields an empty
                            ' list.
                            If Not tpts.Any(Function(x) PointLineClass.IsXYZIdentical(nx, x)) Then tpts.Add(nx)
                        End If
                    Next
                Next
                _Endpoints = tpts
            End If
            Return _Endpoints
        End Get
    End Property
    Friend ReadOnly Property RadianLength As Double
        Get
            Return _RadianLength
        End Get
    End Property
    Friend Property SubAccessoriesType As SubAccessoriesType = SubAccessoriesType.通用
    Private _AccessType As AccessoriesType = AccessoriesType.其它
    ''' <summary>
    ''' Public field that the AppendLine property mirrors; BendAccess, Transition, Lateral and HYDAC
    ''' set it to the pipe's line model, the other routines leave it untouched.
    ''' </summary>
    Public Property _AppendLine As Line = Nothing
    Public Sub New(elem As Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
        _Endpoints = GetElementXYZ(elem)
        _AccessType = DecideAccessType(elem)
    End Sub


    ''' <summary>
    ''' Maps the CtpType text to AccessoriesType.阀门 on an exact match and to AccessoriesType.其它
    ''' otherwise.
    ''' </summary>
    Private Function GetTypeByCptType() As AccessoriesType
        Dim r = AccessoriesType.其它
        Select Case CtpType
            Case "阀门"
                r = AccessoriesType.阀门
        End Select
        Return r
    End Function
    Public ReadOnly Property AccessType As AccessoriesType Implements IAccessoriesBaseFamily.AccessType
        Get
            Return _AccessType
        End Get
    End Property
    Public ReadOnly Property CentrePoint As XYZ Implements IAccessoriesBaseFamily.CentrePoint
        Get
            Return _CentrePoint
        End Get
    End Property
    Public ReadOnly Property AppendLine As Line Implements IAccessoriesBaseFamily.AppendLine
        Get
            Return _AppendLine
        End Get
    End Property
    ''' <summary>
    ''' Types without a case, such as AccessoriesType.其它, return 0. Any exception inside a routine
    ''' is swallowed and also yields 0, but fields the routine assigned before failing keep their
    ''' new values.
    ''' </summary>
    Friend Function CalceAccessoriesLength(pipeElem As BasicsFamily) As Double
        Dim Length As Double = 0
        Try
            Select Case AccessType
                Case AccessoriesType.弯头
                    Length = BendAccess(pipeElem)
                Case AccessoriesType.大小头, AccessoriesType.过渡件
                    Length = Transition(pipeElem)
                Case AccessoriesType.三通
                    Length = There(pipeElem)
                Case AccessoriesType.四通
                    Length = Cross(pipeElem)
                Case AccessoriesType.侧接头
                    Length = Lateral(pipeElem)
                Case AccessoriesType.阀门
                    Length = HYDAC(pipeElem)
                Case AccessoriesType.直管
                    Length = Junction(pipeElem)
                Case AccessoriesType.管帽
                    Length = Cap(pipeElem)
            End Select
        Catch ex As Exception

        End Try

        Return Length
    End Function
    ''' <summary>
    ''' Prefers the family's bm_L2 parameter, converted from feet to millimetres. Only without it
    ''' does the routine measure geometry, and then only for a cap joined to exactly one element.
    ''' </summary>
    Private Function Cap(pipeElem As BasicsFamily) As Double
        Dim param As Parameter = CurrElement.LookupParameter(bm_L2)
        If param IsNot Nothing Then
            _Length = param.AsDouble * 304.8
            Return _Length
        End If
        ' With zero or several connections, or when no baseCurve is built, the current _Length is
        ' returned unchanged.
        If ConnectingElements.Count = 1 Then
            Dim baseCurve As Curve
            Dim cp As XYZ
            ' Only the first connected element with a curve location is used; its two end points
            ' become the axis that is extended into the cap body.
            For Each tp In ConnectingElements
                If TypeOf tp.Location Is LocationCurve Then
                    Dim sampdic = GetElementXYZ(tp)
                    cp = SamePointXYZ(Endpoints(0), sampdic, 0.0001)
                    If sampdic.Count = 2 Then
                        baseCurve = Line.CreateBound(sampdic(0), sampdic(1))
                    End If
                    Exit For
                End If
            Next

            If baseCurve IsNot Nothing Then
                ' The extended axis is intersected with each face of this element's own instance
                ' geometry to find how far the body reaches from the connection point.
                Dim extensionline = GeometryCommon.ExtendCurve1(baseCurve, 600, 2)
                Dim surfaceList = GeometryCommon.GetInstanceGeometry_Face(CurrElement)
                If cp Is Nothing Then cp = Endpoints(0)
                For Each surface In surfaceList
                    Dim p = extensionline.IntersectionFaceSinlgePt(surface)
                    ' cp falls back to Endpoints(0) when no connected end lies within 0.0001 ft
                    ' of it. The farthest face hit is kept in feet and converted to
                    ' millimetres once, after the loop.
                    If p IsNot Nothing AndAlso cp.DistanceTo(p) > _Length Then
                        _Length = cp.DistanceTo(p)
                    End If
                Next
                _Length *= 304.8
            End If
        End If
        Return _Length
    End Function
    Private Function BendAccess(pipeElem As BasicsFamily) As Double
        Dim Len As Double = 0
        ' A bend needs one or two connections and at least two distinct endpoints; otherwise it
        ' contributes 0 and no field is changed.
        If ConnectingElements.Count = 0 OrElse ConnectingElements.Count > 2 OrElse Endpoints.Count <= 1 Then Return Len
        _AppendLine = PipeElemCommonClass.GetLineModel(pipeElem.CurrElement)
        If ConnectingElements.Count = 2 AndAlso _AppendLine IsNot Nothing Then
            Dim l1 = TryCast(ConnectingElements.Item(0).Location, LocationCurve)
            Dim l2 = TryCast(ConnectingElements.Item(1).Location, LocationCurve)
            If l1 IsNot Nothing AndAlso l2 IsNot Nothing Then
                ' The two connected curves are extended until they meet; that meeting point is the
                ' bend's corner.
                Dim crossPt = PointLineClass.GetCurveExtendIntersectionPoint(l1.Curve, l2.Curve) '求出相连管线向量的交点
                If crossPt IsNot Nothing Then
                    _CentrePoint = crossPt
                    Dim disCom = _AppendLine.Distance(crossPt)
                    ' Doubles the distance from the corner to the pipe's line model. For example,
                    ' a corner 0.5 ft off the pipe line gives 0.5 * 304.8 * 2 = 304.8 mm.
                    Len = disCom * 304.8 * 2
                End If
            End If
        End If
        ' For the AccessoriesType.乙字弯头 subtype, any corner result is replaced: the length is the
        ' sum of all line pieces in the instance geometry, and the centre is the midpoint of the
        ' longest piece.
        If Me.SubAccessoriesType = SubAccessoriesType.乙字弯头 Then
            Len = 0
            Dim ls = GeometryCommon.GetLineFromInstance(CurrElement, True)
            Dim longLine As Line = Nothing
            For Each ln In ls
                If longLine Is Nothing OrElse longLine.Length < ln.Length Then
                    longLine = ln
                End If
                Len += ln.Length * 304.8
            Next
            _CentrePoint = longLine.Evaluate(0.5, True)
        End If
        ' Fallback used when neither path set a centre, for example with a single connection or
        ' with connected elements that are not curve-based.
        If _CentrePoint Is Nothing Then
            Len = BendConntectOnePipe(CurrElement, pipeElem.CurrElement, pipeElem.CurrElement.Category.Id.IntegerValue) * 2
        End If
        _Length = Len
        _RadianLength = GetRadianLength(CurrElement, pipeElem.CurrElement.Category.Id.IntegerValue)
        Dim xyzs = GetElementXYZ(pipeElem.CurrElement)
        ' Finds the fitting endpoint that lies within 0.01 ft of one of the pipe's two ends.
        Dim eqWhat = SamePointXYZ(Endpoints.ToList, xyzs, 1 / 100)
        Dim lenPoint = xyzs(0)
        If eqWhat IsNot Nothing Then
            ' Only when the fitting touches the pipe's first end is the centre moved: it is placed
            ' Len (converted back to feet) from the pipe's second end, toward the first end. A
            ' fitting at the second end keeps the centre found above.
            If eqWhat.DistanceTo(xyzs(0)) < eqWhat.DistanceTo(xyzs(1)) Then
                eqWhat = xyzs(1)
                _CentrePoint = GetExpendPt(eqWhat, lenPoint - eqWhat, Len / 304.8)
            End If
        End If
        Return Len
    End Function
    ''' <summary>
    ''' The span between the first two endpoints is stored in full, and half of it is returned. For
    ''' example, endpoints 1 ft apart store 304.8 mm and return 152.4 mm.
    ''' </summary>
    Private Function Transition(pipeElem As BasicsFamily) As Double
        Dim Len As Double = 0
        If ConnectingElements.Count = 0 OrElse ConnectingElements.Count > 2 OrElse Endpoints.Count <= 1 Then Return Len
        _Length = Endpoints(0).DistanceTo(Endpoints(1)) * 304.8

        Dim tmpLine As Line = Line.CreateBound(Endpoints.Item(0), Endpoints.Item(1))
        _CentrePoint = tmpLine.Evaluate(0.5, True)
        Len = _Length / 2
        _AppendLine = PipeElemCommonClass.GetLineModel(pipeElem.CurrElement)
        Return Len
    End Function

    ''' <summary>
    ''' Unlike the other two-ended routines, this one does not check Endpoints.Count, so it needs at
    ''' least two fitting endpoints and two pipe endpoints for the lines to be built.
    ''' </summary>
    Private Function Lateral(pipeElem As BasicsFamily) As Double
        Dim Len As Double = 0
        If ConnectingElements.Count = 0 OrElse ConnectingElements.Count > 2 Then
            Return Len
        End If
        Dim ln = Line.CreateBound(Endpoints(0), Endpoints(1))
        Dim l2 = Line.CreateBound(pipeElem.Endpoints(0), pipeElem.Endpoints(1))
        Dim l1pt As XYZ, l2pt As XYZ
        ' The nearby points between the pipe line and the fitting's chord come back through the
        ' ByRef arguments; l2pt is then projected with LineVerticalPt, and the length runs from
        ' l1pt to that projection.
        PointLineClass.LineNearbyPt(l2, ln, False, l1pt, l2pt)
        Dim pts = PointLineClass.LineVerticalPt(l2, l2pt)
        _Length = l1pt.DistanceTo(pts.Item1) * 304.8
        _CentrePoint = ln.Evaluate(0.5, True)
        Len = _Length
        _AppendLine = PipeElemCommonClass.GetLineModel(pipeElem.CurrElement)
        Return Len
    End Function
    ''' <summary>
    ''' Same measurement as Transition: the full endpoint span goes into _Length, half is returned,
    ''' and the centre is the chord midpoint.
    ''' </summary>
    Private Function HYDAC(pipeElem As BasicsFamily) As Double
        Dim Len As Double = 0
        If ConnectingElements.Count = 0 OrElse ConnectingElements.Count > 2 OrElse Endpoints.Count <= 1 Then Return Len
        _Length = Endpoints(0).DistanceTo(Endpoints(1)) * 304.8
        Dim tmpLine As Line = Line.CreateBound(Endpoints.Item(0), Endpoints.Item(1))
        _CentrePoint = tmpLine.Evaluate(0.5, True)
        Len = _Length / 2
        _AppendLine = PipeElemCommonClass.GetLineModel(pipeElem.CurrElement)
        Return Len
    End Function
    ''' <summary>
    ''' Same span and midpoint as Transition, but _AppendLine is not updated.
    ''' </summary>
    Private Function Junction(pipeElem As BasicsFamily) As Double
        Dim Len As Double = 0
        If ConnectingElements.Count = 0 OrElse ConnectingElements.Count > 2 OrElse Endpoints.Count <= 1 Then Return Len
        _Length = Endpoints(0).DistanceTo(Endpoints(1)) * 304.8
        Dim tmpLine As Line = Line.CreateBound(Endpoints.Item(0), Endpoints.Item(1))
        _CentrePoint = tmpLine.Evaluate(0.5, True)
        Len = _Length / 2
        Return Len
    End Function
    ''' <summary>
    ''' Handles one to three connections. The circle branch below does not return, so a GetConetLine
    ''' result further down replaces its length and centre when one is found.
    ''' </summary>
    Private Function There(pipeElem As BasicsFamily) As Double
        Dim Len As Double = 0
        If ConnectingElements.Count > 0 AndAlso ConnectingElements.Count < 4 Then
            If Endpoints.Count = 3 Then
                ' The three connector points are taken to lie on a circle around the junction. For
                ' example, points at (1,0,0), (-1,0,0) and (0,1,0) ft give centre (0,0,0) and
                ' 304.8 mm.
                Dim tmpArc As Arc = Arc.Create(Endpoints(0), Endpoints(1), Endpoints(2))
                _CentrePoint = tmpArc.Center
                Len = tmpArc.Radius * 304.8
            ElseIf ConnectingElements.Count = 3 AndAlso Endpoints.Count = 2 Then
                Dim points = GetElemPtSort(CurrElement)
                Dim dic = New Dictionary(Of XYZ, List(Of Integer))
                Dim iList As List(Of Integer)
                For Each ept In Endpoints
                    If dic.ContainsKey(ept) Then
                        iList = dic.Item(ept)
                    Else
                        iList = New List(Of Integer)
                        dic.Add(ept, iList)
                    End If
                    For Each ep In points
                        If IsIdenticalXYZ(ept, ep.ElemPoint, 0.0001) Then
                            iList.Add(ep.Elem.Id.IntegerValue)
                        End If
                    Next
                Next
                If dic.Count = 2 Then
                    For Each kv In dic
                        If kv.Value.Contains(pipeElem.CurrElement.Id.IntegerValue) Then
                            ' If the pipe sits alone on its connector it is credited with the
                            ' whole span between the two endpoints; if it shares the connector it
                            ' gets 0.
                            If kv.Value.Count = 1 Then
                                Len = Endpoints(0).DistanceTo(Endpoints(1)) * 304.8
                                Exit For
                            ElseIf kv.Value.Count = 2 Then
                                Len = 0
                                Exit For
                            End If
                        End If
                    Next
                    ' Returns here even when the pipe id is found under no key, which leaves Len
                    ' at 0.
                    Return Len
                End If
            End If
            ' Sorting by descending id fixes the order in which GetConetLine visits the
            ' neighbours.
            Dim srtList = ConnectingElements.OrderByDescending(Function(x) x.Id.IntegerValue).ToList()
            If ConnectingElements.Count = 2 Then
                Dim lc1 = TryCast(ConnectingElements.Item(0).Location, LocationCurve)
                Dim lc2 = TryCast(ConnectingElements.Item(1).Location, LocationCurve)
                If lc1 IsNot Nothing AndAlso lc2 IsNot Nothing Then
                    ' With only two connections, the centre line is tried only when IsLineVertical
                    ' accepts the two curves with a 0.1 tolerance.
                    If IsLineVertical(lc1, lc2, 0.1) Then
                        Dim pt As XYZ = Nothing
                        Dim aLine As Line = GetConetLine(srtList, pipeElem.CurrElement, pt)
                        If aLine IsNot Nothing Then
                            _CentrePoint = pt
                            Len = aLine.Length * 304.8
                        End If
                    End If
                End If
            ElseIf ConnectingElements.Count = 3 Then
                Dim pt As XYZ = Nothing
                Dim aLine As Line = GetConetLine(srtList, pipeElem.CurrElement, pt)
                If aLine IsNot Nothing Then
                    _CentrePoint = pt
                    Len = aLine.Length * 304.8
                End If
            End If
        End If
        _Length = Len
        Return _Length
    End Function

    ''' <summary>
    ''' Four-way version of There. The circle through the first three endpoints gives the radius
    ''' when all four are distinct; a later GetConetLine result replaces it.
    ''' </summary>
    Private Function Cross(pipeElem As BasicsFamily) As Double
        Dim Len As Double = 0
        If ConnectingElements.Count > 0 AndAlso ConnectingElements.Count < 5 Then
            If Endpoints.Count = 4 Then
                Dim tmpArc As Arc = Arc.Create(Endpoints(0), Endpoints(1), Endpoints(2))
                _CentrePoint = tmpArc.Center
                Len = tmpArc.Radius * 304.8
            ElseIf ConnectingElements.Count = 4 AndAlso Endpoints.Count = 3 Then
                Dim points = GetElemPtSort(CurrElement)
                Dim dic = New Dictionary(Of XYZ, List(Of Integer))
                Dim iList As List(Of Integer)
                For Each ept In Endpoints
                    If dic.ContainsKey(ept) Then
                        iList = dic.Item(ept)
                    Else
                        iList = New List(Of Integer)
                        dic.Add(ept, iList)
                    End If
                    For Each ep In points
                        If IsIdenticalXYZ(ept, ep.ElemPoint, 0.0001) Then
                            iList.Add(ep.Elem.Id.IntegerValue)
                        End If
                    Next
                Next
                If dic.Count = 3 Then
                    If dic.Any(Function(x) x.Value.Count > 1) Then
                        ' The first shared connector is the reference: a pipe alone on another
                        ' connector gets its distance to that point, while a pipe on the shared
                        ' connector gets 0.
                        Dim basePt = dic.First(Function(x) x.Value.Count > 1).Key
                        For Each kv In dic
                            If kv.Value.Contains(pipeElem.CurrElement.Id.IntegerValue) Then
                                If kv.Value.Count = 1 Then
                                    Len = kv.Key.DistanceTo(basePt) * 304.8
                                    Exit For
                                ElseIf kv.Value.Count = 2 Then
                                    Len = 0
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    Return Len
                End If
            End If
            Dim srtList = ConnectingElements.OrderByDescending(Function(x) x.Id.IntegerValue).ToList()
            If ConnectingElements.Count = 2 Then
                Dim lc1 = TryCast(ConnectingElements.Item(0).Location, LocationCurve)
                Dim lc2 = TryCast(ConnectingElements.Item(1).Location, LocationCurve)
                If lc1 IsNot Nothing AndAlso lc2 IsNot Nothing Then
                    If IsLineVertical(lc1, lc2, 0.1) Then
                        Dim pt As XYZ = Nothing
                        Dim aLine As Line = GetConetLine(srtList, pipeElem.CurrElement, pt)
                        If aLine IsNot Nothing Then
                            _CentrePoint = pt
                            Len = aLine.Length * 304.8
                        End If
                    End If
                End If
            ElseIf ConnectingElements.Count = 3 OrElse ConnectingElements.Count = 4 Then
                Dim pt As XYZ = Nothing
                Dim aLine As Line = GetConetLine(srtList, pipeElem.CurrElement, pt)
                If aLine IsNot Nothing Then
                    _CentrePoint = pt
                    Len = aLine.Length * 304.8
                End If
            End If
        End If
        _Length = Len
        Return Len
    End Function
    ''' <summary>
    ''' Builds an axis line for each neighbour, keeps those that share an end with this fitting
    ''' within 0.01 ft, and intersects them through WithThePlaneLine using the fitting's first three
    ''' points. The result runs from connectElem's shared end to that intersection, which is
    ''' returned through tempXyz.
    ''' </summary>
    Private Function GetConetLine(elemList As List(Of Element), connectElem As Element, ByRef tempXyz As XYZ) As Line
        Dim lineList As New List(Of Line)
        Dim xyzs = GetElementXYZ(CurrElement)
        Dim neptList As New List(Of XYZLine)
        For Each elem In elemList
            Dim vline As Line = Nothing
            Dim alist As New List(Of XYZ)
            ' Point-located neighbours count only when they are of type AccessoriesType.大小头. Their
            ' axis is taken from a parallel line to their first curve-located connector, or from
            ' their own two points.
            If IsLocationPoint(elem) Then
                If DecideAccessType(elem) <> AccessoriesType.大小头 Then
                    Continue For
                End If
                Dim conns = ConnectorElements(elem, Nothing)
                Dim conecur As List(Of Element) = New List(Of Element)
                For Each cn In conns
                    If IsLocationCurve(cn) Then
                        conecur.Add(cn)
                    End If
                Next
                If conecur.Count > 0 Then
                    Dim ell = conecur.FirstOrDefault
                    vline = GeometryParallelLine(elem, ell)
                Else
                    alist = GetElementXYZ(elem)
                    If alist.Count = 1 Then Continue For
                    If alist.Count = 2 Then
                        vline = Line.CreateBound(alist(0), alist(1))
                    End If
                End If
            Else
                vline = GetLineModel(elem)
            End If
            ' A neighbour without an axis ends the whole scan, so neighbours after it in the
            ' sorted list are never considered.
            If vline Is Nothing Then Exit For
            alist.Add(vline.GetEndPoint(0))
            alist.Add(vline.GetEndPoint(1))
            Dim nept = New XYZLine
            nept.LineModel = vline
            nept.Elem = elem
            nept.SamePoint = PipeElemCommonClass.SamePointXYZ(xyzs, alist, 1 / 100)
            If vline IsNot Nothing And nept.SamePoint IsNot Nothing Then
                lineList.Add(nept.LineModel)
                neptList.Add(nept)
            End If
        Next
        ' At least three kept lines are required; with fewer, tempXyz keeps the value passed in.
        If neptList.Count > 2 Then
            tempXyz = PipeElemCommonClass.WithThePlaneLine(xyzs(0), xyzs(1), xyzs(2), lineList)
        End If
        Dim resultLine As Line = Nothing
        If tempXyz IsNot Nothing Then
            Try
                ' If connectElem is not among the kept neighbours, First throws, the error is
                ' caught, and Nothing is returned.
                Dim minneptList = neptList.First(Function(x) x.Elem.Id.IntegerValue = connectElem.Id.IntegerValue)
                resultLine = Line.CreateBound(minneptList.SamePoint, tempXyz)
            Catch ex As Exception

            End Try
        End If
        Return resultLine
    End Function
    ''' <summary>
    ''' Half-length estimate for a bend with one usable connection. It uses the connected pipe's own
    ''' curve when its category matches, or its line model when IsExtensionType returns 5. Otherwise
    ''' it falls back to the fitting's inner-diameter parameter paired with either its wall
    ''' thickness or half its line length.
    ''' </summary>
    Private Function BendConntectOnePipe(elem As Element, zgElem As Element, whereBuiltInCategory As BuiltInCategory) As Double
        Dim dline = PipeElemCommonClass.GetLineModel(elem)
        Dim Len As Double = 0
        ' The caller passes the pipe's own category, so this branch applies whenever the pipe is
        ' curve-located and the fitting has a line model.
        If dline IsNot Nothing AndAlso zgElem.Category.Id.IntegerValue = whereBuiltInCategory AndAlso TypeOf zgElem.Location Is LocationCurve Then
            Dim lPipeLine = TryCast(zgElem.Location, LocationCurve)
            Dim linejp As Line = lPipeLine.Curve
            Len = PipeElemCommonClass.PJYCLength(dline, linejp)
        ElseIf dline IsNot Nothing AndAlso PipeElemCommonClass.IsExtensionType(zgElem) = 5 Then
            Dim model = PipeElemCommonClass.GetLineModel(zgElem)
            If model IsNot Nothing Then Len = PipeElemCommonClass.PJYCLength(dline, model)
        Else
            Dim result As Double = 0
            Dim dilamPareme = elem.LookupParameter(bm_设计内径直径)
            Dim thickgeparame = elem.LookupParameter(bm_设计壁厚)
            If dilamPareme IsNot Nothing AndAlso thickgeparame IsNot Nothing Then
                result = PipeElemCommonClass.CosArcLength(dilamPareme.AsDouble / 2, thickgeparame.AsDouble)
            ElseIf dilamPareme IsNot Nothing AndAlso dline IsNot Nothing Then
                result = PipeElemCommonClass.CosArcLength(dilamPareme.AsDouble / 2, dline.Length / 2)
            End If
            Len = result
        End If
        Return Len
    End Function
    ''' <summary>
    ''' Returns the length of the arc only when the instance geometry holds exactly one arc; zero or
    ''' several arcs give 0.
    ''' </summary>
    Private Function GetRadianLength(elem As Element, whereBuiltInCategory As BuiltInCategory) As Double
        Dim ars = GeometryCommon.GetArcFromInstance(elem)
        If ars IsNot Nothing AndAlso ars.Count = 1 Then
            Return ars.Item(0).Length * 304.8

        End If
        Return 0
    End Function

    ''' <summary>
    ''' True only for the five combined AccessoriesType.大小头和… values listed; derived classes may
    ''' widen the set.
    ''' </summary>
    Friend Overridable Function IsTransitionConnectOther(acceType As AccessoriesType) As Boolean
        Dim types = {AccessoriesType.大小头和三通, AccessoriesType.大小头和四通, AccessoriesType.大小头和弯头, AccessoriesType.大小头和直管, AccessoriesType.大小头和阀门}
        Return types.Contains(acceType)
    End Function
    ''' <summary>
    ''' True only for AccessoriesType.大小头 itself.
    ''' </summary>
    Friend Function IsCanConnectOther(acceType As AccessoriesType) As Boolean
        Dim types = {AccessoriesType.大小头}
        Return types.Contains(acceType)
    End Function

End Class
