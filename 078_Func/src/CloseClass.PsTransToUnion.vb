' Builds a UnionBlock of line and arc pieces from a Collection of UserPoint items, and gathers
' closed-area point collections for a part. Each item from 2 onward names, through fno and fid,
' the drawing object whose piece runs from the previous item's point to its own point.
' CadObj.GetObjValue resolves that object. PsTransToUnion and UnionPsToUnion both walk the pieces
' in order, join neighbours that continue one another, and finish by trying to join the last piece
' with the first, which is how the outline closes. GetOutCloseBackPs appends what FindSCloseArea
' and FindNCloseArea return to the shared BackPs and ReBackPs arrays, and IsSameAngle compares two
' directions while ignoring their sense.
Imports CadLib
Imports CadLib.Cad
Imports CadLib.CadPublicClass
Imports CadLib.BasicPublicModule
Imports CadLib.CadConstant

Imports System
Imports System.Math

Partial Public Class CloseClass

    ''' <summary>
    ''' Union is always replaced by a new block. Items are read 1-based, and item 1 only supplies
    ''' the start point of the first piece. NewPArray gathers the two end points of every piece
    ''' written and is passed to SetDblMbr to set Union.DblMbr.
    ''' </summary>
    Public Shared Sub PsTransToUnion(ByVal CadObj As CadCore, ByVal ps As Collection, ByRef Union As UnionBlock)
        Union = New UnionBlock
        Dim Obja As GraphicsBlock = Nothing
        Dim Objb As GraphicsBlock = Nothing
        Dim Dmba As GraphicsBlock = Nothing
        Dim Dmbb As GraphicsBlock = Nothing
        ' k outlives the loop, because the closing step after it uses k as the index of the last
        ' piece.
        Dim k As Integer = 0

        Dim NewPArray() As PointDouble = Nothing
        Dim NewP As GraphicsBlock = Nothing
        ' Set only when the piece at item 2 was written on its own as the first entry of
        ' Union.data; the closing step needs this before it may remove that entry.
        Dim FirstIs2 As Boolean = False

        ' Each pass pairs the piece at item k with the piece at k+1, so the last item is never
        ' Obja here and is handled after the loop. If either object can't be resolved, nothing is
        ' written for item k.
        For k = 2 To ps.Count - 1
            Obja = CadObj.GetObjValue(CType(ps.Item(k), UserPoint).fno, CType(ps.Item(k), UserPoint).fid)
            Objb = CadObj.GetObjValue(CType(ps.Item(k + 1), UserPoint).fno, CType(ps.Item(k + 1), UserPoint).fid)
            If Obja Is Nothing Then
            ElseIf Objb Is Nothing Then
            Else

                '该psobj为一个弧元素
                If TypeOf Obja Is ArcBlock AndAlso TypeOf Objb Is ArcBlock Then
                    Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(Obja.DblMbr)
                    Dim radi As Double = ComponentMath.GetRadiusByMbr(Obja.DblMbr)
                    ' Stored angles are used as 360 minus their value, so a stored start of 30
                    ' becomes 330.
                    Dim eAng As Double = 360 - CType(Obja, ArcBlock).EndAng
                    Dim sAng As Double = 360 - CType(Obja, ArcBlock).StartAng

                    Dim oPt1 As PointDouble = ComponentMath.GetOriginPtByMbr(Objb.DblMbr)
                    Dim radi1 As Double = ComponentMath.GetRadiusByMbr(Objb.DblMbr)
                    Dim eAng1 As Double = 360 - CType(Objb, ArcBlock).EndAng
                    Dim sAng1 As Double = 360 - CType(Objb, ArcBlock).StartAng


                    ' Both arcs get the same fixed angles, 0 and 90, so only their centres and
                    ' radii can tell them apart in this test.
                    If ComponentMath.IsSameArc(oPt, radi, 0, 90, oPt1, radi1, 0, 90) Then

                        '角度是首尾相连的话那么就相连并跳过判断
                        If Math.Abs(eAng - sAng1) < 0.1 OrElse Abs(Math.Abs(eAng - sAng1) - 360) < 0.1 Then
                            ' Example: Obja stored 0..90 gives sAng 360 and eAng 270. Objb stored
                            ' 90..180 gives sAng1 270 and eAng1 180. eAng−sAng1 is 0, so one arc
                            ' from 180 to 360 covering both pieces is written. A gap of 360, such
                            ' as 360 against 0, also counts as a match.
                            Union.data.Add(LayerObjectClass.ConstructGraphy(oPt, radi, eAng1, sAng),
                                           Key:=Nothing, After:=Nothing, Before:=Nothing)
                            If NewPArray Is Nothing Then
                                ReDim NewPArray(1)
                            Else
                                ReDim Preserve NewPArray(NewPArray.Length + 1)
                            End If

                            ' The merged piece runs from item k−1 to item k+1, so those two points
                            ' bound it.
                            NewPArray(NewPArray.Length - 2) = CType(ps.Item(k - 1), UserPoint).Pt
                            NewPArray(NewPArray.Length - 1) = CType(ps.Item(k + 1), UserPoint).Pt
                            ' This step plus the loop's own step skips item k+1, whose piece the
                            ' merged arc already covers.
                            k += 1
                            NewP = LayerObjectClass.ConstructGraphy(oPt, radi, eAng1, sAng)
                            Continue For

                        ElseIf Math.Abs(sAng - eAng1) < 0.1 OrElse Abs(Math.Abs(sAng - eAng1) - 360) < 0.1 Then


                            ' The mirror case, where Objb ends where Obja starts, so the merged
                            ' arc runs from eAng to sAng1.
                            Union.data.Add(LayerObjectClass.ConstructGraphy(oPt, radi, eAng, sAng1),
                                           Key:=Nothing, After:=Nothing, Before:=Nothing)
                            If NewPArray Is Nothing Then
                                ReDim NewPArray(1)
                            Else
                                ReDim Preserve NewPArray(NewPArray.Length + 1)
                            End If

                            NewPArray(NewPArray.Length - 2) = CType(ps.Item(k - 1), UserPoint).Pt
                            NewPArray(NewPArray.Length - 1) = CType(ps.Item(k + 1), UserPoint).Pt
                            k += 1
                            NewP = LayerObjectClass.ConstructGraphy(oPt, radi, eAng, sAng1)
                            Continue For
                        End If

                    End If


                End If


                ' Reaching here at k = 2 means item 2's piece did not merge with item 3's piece
                ' and becomes the first entry.
                If k = 2 Then FirstIs2 = True
                ' Any object that is not a PolyLineBlock is taken as an arc. A line piece is
                ' rebuilt as a straight segment between the points at k−1 and k.
                If TypeOf Obja Is PolyLineBlock Then

                    Union.data.Add(CType(LayerObjectClass.ConstructGraphy(CType(ps.Item(k - 1), UserPoint).Pt, CType(ps.Item(k), UserPoint).Pt), PolyLineBlock), Key:=Nothing, After:=Nothing, Before:=Nothing)
                    If NewPArray Is Nothing Then
                        ReDim NewPArray(1)
                    Else
                        ReDim Preserve NewPArray(NewPArray.Length + 1)
                    End If

                    NewPArray(NewPArray.Length - 2) = CType(ps.Item(k - 1), UserPoint).Pt
                    NewPArray(NewPArray.Length - 1) = CType(ps.Item(k), UserPoint).Pt

                    NewP = LayerObjectClass.ConstructGraphy(CType(ps.Item(k - 1), UserPoint).Pt, CType(ps.Item(k), UserPoint).Pt)
                Else
                    Dim ba As Double = 0
                    Dim bs As Double = 0
                    Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(Obja.DblMbr)
                    Dim Pt1 As PointDouble = CType(ps.Item(k - 1), UserPoint).Pt
                    Dim Pt2 As PointDouble = CType(ps.Item(k), UserPoint).Pt
                    ' GetBegEndPtAngle takes the two end points and the object and returns ba and
                    ' bs by reference. Those two angles, with the circle's centre and radius,
                    ' define the arc that is written.
                    LayerObjectClass.GetBegEndPtAngle(Pt1, Pt2, Obja, ba, bs)
                    Union.data.Add(CType(LayerObjectClass.ConstructGraphy(oPt, _
                        ComponentMath.GetRadiusByMbr(Obja.DblMbr), ba, bs), ArcBlock), Key:=Nothing, After:=Nothing, Before:=Nothing)
                    If NewPArray Is Nothing Then
                        ReDim NewPArray(1)
                    Else
                        ReDim Preserve NewPArray(NewPArray.Length + 1)
                    End If

                    NewPArray(NewPArray.Length - 2) = CType(ps.Item(k - 1), UserPoint).Pt
                    NewPArray(NewPArray.Length - 1) = CType(ps.Item(k), UserPoint).Pt
                    NewP = LayerObjectClass.ConstructGraphy(oPt, _
                        ComponentMath.GetRadiusByMbr(Obja.DblMbr), ba, bs)

                End If

            End If
        Next

        ' Closing step: the last item's piece is paired with the piece at item 2, so a join across
        ' the start of the outline can be found. With only two items the loop never runs, k stays
        ' 2, and both lookups hit item 2.
        Obja = CadObj.GetObjValue(CType(ps.Item(ps.Count), UserPoint).fno, CType(ps.Item(ps.Count), UserPoint).fid)
        Objb = CadObj.GetObjValue(CType(ps.Item(2), UserPoint).fno, CType(ps.Item(2), UserPoint).fid)
        ' When the loop's last pass merged the last piece, k is past Count and that piece is already written.
        If k <= ps.Count AndAlso Obja IsNot Nothing AndAlso Objb IsNot Nothing Then
            '该psobj为一个弧元素
            If TypeOf Obja Is ArcBlock AndAlso TypeOf Objb Is ArcBlock Then
                Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(Obja.DblMbr)
                Dim radi As Double = ComponentMath.GetRadiusByMbr(Obja.DblMbr)
                Dim eAng As Double = 360 - CType(Obja, ArcBlock).EndAng
                Dim sAng As Double = 360 - CType(Obja, ArcBlock).StartAng

                Dim oPt1 As PointDouble = ComponentMath.GetOriginPtByMbr(Objb.DblMbr)
                Dim radi1 As Double = ComponentMath.GetRadiusByMbr(Objb.DblMbr)
                Dim eAng1 As Double = 360 - CType(Objb, ArcBlock).EndAng
                Dim sAng1 As Double = 360 - CType(Objb, ArcBlock).StartAng

                ' FirstIs2 is required because, if item 2 already merged with item 3, the first
                ' entry is that merged arc and must not be dropped.
                If FirstIs2 AndAlso ComponentMath.IsSameArc(oPt, radi, 0, 90, oPt1, radi1, 0, 90) Then

                    '角度是首尾相连的话那么就相连并跳过判断
                    If Math.Abs(eAng - sAng1) < 0.1 OrElse Abs(Math.Abs(eAng - sAng1) - 360) < 0.1 Then
                        ' The wrapped arc is appended at the end. After the first entry is
                        ' removed, the former second entry leads Union.data.
                        Union.data.Add(LayerObjectClass.ConstructGraphy(oPt, radi, eAng1, sAng),
                                       Key:=Nothing, After:=Nothing, Before:=Nothing)
                        ' The first entry holds the piece at item 2, which the merged arc now covers.
                        If Union.data.Count > 1 Then Union.data.Remove(1)


                        If NewPArray Is Nothing Then
                            ReDim NewPArray(1)
                        Else
                            ReDim Preserve NewPArray(NewPArray.Length + 1)
                        End If
                        ' The wrapped piece spans from where the last piece starts (item Count−1)
                        ' to where the first one ends (item 2).
                        NewPArray(NewPArray.Length - 2) = CType(ps.Item(ps.Count - 1), UserPoint).Pt
                        NewPArray(NewPArray.Length - 1) = CType(ps.Item(2), UserPoint).Pt
                        ' Set here because Exit Sub skips the call at the end of the method.
                        LayerObjectClass.SetDblMbr(NewPArray, Union.DblMbr)
                        Exit Sub
                    ElseIf Math.Abs(sAng - eAng1) < 0.1 OrElse Abs(Math.Abs(sAng - eAng1) - 360) < 0.1 Then

                        Union.data.Add(LayerObjectClass.ConstructGraphy(oPt, radi, eAng, sAng1),
                                       Key:=Nothing, After:=Nothing, Before:=Nothing)
                        If Union.data.Count > 1 Then Union.data.Remove(1)


                        If NewPArray Is Nothing Then
                            ReDim NewPArray(1)
                        Else
                            ReDim Preserve NewPArray(NewPArray.Length + 1)
                        End If
                        NewPArray(NewPArray.Length - 2) = CType(ps.Item(ps.Count - 1), UserPoint).Pt
                        NewPArray(NewPArray.Length - 1) = CType(ps.Item(2), UserPoint).Pt
                        LayerObjectClass.SetDblMbr(NewPArray, Union.DblMbr)
                        Exit Sub
                    End If

                End If


            End If

            ' Otherwise the last piece is written alone, with k equal to Count, so it runs from
            ' item Count−1 to item Count.
            If TypeOf Obja Is PolyLineBlock Then

                Union.data.Add(CType(LayerObjectClass.ConstructGraphy(CType(ps.Item(k - 1), UserPoint).Pt, CType(ps.Item(k), UserPoint).Pt), PolyLineBlock), Key:=Nothing, After:=Nothing, Before:=Nothing)


                If NewPArray Is Nothing Then
                    ReDim NewPArray(1)
                Else
                    ReDim Preserve NewPArray(NewPArray.Length + 1)
                End If
                NewPArray(NewPArray.Length - 2) = CType(ps.Item(k - 1), UserPoint).Pt
                NewPArray(NewPArray.Length - 1) = CType(ps.Item(k), UserPoint).Pt
            Else
                Dim by As Double = 0
                Dim bn As Double = 0
                Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(Obja.DblMbr)
                Dim Pt1 As PointDouble = CType(ps.Item(k - 1), UserPoint).Pt
                Dim Pt2 As PointDouble = CType(ps.Item(k), UserPoint).Pt
                LayerObjectClass.GetBegEndPtAngle(Pt1, Pt2, Obja, by, bn)
                Union.data.Add(CType(LayerObjectClass.ConstructGraphy(oPt, _
                    ComponentMath.GetRadiusByMbr(Obja.DblMbr), by, bn), ArcBlock), Key:=Nothing, After:=Nothing, Before:=Nothing)


                If NewPArray Is Nothing Then
                    ReDim NewPArray(1)
                Else
                    ReDim Preserve NewPArray(NewPArray.Length + 1)
                End If
                NewPArray(NewPArray.Length - 2) = CType(ps.Item(k - 1), UserPoint).Pt
                NewPArray(NewPArray.Length - 1) = CType(ps.Item(k), UserPoint).Pt
            End If
        End If

        ' Every end point collected above goes into Union.DblMbr.
        LayerObjectClass.SetDblMbr(NewPArray, Union.DblMbr)
    End Sub
    ''' <summary>
    ''' Keeps a growing run in o3. Each next object is offered to UnionTowObj; on success o3 becomes
    ''' the joined object, otherwise o3 is written and a new run starts. With fewer than two items
    ''' the method returns at once, and Union keeps what the caller passed.
    ''' </summary>
    Public Sub UnionPsToUnion(ByVal CadObj As CadCore, ByVal Ps As Collection, ByRef Union As UnionBlock)
        If Ps.Count < 2 Then
            Exit Sub
        End If
        Union = New UnionBlock
        Dim Obja As GraphicsBlock = Nothing
        Dim Objb As GraphicsBlock = Nothing
        Dim i As Integer = 0

        Dim NewPArray() As PointDouble = Nothing
        Dim NewP As GraphicsBlock = Nothing


        ' The run starts with item 2's object. Item 1 is used only as the shared point for the
        ' closing join.
        Dim o3 As GraphicsBlock = CadObj.GetObjValue(CType(Ps.Item(2), UserPoint).fno, CType(Ps(2), UserPoint).fid)
        For i = 3 To Ps.Count
            Objb = CadObj.GetObjValue(CType(Ps.Item(i), UserPoint).fno, CType(Ps(i), UserPoint).fid)
            Dim objc As GraphicsBlock = Nothing
            ' The point at item i−1 is where o3 ends and Objb begins. objc receives the joined
            ' object when the call returns True.
            If UnionTowObj(o3, Objb, CType(Ps.Item(i - 1), UserPoint).Pt, objc) Then
                o3 = objc
            Else
                ' NewP holds the first run written, which is also the first entry of Union.data,
                ' for the closing join below.
                If NewP Is Nothing Then
                    NewP = o3
                End If
                ' Lines are rewritten from their begin and end points. Every other object is cast
                ' to ArcBlock, so any other kind would fail the cast. Angles use the same
                ' 360-minus conversion as PsTransToUnion.
                If TypeOf o3 Is PolyLineBlock Then
                    Dim bx As PointDouble = Nothing
                    Dim ex As PointDouble = Nothing
                    o3.GetBegEndPoint(bx, ex)
                    Union.data.Add(LayerObjectClass.ConstructGraphy(bx, ex), Key:=Nothing, After:=Nothing, Before:=Nothing)

                Else
                    Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(o3.DblMbr)
                    Dim radi As Double = ComponentMath.GetRadiusByMbr(o3.DblMbr)
                    Dim eAng As Double = 360 - CType(o3, ArcBlock).EndAng
                    Dim sAng As Double = 360 - CType(o3, ArcBlock).StartAng
                    Union.data.Add(LayerObjectClass.ConstructGraphy(oPt, radi, eAng, sAng), Key:=Nothing, After:=Nothing, Before:=Nothing)

                End If
                o3 = Objb
            End If

        Next

        '如果Newp为空则代表有一个节点没有进行连接
        If NewP Is Nothing Then
            ' Reached when every piece joined into o3, or when there was only item 2, so o3
            ' becomes the single entry.
            If TypeOf o3 Is PolyLineBlock Then
                Dim bx As PointDouble = Nothing
                Dim ex As PointDouble = Nothing
                o3.GetBegEndPoint(bx, ex)
                Union.data.Add(LayerObjectClass.ConstructGraphy(bx, ex), Key:=Nothing, After:=Nothing, Before:=Nothing)
            Else
                Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(o3.DblMbr)
                Dim radi As Double = ComponentMath.GetRadiusByMbr(o3.DblMbr)
                Dim eAng As Double = 360 - CType(o3, ArcBlock).EndAng
                Dim sAng As Double = 360 - CType(o3, ArcBlock).StartAng
                Union.data.Add(LayerObjectClass.ConstructGraphy(oPt, radi, eAng, sAng), Key:=Nothing, After:=Nothing, Before:=Nothing)
            End If
            Exit Sub
        End If

        '将当前连接到的那个节点的图形与第二个节点的图形相连接
        Dim NewObjc As GraphicsBlock = Nothing
        ' The last run is offered to the first run at item 1's point, where the outline closes.
        If UnionTowObj(o3, NewP, CType(Ps.Item(1), UserPoint).Pt, NewObjc) Then

            o3 = NewObjc
            If TypeOf o3 Is PolyLineBlock Then
                Dim bx As PointDouble = Nothing
                Dim ex As PointDouble = Nothing
                o3.GetBegEndPoint(bx, ex)

                Union.data.Add(LayerObjectClass.ConstructGraphy(bx, ex), Key:=Nothing, After:=Nothing, Before:=Nothing)
            Else
                Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(o3.DblMbr)
                Dim radi As Double = ComponentMath.GetRadiusByMbr(o3.DblMbr)
                Dim eAng As Double = 360 - CType(o3, ArcBlock).EndAng
                Dim sAng As Double = 360 - CType(o3, ArcBlock).StartAng
                Union.data.Add(LayerObjectClass.ConstructGraphy(oPt, radi, eAng, sAng), Key:=Nothing, After:=Nothing, Before:=Nothing)
            End If
            ' The joined object already covers the first run, so the first entry is dropped and
            ' the joined piece sits last.
            Union.data.Remove(1)

        Else
            ' No join is possible, so the last run stays a separate piece.
            If TypeOf o3 Is PolyLineBlock Then
                Dim bx As PointDouble = Nothing
                Dim ex As PointDouble = Nothing
                o3.GetBegEndPoint(bx, ex)

                Union.data.Add(LayerObjectClass.ConstructGraphy(bx, ex), Key:=Nothing, After:=Nothing, Before:=Nothing)
            Else
                Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(o3.DblMbr)
                Dim radi As Double = ComponentMath.GetRadiusByMbr(o3.DblMbr)
                Dim eAng As Double = 360 - CType(o3, ArcBlock).EndAng
                Dim sAng As Double = 360 - CType(o3, ArcBlock).StartAng
                Union.data.Add(LayerObjectClass.ConstructGraphy(oPt, radi, eAng, sAng), Key:=Nothing, After:=Nothing, Before:=Nothing)
            End If
        End If

    End Sub
    ''' <summary>
    ''' A side is searched only when its Left or Right flag is False. Each finder returns two
    ''' collections: the first goes into BackPs and the second into ReBackPs at the same index. Only
    ''' BackPs is tested for Nothing, so both arrays must always be grown together.
    ''' </summary>
    Private Sub GetOutCloseBackPs(ByVal CadObj As CadCore, ByVal partData As Data)
        Dim LPS As Collection = Nothing
        Dim RPS As Collection
        Dim LReverPS As Collection = Nothing
        RPS = Nothing
        Dim RReverPS As Collection = Nothing
        If partData.Left = False Then
            FindSCloseArea(CadObj, partData, LPS, LReverPS, False)
        End If
        If partData.Right = False Then
            FindNCloseArea(CadObj, partData, RPS, RReverPS, False)
        End If

        ' When neither side yields a collection, both arrays are left as they were.
        If LPS Is Nothing AndAlso RPS Is Nothing Then
            Exit Sub
        ElseIf LPS Is Nothing Then
            If BackPs Is Nothing Then
                ReDim BackPs(0)
                ReDim ReBackPs(0)
            Else
                ' ReDim Preserve to an upper bound equal to the current Length adds one slot; a
                ' length of 3 becomes 4, and the new item goes at index 3.
                ReDim Preserve BackPs(BackPs.Length), ReBackPs(ReBackPs.Length)
            End If
            BackPs(BackPs.Length - 1) = RPS
            ReBackPs(ReBackPs.Length - 1) = RReverPS
            Exit Sub
        ElseIf RPS Is Nothing Then
            If BackPs Is Nothing Then
                ReDim BackPs(0)
                ReDim ReBackPs(0)
            Else
                ReDim Preserve BackPs(BackPs.Length), ReBackPs(ReBackPs.Length)
            End If
            BackPs(BackPs.Length - 1) = LPS
            ReBackPs(ReBackPs.Length - 1) = LReverPS
            Exit Sub
        Else
            ' Both sides found something, so two slots are added, left first. A length of 2
            ' becomes 4, with LPS at index 2 and RPS at index 3.
            If BackPs Is Nothing Then
                ReDim BackPs(1)
                ReDim ReBackPs(1)
            Else
                ReDim Preserve BackPs(BackPs.Length + 1), ReBackPs(ReBackPs.Length + 1)
            End If
            BackPs(BackPs.Length - 2) = LPS
            BackPs(BackPs.Length - 1) = RPS
            ReBackPs(ReBackPs.Length - 2) = LReverPS
            ReBackPs(ReBackPs.Length - 1) = RReverPS
        End If
    End Sub
    ''' <summary>
    ''' Treats two directions as the same when they are equal or opposite. Each angle is shifted by
    ''' 360 at most once, so only values within one turn outside 0..360 are brought into that range.
    ''' </summary>
    Public Shared Function IsSameAngle(ByVal Angle1 As Double, ByVal Angle2 As Double) As Boolean
        If Angle1 < 0 Then
            Angle1 = 360 + Angle1
        End If
        If Angle2 < 0 Then
            Angle2 = 360 + Angle2
        End If
        If Angle1 > 360 Then
            Angle1 -= 360
        End If
        If Angle2 > 360 Then
            Angle2 -= 360
        End If
        ' Matches within 0.0001 for a difference of 0, 360, 180 or 540. For example, 10 and 190
        ' differ by 180 and match, and 0 and 360 match through the 360 test.
        If Math.Abs(Angle1 - Angle2) < 0.0001 _
        Or Math.Abs(Math.Abs(Angle1 - Angle2) - 360) < 0.0001 _
         Or Math.Abs(Math.Abs(Angle1 - Angle2) - 180) < 0.0001 _
          Or Math.Abs(Math.Abs(Math.Abs(Angle1 - Angle2) - 180) - 360) < 0.0001 Then
            Return True
        End If
        Return False
    End Function
End Class
