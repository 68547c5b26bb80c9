' Collects point sequences that the tracing routines report as closed areas, working over a
' network of linked line endpoints held in shared class state, and returns them as point
' collections. DataPs holds the links, each with two endpoint records and Left/Right flags. The
' public methods walk these links, call the side tracers on each unflagged side, and gather the
' results in the parallel arrays BackPs and ReBackPs. Callers then receive either every sequence
' of three or more points, or the smallest one that survives a filter against a given point. Links
' must be built first, for example by FindAllLineByfids, and ReSetData clears the side flags so a
' later search can visit every link again.
Imports CadLib
Partial Public Class CloseClass
    ''' <summary>
    ''' Moves the far end of each angle record at cPt that belongs to edge oldIndex over to newpt
    ''' and newIndex. It then files the updated record under both cPt and newpt and recomputes its
    ''' direction d. For a polyline, d is the bearing from cPt to newpt; for any other object, d is
    ''' a tangent slope on a circle taken from the object's bounding rectangle. Nothing happens when
    ''' cPt is not in AllPs.
    ''' </summary>
    Private Sub UpLinkPs(ByVal Cadobj As CadCore, ByVal newIndex As Integer, ByVal cPt As PointDouble, ByVal oldIndex As Integer, ByVal newpt As PointDouble)
        Dim index As Integer = AllPsIndexOf(AllPs, cPt)
        If index = -1 Then Exit Sub
        Dim removeIndex() As Integer = Nothing
        Dim AngleRec As New Angle
        ' The upper bound is read once, so records appended to this same list during the loop are
        ' not revisited; the collection is 1-based.
        For k As Integer = 1 To LinkPsAngle(index).Count
            AngleRec = LinkPsAngle(index).Item(k)
            ' Whichever endpoint lies at cPt stays put, the other end becomes newpt, and both ends
            ' take the new index.
            If AngleRec.Index = oldIndex Then
                If IsSamePoint(AngleRec.LinePs1.Pt, cPt) Then
                    AngleRec.LinePs2.Pt = newpt
                    AngleRec.LinePs2.Index = newIndex
                    AngleRec.LinePs1.Index = newIndex
                    AngleRec.Index = newIndex
                ElseIf IsSamePoint(AngleRec.LinePs2.Pt, cPt) Then
                    AngleRec.LinePs1.Pt = newpt
                    AngleRec.LinePs1.Index = newIndex
                    AngleRec.LinePs2.Index = newIndex
                    AngleRec.Index = newIndex
                Else
                    ' A record with the right index but no end at cPt is left alone and is not
                    ' queued for removal.
                    Continue For
                End If
                ' Position k is remembered so the old record can be dropped after the loop;
                ' removing it now would shift the positions still to be visited, while appends
                ' only add positions past the original count.
                If removeIndex Is Nothing Then
                    ReDim removeIndex(0)
                Else
                    ReDim Preserve removeIndex(removeIndex.Length)
                End If
                removeIndex(removeIndex.Length - 1) = k
                LinkPsAngle(index).Add(AngleRec)
                ' Position of newpt in AllPs, which selects the angle list that receives the
                ' second copy.
                Dim PsIndex As Integer = AllPsIndexOf(AllPs, newpt)
                Dim LineObj As GraphicsBlock = Cadobj.GetObjValue(AngleRec.LinePs1.fno, AngleRec.LinePs1.fid)
                If TypeOf LineObj Is PolyLineBlock Then
                    AngleRec.d = GetLineAngle(cPt, newpt)
                Else
                    ' The tangent is evaluated at the midpoint of the begin and end angles, (d1 +
                    ' d2) / 2, on a circle whose centre and radius come from the bounding
                    ' rectangle.
                    Dim oPt As PointDouble = GetOriginPtByMbr(LineObj.DblMbr)
                    Dim Radius As Double = GetRadiusByMbr(LineObj.DblMbr)
                    Dim d1 As Double = 0
                    Dim d2 As Double = 0
                    LayerObjectClass.GetBegEndPtAngle(newpt, cPt, LineObj, d1, d2)
                    Dim Slope As Double = LayerObjectClass.GetTangentSlope(newpt, oPt, Radius, d1, d2, (d1 + d2) / 2)
                    AngleRec.d = Slope
                End If
                LinkPsAngle(PsIndex).Add(AngleRec)
            End If
        Next
        If Not removeIndex Is Nothing Then
            ' Removal runs from the highest recorded position down so earlier positions stay
            ' valid: with 2 and 5 queued, removing 5 first leaves position 2 unchanged.
            For m As Integer = removeIndex.Length - 1 To 0 Step -1
                LinkPsAngle(index).Remove(removeIndex(m))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Linear search using IsSamePoint; returns the zero-based index of the first match, or -1 for
    ''' an empty list or no match.
    ''' </summary>
    Private Function AllPsIndexOf(ByVal AddPs As ArrayList, ByVal pt As PointDouble) As Integer
        If AddPs.Count = 0 Then Return -1
        For k As Integer = 0 To AddPs.Count - 1
            Dim Driftpt As PointDouble = AddPs.Item(k)
            If IsSamePoint(Driftpt, pt) Then Return k
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Runs GetOutCloseBackPs on every link with at least one side not yet flagged. It then copies
    ''' each collected sequence of three or more points into Ps, and the companion from ReBackPs
    ''' into RePs at the same index. With fewer than two links it returns at once and leaves both
    ''' arrays untouched. BackPs is not cleared first, so results already in it are included as
    ''' well.
    ''' </summary>
    Public Sub GetMaxCloseArea(ByVal CadObj As CadLib.CadCore, ByRef Ps() As Microsoft.VisualBasic.Collection, ByRef RePs() As Microsoft.VisualBasic.Collection)
        If DataPs.Count < 2 Then Exit Sub
        Dim LinkRec As New Data
        For k As Integer = 0 To DataPs.Count - 1
            LinkRec = DataPs(k)
            If LinkRec.Left = True And LinkRec.Right = True Then Continue For
            GetOutCloseBackPs(CadObj, LinkRec)
        Next
        ' Ps restarts empty, but RePs is only replaced once a qualifying sequence is found, so
        ' with none it keeps whatever the caller passed.
        Ps = Nothing
        If Not BackPs Is Nothing Then
            For h As Integer = 0 To BackPs.Length - 1
                ' Sequences of fewer than three points are skipped.
                If BackPs(h).Count >= 3 Then
                    If Ps Is Nothing Then
                        ReDim Ps(0)
                        ReDim RePs(0)
                        Ps(0) = New Microsoft.VisualBasic.Collection
                        RePs(0) = New Microsoft.VisualBasic.Collection
                    Else
                        ReDim Preserve Ps(Ps.Length)
                        ReDim Preserve RePs(RePs.Length)
                        Ps(Ps.Length - 1) = New Microsoft.VisualBasic.Collection
                        RePs(RePs.Length - 1) = New Microsoft.VisualBasic.Collection
                    End If
                    For m As Integer = 1 To BackPs(h).Count
                        Ps(Ps.Length - 1).Add(BackPs(h).Item(m))
                    Next
                    For q As Integer = 1 To ReBackPs(h).Count
                        RePs(RePs.Length - 1).Add(ReBackPs(h).Item(q))
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Collects sequences traced from every link whose first endpoint belongs to object (fno, fid),
    ''' filters them against pt with FilterCloseAreaByPt, and returns the remaining sequence with
    ''' the fewest points. Ps is Nothing if no sequence has three or more points.
    ''' </summary>
    Public Sub GetCloseAreaByPt(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble, ByRef Ps As Microsoft.VisualBasic.Collection)
        ' Cleared so only sequences from this call compete.
        BackPs = Nothing
        If DataPs.Count < 2 Then Exit Sub
        Dim LinkRec As New Data
        For k As Integer = 0 To DataPs.Count - 1
            LinkRec = DataPs(k)
            If LinkRec.LinePs1.fno = fno And LinkRec.LinePs1.fid = fid Then
                GetIntCloseBackPs(CadObj, LinkRec)
            End If
        Next
        FilterCloseAreaByPt(CadObj, pt, BackPs)
        Ps = Nothing
        Dim ij As Integer = Integer.MaxValue
        Dim SelectIndex As Integer = 0
        If Not BackPs Is Nothing Then
            For h As Integer = 0 To BackPs.Length - 1
                If BackPs(h).Count >= 3 Then
                    ' The strict comparison keeps the first of equal sizes: counts 5, 3, 4, 3
                    ' select index 1.
                    If BackPs(h).Count < ij Then
                        SelectIndex = h
                        ij = BackPs(h).Count
                    End If
                End If
            Next
            If ij <> Integer.MaxValue Then
                Ps = New Microsoft.VisualBasic.Collection
                For m As Integer = 1 To BackPs(SelectIndex).Count
                    Ps.Add(BackPs(SelectIndex).Item(m))
                Next
            End If
        End If
        ' Clears every link's Left/Right flags so the next search can trace all sides again; the
        ' early exit above returns without doing this.
        Call ReSetData()
    End Sub
    ''' <summary>
    ''' Same selection as the overload above, and also returns the matching ReBackPs entry in rePs,
    ''' which stays untouched when nothing qualifies.
    ''' </summary>
    Public Sub GetCloseAreaByPt(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble, ByRef Ps As Microsoft.VisualBasic.Collection, ByRef rePs As Microsoft.VisualBasic.Collection)
        BackPs = Nothing
        If DataPs.Count < 2 Then Exit Sub
        Dim LinkRec As New Data
        For k As Integer = 0 To DataPs.Count - 1
            LinkRec = DataPs(k)
            If LinkRec.LinePs1.fno = fno And LinkRec.LinePs1.fid = fid Then
                GetIntCloseBackPs(CadObj, LinkRec)
            End If
        Next
        FilterCloseAreaByPt(CadObj, pt, BackPs)
        Ps = Nothing
        Dim ij As Integer = Integer.MaxValue
        Dim SelectIndex As Integer = 0
        If Not BackPs Is Nothing Then
            For h As Integer = 0 To BackPs.Length - 1
                If BackPs(h).Count >= 3 Then
                    If BackPs(h).Count < ij Then
                        SelectIndex = h
                        ij = BackPs(h).Count
                    End If
                End If
            Next
            If ij <> Integer.MaxValue Then
                Ps = New Microsoft.VisualBasic.Collection
                rePs = New Microsoft.VisualBasic.Collection
                For m As Integer = 1 To BackPs(SelectIndex).Count
                    Ps.Add(BackPs(SelectIndex).Item(m))
                Next
                For p As Integer = 1 To ReBackPs(SelectIndex).Count
                    rePs.Add(ReBackPs(SelectIndex).Item(p))
                Next
            End If
        End If
        Call ReSetData()
    End Sub
    ''' <summary>
    ''' Takes the objects of type type that GetFidsByField returns under DataPs(0).LinePs1.fno and
    ''' picks the endpoint nearest to spt. It then starts FindLine from the first link touching that
    ''' endpoint whose object there has record type type. DataPs must hold at least one link.
    ''' </summary>
    Public Sub GetObjsByfid(ByVal CadObj As CadLib.CadCore, ByVal spt As PointDouble, ByVal IsS As Boolean, ByVal type As Integer, ByRef Ps As Microsoft.VisualBasic.Collection, ByRef PrePt As UserPoint, ByRef EndPt As UserPoint, ByRef TowPs() As UserPoint)
        Dim linkData As Data = DataPs(0)
        Dim fids As Integer() = Nothing
        CadObj.GetFidsByField(linkData.LinePs1.fno, fids, 2, type)
        ' Only endpoints closer than 1000 count; if none is, StartPt keeps its default value.
        Dim Min As Double = 1000
        Dim StartPt As PointDouble
        For k As Integer = 0 To fids.Length - 1
            Dim GB As GraphicsBlock = CadObj.GetObjValue(linkData.LinePs1.fno, fids(k))
            Dim PtS As New PointDouble
            Dim Pte As New PointDouble
            GB.GetBegEndPoint(PtS, Pte)
            Dim m1 As Double = CalcDistance(PtS, spt)
            If m1 < Min Then
                StartPt = PtS
                Min = m1
            End If
            m1 = CalcDistance(Pte, spt)
            If m1 < Min Then
                StartPt = Pte
                Min = m1
            End If
        Next
        For k As Integer = 0 To DataPs.Count - 1
            Dim LinkRec As Data = DataPs(k)
            If IsSamePoint(LinkRec.LinePs1.Pt, StartPt) Or IsSamePoint(LinkRec.LinePs2.Pt, StartPt) Then
                Dim FirstPt As UserPoint
                Dim SecondPt As UserPoint
                ' The link is oriented so FirstPt is the end at StartPt and SecondPt the far end;
                ' a link whose object at that end has another type is skipped.
                If IsSamePoint(LinkRec.LinePs1.Pt, StartPt) Then
                    Dim Rec As New CadLib.GraphyRec
                    CadObj.GetRecByfid(LinkRec.LinePs1.fno, LinkRec.LinePs1.fid, Rec)
                    If Rec.type <> type Then Continue For
                    FirstPt = LinkRec.LinePs1
                    SecondPt = LinkRec.LinePs2
                Else
                    Dim Rec As New CadLib.GraphyRec
                    CadObj.GetRecByfid(LinkRec.LinePs2.fno, LinkRec.LinePs2.fid, Rec)
                    If Rec.type <> type Then Continue For
                    FirstPt = LinkRec.LinePs2
                    SecondPt = LinkRec.LinePs1
                End If
                Call FindLine(CadObj, FirstPt, SecondPt, type, IsS, Ps, PrePt, EndPt, TowPs)
                ' Only the first matching link is followed.
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Traces with FindLine1 from towPs(0) to towPs(1); Ps is Nothing when towPs is missing or
    ''' holds fewer than two points.
    ''' </summary>
    Public Sub GetObjsByfid(ByVal CadObj As CadLib.CadCore, ByVal towPs() As UserPoint, ByVal IsS As Boolean, ByRef Ps As Microsoft.VisualBasic.Collection)
        Ps = Nothing
        If towPs Is Nothing Then Exit Sub
        If towPs.Length < 2 Then Exit Sub
        Dim PrePt As UserPoint = towPs(0)
        Dim EndPt As UserPoint = towPs(1)
        Call FindLine1(CadObj, PrePt, EndPt, IsS, Ps)
    End Sub
    ''' <summary>
    ''' Finds the first link with an end at spt whose object at that end has the given type, orients
    ''' it so PrePt is at spt, and passes the pair to the UserPoint overload of GetEndLinesByPt.
    ''' </summary>
    Public Sub GetEndLinesByPt(ByVal CadObj As CadLib.CadCore, ByVal spt As PointDouble, ByVal type As Integer, ByRef Ps As Microsoft.VisualBasic.Collection)
        For k As Integer = 0 To DataPs.Count - 1
            Dim LinkRec As Data = DataPs(k)
            If IsSamePoint(LinkRec.LinePs1.Pt, spt) Or IsSamePoint(LinkRec.LinePs2.Pt, spt) Then
                Dim PrePt As UserPoint
                Dim EndPt As UserPoint
                If IsSamePoint(LinkRec.LinePs1.Pt, spt) Then
                    Dim Rec As New CadLib.GraphyRec
                    CadObj.GetRecByfid(LinkRec.LinePs1.fno, LinkRec.LinePs1.fid, Rec)
                    If Rec.type <> type Then Continue For
                    PrePt = LinkRec.LinePs1
                    EndPt = LinkRec.LinePs2
                Else
                    Dim Rec As New CadLib.GraphyRec
                    CadObj.GetRecByfid(LinkRec.LinePs2.fno, LinkRec.LinePs2.fid, Rec)
                    If Rec.type <> type Then Continue For
                    PrePt = LinkRec.LinePs2
                    EndPt = LinkRec.LinePs1
                End If
                Call GetEndLinesByPt(CadObj, PrePt, EndPt, Ps)
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collects into Ps every sequence of three or more points traced from links with an unflagged
    ''' side; no companion sequences are returned. Ps keeps its prior value when DataPs is missing
    ''' or has fewer than two links, and is Nothing when nothing was traced.
    ''' </summary>
    Public Sub GetAllClose(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByRef Ps() As Microsoft.VisualBasic.Collection)
        If DataPs Is Nothing Then Exit Sub
        If DataPs.Count < 2 Then Exit Sub
        Dim LinkRec As New Data
        For k As Integer = 0 To DataPs.Count - 1
            LinkRec = DataPs(k)
            If LinkRec.Left = True And LinkRec.Right = True Then Continue For
            GetIntCloseBackPs(CadObj, LinkRec)
        Next
        Ps = Nothing
        If BackPs Is Nothing Then Exit Sub
        For h As Integer = 0 To BackPs.Length - 1
            If BackPs(h).Count >= 3 Then
                If Ps Is Nothing Then
                    ReDim Ps(0)
                    Ps(0) = New Microsoft.VisualBasic.Collection
                Else
                    ReDim Preserve Ps(Ps.Length)
                    Ps(Ps.Length - 1) = New Microsoft.VisualBasic.Collection
                End If
                For m As Integer = 1 To BackPs(h).Count
                    Ps(Ps.Length - 1).Add(BackPs(h).Item(m))
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same as the overload above but uses the tracing routines that take no CadCore object.
    ''' </summary>
    Public Sub GetAllClose(ByVal fno As Integer, ByRef Ps() As Microsoft.VisualBasic.Collection)
        If DataPs Is Nothing Then Exit Sub
        If DataPs.Count < 2 Then Exit Sub
        Dim LinkRec As New Data
        For k As Integer = 0 To DataPs.Count - 1
            LinkRec = DataPs(k)
            If LinkRec.Left = True And LinkRec.Right = True Then Continue For
            GetIntCloseBackPs(LinkRec)
        Next
        Ps = Nothing
        If BackPs Is Nothing Then Exit Sub
        For h As Integer = 0 To BackPs.Length - 1
            If BackPs(h).Count >= 3 Then
                If Ps Is Nothing Then
                    ReDim Ps(0)
                    Ps(0) = New Microsoft.VisualBasic.Collection
                Else
                    ReDim Preserve Ps(Ps.Length)
                    Ps(Ps.Length - 1) = New Microsoft.VisualBasic.Collection
                End If
                For m As Integer = 1 To BackPs(h).Count
                    Ps(Ps.Length - 1).Add(BackPs(h).Item(m))
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Resets state with InitParam, builds links from objects fids under fno via FindAllLineByfids,
    ''' then collects sequences of three or more points as GetAllClose does.
    ''' </summary>
    Public Sub GetAllClosebyfid(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fids As Integer(), ByRef Ps() As Microsoft.VisualBasic.Collection)
        InitParam()
        Call FindAllLineByfids(CadObj, fno, fids)
        If DataPs.Count < 2 Then Exit Sub
        Dim LinkRec As New Data
        For k As Integer = 0 To DataPs.Count - 1
            LinkRec = DataPs(k)
            If LinkRec.Left = True And LinkRec.Right = True Then Continue For
            GetIntCloseBackPs(CadObj, LinkRec)
        Next
        Ps = Nothing
        If BackPs Is Nothing Then Exit Sub
        For h As Integer = 0 To BackPs.Length - 1
            If BackPs(h).Count >= 3 Then
                If Ps Is Nothing Then
                    ReDim Ps(0)
                    Ps(0) = New Microsoft.VisualBasic.Collection
                Else
                    ReDim Preserve Ps(Ps.Length)
                    Ps(Ps.Length - 1) = New Microsoft.VisualBasic.Collection
                End If
                For m As Integer = 1 To BackPs(h).Count
                    Ps(Ps.Length - 1).Add(BackPs(h).Item(m))
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Like GetAllClose, but also fills rePs from ReBackPs at matching indices, so Ps(i) and
    ''' rePs(i) stay paired.
    ''' </summary>
    Public Sub GetAreaClose(ByVal CadObj As CadLib.CadCore, ByRef Ps() As Microsoft.VisualBasic.Collection, ByRef rePs() As Microsoft.VisualBasic.Collection)
        If DataPs.Count < 2 Then Exit Sub
        Dim LinkRec As New Data
        For k As Integer = 0 To DataPs.Count - 1
            LinkRec = DataPs(k)
            If LinkRec.Left = True And LinkRec.Right = True Then Continue For
            GetIntCloseBackPs(CadObj, LinkRec)
        Next
        Ps = Nothing
        Dim ij As Integer = Integer.MaxValue
        If Not BackPs Is Nothing Then
            For h As Integer = 0 To BackPs.Length - 1
                If BackPs(h).Count >= 3 Then
                    If Ps Is Nothing Then
                        ReDim Ps(0)
                        ReDim rePs(0)
                        Ps(0) = New Microsoft.VisualBasic.Collection
                        rePs(0) = New Microsoft.VisualBasic.Collection
                    Else
                        ReDim Preserve Ps(Ps.Length)
                        ReDim Preserve rePs(rePs.Length)
                        Ps(Ps.Length - 1) = New Microsoft.VisualBasic.Collection
                        rePs(rePs.Length - 1) = New Microsoft.VisualBasic.Collection
                    End If
                    For m As Integer = 1 To BackPs(h).Count
                        Ps(Ps.Length - 1).Add(BackPs(h).Item(m))
                    Next
                    For m As Integer = 1 To ReBackPs(h).Count
                        rePs(rePs.Length - 1).Add(ReBackPs(h).Item(m))
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Empties the point and link lists and drops the angle lists and collected sequences, so links
    ''' must be rebuilt before the next search.
    ''' </summary>
    Public Sub ClearData()
        AllPs.Clear()
        DataPs.Clear()
        LinkPsAngle = Nothing
        BackPs = Nothing
    End Sub
    ''' <summary>
    ''' Clears the Left/Right flags on every link without discarding any link.
    ''' </summary>
    Public Sub ReSetData()
        If DataPs Is Nothing Then Exit Sub
        Dim LinkRec As Data
        For k As Integer = 0 To DataPs.Count - 1
            LinkRec = DataPs(k)
            LinkRec.Left = False
            LinkRec.Right = False
            ' Storing the record back makes the cleared flags stick whether Data is a class or a
            ' structure.
            DataPs(k) = LinkRec
        Next
    End Sub
    ''' <summary>
    ''' Calls FindSCloseArea when Left is unset and FindNCloseArea when Right is unset. Each call
    ''' yields a point sequence (Ps1 or Ps2) and its companion (Ps3 or Ps4). Any sequences found are
    ''' appended to BackPs and ReBackPs at the same index, so the two arrays stay parallel.
    ''' </summary>
    Private Sub GetIntCloseBackPs(ByVal CadObj As CadLib.CadCore, ByVal LinkRec As Data)
        Dim Ps1 As Microsoft.VisualBasic.Collection = Nothing, Ps2 As Microsoft.VisualBasic.Collection = Nothing
        Dim Ps3 As Microsoft.VisualBasic.Collection = Nothing, Ps4 As Microsoft.VisualBasic.Collection = Nothing
        If LinkRec.Left = False Then Call FindSCloseArea(CadObj, LinkRec, Ps1, Ps3, True)
        If LinkRec.Right = False Then Call FindNCloseArea(CadObj, LinkRec, Ps2, Ps4, True)
        If Ps1 Is Nothing And Ps2 Is Nothing Then Exit Sub
        ' Only FindNCloseArea produced a sequence, so one slot is appended to each array.
        If Ps1 Is Nothing Then
            If BackPs Is Nothing Then
                ReDim BackPs(0)
                ReDim ReBackPs(0)
            Else
                ReDim Preserve BackPs(BackPs.Length)
                ReDim Preserve ReBackPs(ReBackPs.Length)
            End If
            BackPs(BackPs.Length - 1) = Ps2
            ReBackPs(ReBackPs.Length - 1) = Ps4
            Exit Sub
        End If
        If Ps2 Is Nothing Then
            If BackPs Is Nothing Then
                ReDim BackPs(0)
                ReDim ReBackPs(0)
            Else
                ReDim Preserve BackPs(BackPs.Length)
                ReDim Preserve ReBackPs(ReBackPs.Length)
            End If
            BackPs(BackPs.Length - 1) = Ps1
            ReBackPs(ReBackPs.Length - 1) = Ps3
            Exit Sub
        End If
        ' When both sides are found, each array grows by two: with BackPs of length 3, ReDim
        ' Preserve BackPs(4) gives length 5, and Ps1 lands at 3 and Ps2 at 4.
        If BackPs Is Nothing Then
            ReDim BackPs(1)
            ReDim ReBackPs(1)
        Else
            ReDim Preserve BackPs(BackPs.Length + 1)
            ReDim Preserve ReBackPs(ReBackPs.Length + 1)
        End If
        BackPs(BackPs.Length - 2) = Ps1
        BackPs(BackPs.Length - 1) = Ps2
        ReBackPs(ReBackPs.Length - 2) = Ps3
        ReBackPs(ReBackPs.Length - 1) = Ps4
    End Sub
    ''' <summary>
    ''' Same appending as the overload above, using the tracing routines that take no CadCore
    ''' object.
    ''' </summary>
    Private Sub GetIntCloseBackPs(ByVal LinkRec As Data)
        Dim Ps1 As Microsoft.VisualBasic.Collection = Nothing, Ps2 As Microsoft.VisualBasic.Collection = Nothing
        Dim Ps3 As Microsoft.VisualBasic.Collection = Nothing, Ps4 As Microsoft.VisualBasic.Collection = Nothing
        If LinkRec.Left = False Then Call FindSCloseArea(LinkRec, Ps1, Ps3, True)
        If LinkRec.Right = False Then Call FindNCloseArea(LinkRec, Ps2, Ps4, True)
        If Ps1 Is Nothing And Ps2 Is Nothing Then Exit Sub
        If Ps1 Is Nothing Then
            If BackPs Is Nothing Then
                ReDim BackPs(0)
                ReDim ReBackPs(0)
            Else
                ReDim Preserve BackPs(BackPs.Length)
                ReDim Preserve ReBackPs(ReBackPs.Length)
            End If
            BackPs(BackPs.Length - 1) = Ps2
            ReBackPs(ReBackPs.Length - 1) = Ps4
            Exit Sub
        End If
        If Ps2 Is Nothing Then
            If BackPs Is Nothing Then
                ReDim BackPs(0)
                ReDim ReBackPs(0)
            Else
                ReDim Preserve BackPs(BackPs.Length)
                ReDim Preserve ReBackPs(ReBackPs.Length)
            End If
            BackPs(BackPs.Length - 1) = Ps1
            ReBackPs(ReBackPs.Length - 1) = Ps3
            Exit Sub
        End If
        If BackPs Is Nothing Then
            ReDim BackPs(1)
            ReDim ReBackPs(1)
        Else
            ReDim Preserve BackPs(BackPs.Length + 1)
            ReDim Preserve ReBackPs(ReBackPs.Length + 1)
        End If
        BackPs(BackPs.Length - 2) = Ps1
        BackPs(BackPs.Length - 1) = Ps2
        ReBackPs(ReBackPs.Length - 2) = Ps3
        ReBackPs(ReBackPs.Length - 1) = Ps4
    End Sub
End Class
