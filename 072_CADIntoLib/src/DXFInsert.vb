' Turns a DXF block reference into CadLib graphics. It looks up the referenced block in
' DxfInto.BlocksCol, colours the block's entities from the insert or its layer, and then either
' lets each entity draw itself or collects the geometry and appends it to the CadCore. Nested
' references are handled by recursion: TranObj carries a child's geometry into this insert's frame
' through RoatScalPt and rebuilds lines, arcs and circles with LayerObjectClass.ConstructGraphy.
' When isBlock is set, draw takes the collecting path instead: GetInsertObj1 builds groups,
' drawBlock1 moves them by (dx, dy), and ApendGraphy or ApendsubGraphy append them. Every append
' bumps the shared LoadCADClass.cadfid counter and tags the record with the block's id. Colours
' are written onto the block's stored entities, so the last insert that touched a shared block
' leaves its colours there.
Imports CadLib
Imports Func

Public Class DXFInsert
    Inherits DXFEntity

    ''' <summary>
    ''' Key into DxfInto.BlocksCol. Every method here first checks Contains on it and exits, or
    ''' returns Nothing, when the block is not registered. It also ends every union caption, after a
    ''' '|' separator.
    ''' </summary>
    Public BlockName As String = ""
    ''' <summary>
    ''' Insertion point of the reference. TranObj uses it as the target point of its second
    ''' RoatScalPt step, NestedInsert adds it to a child's position, and drawBlock offsets it by
    ''' (dx, dy) before testing it against the drawn extent.
    ''' </summary>
    Public x As Double
    Public y As Double
    ''' <summary>
    ''' Scale factors, 1 by default. Besides being passed to RoatScalPt, their signs choose one of
    ''' four arc-angle cases in TranObj, and xScaline alone scales radii.
    ''' </summary>
    Public xScaline As Double = 1
    Public yScaline As Double = 1
    ''' <summary>
    ''' Rotation of the reference. TranObj passes it to RoatScalPt and adds it to both arc angles
    ''' after the mirror case, so it is in the same units as the 360-based arc angles.
    ''' </summary>
    Public Angle As Double = 0
    ''' <summary>
    ''' Caption text for ApendsubGraphy, which writes it as Value, '|', then BlockName.
    ''' </summary>
    Public Value As String = ""
    ''' <summary>
    ''' Assigned by reference, not cloned, into every copy made by NestedInsert, GetInsertObj and
    ''' GetInsertObj1, so a change made through any copy is also seen through the stored insert.
    ''' </summary>
    Public tyInfoCol As New Collection
    ''' <summary>
    ''' Direct drawing path. With isBlock set, it hands off to drawBlock1, which builds and appends
    ''' geometry instead. Otherwise it walks the block's entities and asks each one to draw itself
    ''' relative to this insert, recursing through NestedInsert for child references. dx, dy and
    ''' Scaling are passed down unchanged to every level.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If isBlock = True Then
            drawBlock1(cad, dx, dy, Scaling)
            Exit Sub
        End If
        ' A missing block, a Nothing entity collection or an empty one each end the call silently,
        ' with nothing drawn.
        If DxfInto.BlocksCol.Contains(Me.BlockName) = False Then Exit Sub
        Dim block As BlockClass = DxfInto.BlocksCol.Item(Me.BlockName)
        If block.entityCol Is Nothing Then Exit Sub
        If block.entityCol.Count = 0 Then Exit Sub
        Dim entity As DXFEntity
        For Each entity In block.entityCol
            ' A child reference is not drawn through the five-argument overload. Its composed copy
            ' from NestedInsert runs this four-argument draw, so the copy's own isBlock flag again
            ' chooses the path and deeper levels recurse the same way.
            If TypeOf entity Is DXFInsert Then
                NestedInsert(CType(entity, DXFInsert)).draw(cad, dx, dy, Scaling)
            Else
                ' An empty colorDXF or 256 (the DXF ByLayer code) takes the colour of the layer
                ' named by this insert's layerName, not the entity's own layer, and only when that
                ' layer is in DxfInto.LayCol. A value of 0 (ByBlock) takes this insert's R, G and
                ' B. Any other value leaves the entity's colour as it is. The colour is written
                ' onto the entity stored in the block, so it persists after the call.
                If entity.colorDXF = "" Or entity.colorDXF = "256" Then
                    If DxfInto.LayCol.Contains(Me.layerName) Then
                        entity.R = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).R
                        entity.G = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).G
                        entity.B = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).B
                    End If
                ElseIf entity.colorDXF = "0" Then
                    entity.R = Me.R
                    entity.G = Me.G
                    entity.B = Me.B
                End If
                ' Me is passed as the insert, so the entity draws relative to this reference.
                entity.draw(cad, Me, dx, dy, Scaling)
            End If
        Next
    End Sub
    ''' <summary>
    ''' A copy of the nested insert ent placed in this insert's frame, for both draw overloads. It
    ''' is copied field by field so the stored block entity is not moved. Collection is a
    ''' reference type, so the copy shares tyInfoCol with the block's stored insert rather than
    ''' holding its own. Nested scale multiplies and position adds. For example, an outer scale
    ''' of 2 and inner 0.5 give 1, and an outer x of 100 with inner x of 5 gives 105. Angle is
    ''' taken from the nested insert alone.
    ''' </summary>
    Private Function NestedInsert(ByVal ent As DXFInsert) As DXFInsert
        Dim insert1 As New DXFInsert
        insert1.x = ent.x + x
        insert1.y = ent.y + y
        insert1.tyInfoCol = ent.tyInfoCol
        insert1.Value = ent.Value
        insert1.Angle = ent.Angle
        insert1.B = ent.B
        insert1.BlockName = ent.BlockName
        insert1.colorDXF = ent.colorDXF
        insert1.colorName = ent.colorName
        insert1.G = ent.G
        ' isBlock is copied, so the copy's draw picks the same path the stored child would.
        insert1.isBlock = ent.isBlock
        insert1.layerName = ent.layerName
        insert1.ltypeName = ent.ltypeName
        insert1.objWidth = ent.objWidth
        insert1.R = ent.R
        insert1.width = ent.width
        insert1.xScaline = ent.xScaline * xScaline
        insert1.yScaline = ent.yScaline * yScaline
        Return insert1
    End Function
    ''' <summary>
    ''' Same walk as the four-argument draw, but plain entities are drawn relative to the insert
    ''' argument instead of Me. The colour rule still reads this object's layer and colour. This
    ''' overload never checks isBlock itself, and child references are still composed by
    ''' NestedInsert from Me.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal scaling As Double)
        If DxfInto.BlocksCol.Contains(Me.BlockName) = False Then Exit Sub
        Dim block As BlockClass = DxfInto.BlocksCol.Item(Me.BlockName)
        If block.entityCol Is Nothing Then Exit Sub
        If block.entityCol.Count = 0 Then Exit Sub

        Dim entity As DXFEntity
        For Each entity In block.entityCol
            If TypeOf entity Is DXFInsert Then
                NestedInsert(CType(entity, DXFInsert)).draw(cad, dx, dy, scaling)
            Else
                If entity.colorDXF = "" Or entity.colorDXF = "256" Then
                    If DxfInto.LayCol.Contains(Me.layerName) Then
                        entity.R = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).R
                        entity.G = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).G
                        entity.B = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).B
                    End If
                ElseIf entity.colorDXF = "0" Then
                    entity.R = Me.R
                    entity.G = Me.G
                    entity.B = Me.B
                End If
                ' Here the insert passed in, not Me, is the frame handed to the entity.
                entity.draw(cad, insert, dx, dy, scaling)
            End If

        Next
    End Sub
    ''' <summary>
    ''' Carries one nested block's geometry, already built in the child's frame, into the frame of
    ''' insert (the parent reference) and returns it through reObj. Each point goes through two
    ''' RoatScalPt calls in fixed order: first with the insert's angle and x/y scales about the
    ''' parent block's base point, then with Scaling on both axes using the base point and the
    ''' insertion point. For a type not handled below, reObj keeps the value it came in with. Unlike
    ''' the Collection overload, PatternCode and PenCode are not carried over.
    ''' </summary>
    Private Sub TranObj(ByVal obj As GraphicsBlock, ByRef reObj As GraphicsBlock, ByVal insert As DXFInsert, ByVal Scaling As Double)
        Dim intersPt As New PointDouble(insert.x, insert.y)
        ' BasePt is read from the block that insert names before obj is tested for Nothing. That
        ' block must therefore be in DxfInto.BlocksCol, because indexing a Collection with an
        ' absent key throws.
        Dim BasePt As New PointDouble(DxfInto.BlocksCol(insert.BlockName).x, DxfInto.BlocksCol(insert.BlockName).y)
        If obj Is Nothing Then Exit Sub
        ' A union is rebuilt as a new union of transformed parts. Children other than text,
        ' polylines and arcs, ellipses included, are not carried over.
        If TypeOf obj Is UnionBlock Then
            Dim unionobj As New UnionBlock
            unionobj.data = New Collection
            Dim i As Integer
            For i = 1 To CType(obj, UnionBlock).data.Count
                Dim entity As GraphicsBlock = CType(obj, UnionBlock).data.Item(i)
                ' Text is moved in place. The original TextObjectBlock gets the new X and Y,
                ' CalcTextPos is rerun from that point at the text's own angle, and the same
                ' object, not a copy, goes into the new union.
                If TypeOf entity Is TextObjectBlock Then
                    Dim TextPT As PointDouble = New PointDouble(CType(entity, TextObjectBlock).x, CType(entity, TextObjectBlock).y)
                    RoatScalPt(TextPT, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                    RoatScalPt(TextPT, Scaling, Scaling, BasePt, intersPt)
                    With CType(entity, TextObjectBlock)
                        .X = TextPT.X
                        .Y = TextPT.Y
                    End With
                    Dim ptBase1 As New PointDouble(CType(entity, TextObjectBlock).x, CType(entity, TextObjectBlock).y)
                    CalcTextPos(CType(entity, TextObjectBlock), ptBase1, CType(entity, TextObjectBlock).angle)
                    unionobj.data.Add(CType(entity, TextObjectBlock))
                ElseIf TypeOf entity Is PolyLineBlock Then
                    Dim begPt As New PointDouble, endPt As New PointDouble
                    entity.GetBegEndPoint(begPt, endPt)
                    RoatScalPt(begPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                    RoatScalPt(begPt, Scaling, Scaling, BasePt, intersPt)
                    RoatScalPt(endPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                    RoatScalPt(endPt, Scaling, Scaling, BasePt, intersPt)
                    entity = LayerObjectClass.ConstructGraphy(begPt, endPt)
                    unionobj.data.Add(entity)
                ElseIf TypeOf entity Is ArcBlock Then
                    Dim OriginPt As New PointDouble
                    Dim Radius As Double
                    Dim tempEndAng As Double
                    Dim tempStartAng As Double
                    Dim startAng As Double
                    Dim EndAng As Double
                    ' Centre and radius are taken from the arc's bounding rectangle through
                    ' GetOriginPtByMbr and GetRadiusByMbr, not from stored centre or radius
                    ' fields.
                    OriginPt = GetOriginPtByMbr(entity.DblMbr)
                    Radius = GetRadiusByMbr(entity.DblMbr)
                    ' The stored angles become 360 minus their value before mirroring. For
                    ' example, StartAng 330 and EndAng 270 give tempStartAng 30 and tempEndAng 90.
                    tempEndAng = 360 - CType(entity, ArcBlock).EndAng
                    tempStartAng = 360 - CType(entity, ArcBlock).StartAng
                    Dim StartPT As New PointDouble, EndPT As New PointDouble
                    GetBegEndPt(entity, StartPT, EndPT)
                    RoatScalPt(OriginPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                    RoatScalPt(OriginPt, Scaling, Scaling, BasePt, intersPt)
                    RoatScalPt(StartPT, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                    RoatScalPt(StartPT, Scaling, Scaling, BasePt, intersPt)
                    RoatScalPt(EndPT, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                    RoatScalPt(EndPT, Scaling, Scaling, BasePt, intersPt)
                    ' The radius uses this object's xScaline, not insert's; every call in this
                    ' class passes Me as insert, so the two are equal. yScaline and Scaling leave
                    ' the radius unchanged.
                    Radius *= Math.Abs(xScaline)
                    ' Sign cases, using the 30 to 90 example. x positive with y negative swaps and
                    ' negates the angles, giving -90 to -30. x negative with y positive reflects
                    ' through 180, giving 90 to 150. Both negative adds 180, giving 210 to 270.
                    ' Any other sign pair, including a zero scale, keeps 30 to 90.
                    If insert.xScaline > 0 And insert.yScaline < 0 Then
                        startAng = -tempEndAng
                        EndAng = -tempStartAng
                    ElseIf insert.xScaline < 0 And insert.yScaline > 0 Then
                        startAng = 180 - tempEndAng
                        EndAng = 180 - tempStartAng
                    ElseIf insert.xScaline < 0 And insert.yScaline < 0 Then
                        startAng = tempStartAng + 180
                        EndAng = tempEndAng + 180
                    Else
                        startAng = tempStartAng
                        EndAng = tempEndAng
                    End If
                    ' Rotation is added after the mirror case. A 30 to 90 arc with both scales
                    ' negative and Angle 45 therefore ends as 255 to 315.
                    startAng += insert.Angle
                    EndAng += insert.Angle

                    entity = LayerObjectClass.ConstructGraphy(OriginPt, Radius, startAng, EndAng)
                    unionobj.data.Add(entity)
                Else

                End If
            Next
            ' The new union's bounding rectangle is recomputed from the rebuilt parts, because
            ' GetInsertObj and the append methods later read DblMbr from these pieces.
            LayerObjectClass.SetUnionDblMbr(unionobj)
            reObj = unionobj
        ElseIf TypeOf obj Is PolyLineBlock Then
            ' PS is the polyline's own array, not a copy. Whatever RoatScalPt writes into its
            ' elements is also seen through obj, and ConstructGraphy then builds the returned
            ' polyline from the same points.
            Dim PS() As PointDouble = CType(obj, PolyLineBlock).ps
            Dim i As Integer
            For i = 0 To PS.Length - 1
                RoatScalPt(PS(i), insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                RoatScalPt(PS(i), Scaling, Scaling, BasePt, intersPt)
            Next
            Dim entity As GraphicsBlock = LayerObjectClass.ConstructGraphy(PS)
            reObj = entity
        ElseIf TypeOf obj Is ArcBlock Then
            Dim entity As GraphicsBlock = obj
            Dim OriginPt As New PointDouble
            Dim Radius As Double
            Dim tempEndAng As Double
            Dim tempStartAng As Double
            Dim startAng As Double
            Dim EndAng As Double
            OriginPt = GetOriginPtByMbr(entity.DblMbr)
            Radius = GetRadiusByMbr(entity.DblMbr)
            tempEndAng = 360 - CType(entity, ArcBlock).EndAng
            tempStartAng = 360 - CType(entity, ArcBlock).StartAng
            RoatScalPt(OriginPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
            RoatScalPt(OriginPt, Scaling, Scaling, BasePt, intersPt)
            ' Same radius rule as in the union branch: only this object's xScaline scales it.
            Radius *= Math.Abs(xScaline)
            If insert.xScaline > 0 And insert.yScaline < 0 Then
                startAng = -tempEndAng
                EndAng = -tempStartAng
            ElseIf insert.xScaline < 0 And insert.yScaline > 0 Then
                startAng = 180 - tempEndAng
                EndAng = 180 - tempStartAng
            ElseIf insert.xScaline < 0 And insert.yScaline < 0 Then
                startAng = tempStartAng + 180
                EndAng = tempEndAng + 180
            Else
                startAng = tempStartAng
                EndAng = tempEndAng
            End If
            startAng += insert.Angle
            EndAng += insert.Angle
            entity = LayerObjectClass.ConstructGraphy(OriginPt, Radius, startAng, EndAng)
            reObj = entity
        ElseIf TypeOf obj Is EllipseBlock Then
            Dim entity As GraphicsBlock = obj
            Dim OriginPt As New PointDouble
            Dim Radius As Double
            OriginPt = GetOriginPtByMbr(entity.DblMbr)
            Radius = GetRadiusByMbr(entity.DblMbr)
            RoatScalPt(OriginPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
            RoatScalPt(OriginPt, Scaling, Scaling, BasePt, intersPt)
            Radius *= Math.Abs(xScaline)
            entity = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 0, 360)
            reObj = entity
        End If
    End Sub
    ''' <summary>
    ''' Same transform as the GraphicsBlock overload, applied to the grouped form that GetInsertObj1
    ''' returns. data is a collection of groups, each a collection of GraphicsBlocks, and reData
    ''' gets one group per input group, in the same order. Nothing entries and unhandled types are
    ''' skipped, and every rebuilt piece takes the PatternCode and PenCode of its source.
    ''' </summary>
    Private Sub TranObj(ByVal data As Collection, ByRef reData As Collection, ByVal insert As DXFInsert, ByVal Scaling As Double)
        ' When data is Nothing, reData keeps whatever value the caller passed.
        If data Is Nothing Then Exit Sub
        reData = New Collection
        Dim intersPt As New PointDouble(insert.x, insert.y)
        Dim BasePt As New PointDouble(DxfInto.BlocksCol(insert.BlockName).x, DxfInto.BlocksCol(insert.BlockName).y)
        Dim newentity As GraphicsBlock = Nothing

        Dim i As Integer
        Dim j As Integer
        Dim subdata As Collection
        Dim data1 As Collection
        For i = 1 To data.Count
            data1 = New Collection
            ' Each element of data must be a Collection; the late-bound assignment fails for
            ' anything else.
            subdata = data(i)
            For j = 1 To subdata.Count
                Dim obj As GraphicsBlock = subdata(j)
                ' Nothing entries are skipped here, so they never reach the type tests below.
                If obj Is Nothing Then Continue For
                If TypeOf obj Is UnionBlock Then
                    Dim unionobj As New UnionBlock
                    unionobj.data = New Collection
                    Dim h As Integer
                    For h = 1 To CType(obj, UnionBlock).data.Count
                        Dim entity As GraphicsBlock = CType(obj, UnionBlock).data.Item(h)
                        If TypeOf entity Is TextObjectBlock Then
                            Dim TextPT As PointDouble = New PointDouble(CType(entity, TextObjectBlock).x, CType(entity, TextObjectBlock).y)
                            RoatScalPt(TextPT, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                            RoatScalPt(TextPT, Scaling, Scaling, BasePt, intersPt)
                            With CType(entity, TextObjectBlock)
                                .X = TextPT.X
                                .Y = TextPT.Y
                            End With
                            Dim ptBase1 As New PointDouble(CType(entity, TextObjectBlock).x, CType(entity, TextObjectBlock).y)
                            CalcTextPos(CType(entity, TextObjectBlock), ptBase1, CType(entity, TextObjectBlock).angle)
                            unionobj.data.Add(CType(entity, TextObjectBlock))
                        ElseIf TypeOf entity Is PolyLineBlock Then
                            Dim begPt As New PointDouble, endPt As New PointDouble
                            entity.GetBegEndPoint(begPt, endPt)
                            RoatScalPt(begPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                            RoatScalPt(begPt, Scaling, Scaling, BasePt, intersPt)
                            RoatScalPt(endPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                            RoatScalPt(endPt, Scaling, Scaling, BasePt, intersPt)
                            entity = LayerObjectClass.ConstructGraphy(begPt, endPt)
                            unionobj.data.Add(entity)
                        ElseIf TypeOf entity Is ArcBlock Then
                            Dim OriginPt As New PointDouble
                            Dim Radius As Double
                            Dim tempEndAng As Double
                            Dim tempStartAng As Double
                            Dim startAng As Double
                            Dim EndAng As Double
                            OriginPt = GetOriginPtByMbr(entity.DblMbr)
                            Radius = GetRadiusByMbr(entity.DblMbr)
                            tempEndAng = 360 - CType(entity, ArcBlock).EndAng
                            tempStartAng = 360 - CType(entity, ArcBlock).StartAng
                            Dim StartPT As New PointDouble, EndPT As New PointDouble
                            GetBegEndPt(entity, StartPT, EndPT)
                            RoatScalPt(OriginPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                            RoatScalPt(OriginPt, Scaling, Scaling, BasePt, intersPt)
                            RoatScalPt(StartPT, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                            RoatScalPt(StartPT, Scaling, Scaling, BasePt, intersPt)
                            RoatScalPt(EndPT, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                            RoatScalPt(EndPT, Scaling, Scaling, BasePt, intersPt)
                            ' As in the other overload, the radius follows this object's xScaline
                            ' only.
                            Radius *= Math.Abs(xScaline)
                            If insert.xScaline > 0 And insert.yScaline < 0 Then
                                startAng = -tempEndAng
                                EndAng = -tempStartAng
                            ElseIf insert.xScaline < 0 And insert.yScaline > 0 Then
                                startAng = 180 - tempEndAng
                                EndAng = 180 - tempStartAng
                            ElseIf insert.xScaline < 0 And insert.yScaline < 0 Then
                                startAng = tempStartAng + 180
                                EndAng = tempEndAng + 180
                            Else
                                startAng = tempStartAng
                                EndAng = tempEndAng
                            End If
                            startAng += insert.Angle
                            EndAng += insert.Angle

                            entity = LayerObjectClass.ConstructGraphy(OriginPt, Radius, startAng, EndAng)
                            unionobj.data.Add(entity)
                        Else

                        End If
                    Next
                    LayerObjectClass.SetUnionDblMbr(unionobj)
                    ' The rebuilt union takes the source union's PatternCode and PenCode, which
                    ' ApendsubGraphy later reads when it appends the union.
                    unionobj.PatternCode = obj.PatternCode
                    unionobj.PenCode = obj.PenCode
                    data1.Add(unionobj)
                ElseIf TypeOf obj Is PolyLineBlock Then
                    ' As above, PS is the source polyline's own array, so the transformed points
                    ' are also visible through obj.
                    Dim PS() As PointDouble = CType(obj, PolyLineBlock).ps
                    Dim k As Integer
                    For k = 0 To PS.Length - 1
                        RoatScalPt(PS(k), insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                        RoatScalPt(PS(k), Scaling, Scaling, BasePt, intersPt)
                    Next
                    newentity = LayerObjectClass.ConstructGraphy(PS)
                    newentity.PatternCode = obj.PatternCode
                    newentity.PenCode = obj.PenCode
                    data1.Add(newentity)
                ElseIf TypeOf obj Is ArcBlock Then
                    Dim entity As GraphicsBlock = obj
                    Dim OriginPt As New PointDouble
                    Dim Radius As Double
                    Dim tempEndAng As Double
                    Dim tempStartAng As Double
                    Dim startAng As Double
                    Dim EndAng As Double
                    OriginPt = GetOriginPtByMbr(entity.DblMbr)
                    Radius = GetRadiusByMbr(entity.DblMbr)
                    tempEndAng = 360 - CType(entity, ArcBlock).EndAng
                    tempStartAng = 360 - CType(entity, ArcBlock).StartAng
                    RoatScalPt(OriginPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                    RoatScalPt(OriginPt, Scaling, Scaling, BasePt, intersPt)
                    Radius *= Math.Abs(xScaline)
                    If insert.xScaline > 0 And insert.yScaline < 0 Then
                        startAng = -tempEndAng
                        EndAng = -tempStartAng
                    ElseIf insert.xScaline < 0 And insert.yScaline > 0 Then
                        startAng = 180 - tempEndAng
                        EndAng = 180 - tempStartAng
                    ElseIf insert.xScaline < 0 And insert.yScaline < 0 Then
                        startAng = tempStartAng + 180
                        EndAng = tempEndAng + 180
                    Else
                        startAng = tempStartAng
                        EndAng = tempEndAng
                    End If
                    startAng += insert.Angle
                    EndAng += insert.Angle

                    newentity = LayerObjectClass.ConstructGraphy(OriginPt, Radius, startAng, EndAng)
                    newentity.PatternCode = obj.PatternCode
                    newentity.PenCode = obj.PenCode
                    data1.Add(newentity)
                ElseIf TypeOf obj Is EllipseBlock Then
                    Dim entity As GraphicsBlock = obj
                    Dim OriginPt As New PointDouble
                    Dim Radius As Double
                    OriginPt = GetOriginPtByMbr(entity.DblMbr)
                    Radius = GetRadiusByMbr(entity.DblMbr)
                    RoatScalPt(OriginPt, insert.Angle, insert.xScaline, insert.yScaline, BasePt)
                    RoatScalPt(OriginPt, Scaling, Scaling, BasePt, intersPt)
                    Radius *= Math.Abs(xScaline)
                    newentity = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 0, 360)
                    newentity.PatternCode = obj.PatternCode
                    newentity.PenCode = obj.PenCode
                    data1.Add(newentity)
                Else

                End If
            Next
            ' Empty groups are dropped, so every group in reData has at least one item.
            ' GetInsertObj1 relies on this when it reads the first item of the first group.
            If data1.Count = 0 Then Continue For
            reData.Add(data1)
        Next

    End Sub
    ''' <summary>
    ''' Single-union counterpart of drawBlock1. It builds the whole reference with GetInsertObj,
    ''' moves it by (dx, dy), may add a small marker circle, then appends text pieces one by one and
    ''' everything else as one union on the layer's fno. Nothing is appended unless the block
    ''' exists, this insert's layerName has a code in LoadCADClass.fnos, and SetSrcGraphPen
    ''' succeeds.
    ''' </summary>
    Private Sub drawBlock(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If DxfInto.BlocksCol.Contains(Me.BlockName) = False Then Exit Sub
        Dim block As BlockClass = DxfInto.BlocksCol.Item(Me.BlockName)
        If block.entityCol Is Nothing Then Exit Sub
        If block.entityCol.Count = 0 Then Exit Sub
        Dim MRstr As String = ""
        Dim entity As DXFEntity
        ' MRstr comes from the first DXFAttrib or DXFAttdef in block order. The loop stops there,
        ' so later attributes are ignored, and MRstr stays empty when the block has none.
        For Each entity In block.entityCol
            If TypeOf entity Is DXFAttrib Then
                If MRstr = "" Then
                    MRstr = CType(entity, DXFAttrib).MRstr
                    Exit For
                End If
            ElseIf TypeOf entity Is DXFAttdef Then
                If MRstr = "" Then
                    MRstr = CType(entity, DXFAttdef).MRstr
                    Exit For
                End If
            End If
        Next
        Dim fno As Integer
        ' A reference on a layer with no code in LoadCADClass.fnos is skipped entirely.
        If LoadCADClass.fnos.Contains(layerName) Then
            fno = LoadCADClass.fnos.Item(layerName)
        Else
            Exit Sub
        End If
        Dim pencode As Integer = 1
        ' pencode starts at 1 and is passed to SetSrcGraphPen together with this insert's colour
        ' and width. A False return stops the call before anything is built.
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, pencode) = False Then Exit Sub
        Dim PT As New PointDouble(dx, dy)
        Dim BasePT As New PointDouble(0, 0)
        Dim IntersPT As New PointDouble(dx, dy)
        ' The geometry is built at dx = dy = 0 and then moved as a whole. Distance is the length
        ' from the origin to (dx, dy), for example 5 for (3, 4), and Angle is the direction
        ' GetLineAngle gives for that pair. GetMoveObj uses both to shift every piece.
        Dim Distance As Double = CalcDistance(BasePT, IntersPT)
        Dim Angle As Double = GetLineAngle(PT, BasePT)
        Dim pt1 As New PointDouble(dx * 2, dy * 2)
        Dim Distancecc As Double = CalcDistance(PT, pt1)
        Dim InsertEntity As GraphicsBlock
        InsertEntity = Nothing
        InsertEntity = Me.GetInsertObj(cad, dx, dy, Scaling)
        Dim unionobj As UnionBlock
        Dim movedEntity As GraphicsBlock = Nothing
        LayerObjectClass.GetMoveObj(InsertEntity, Distance, Angle, movedEntity)
        ' GetInsertObj returns a UnionBlock, and its moved result is used as one from here on.
        unionobj = movedEntity
        ' The insertion point is offset by the same (dx, dy), so it can be compared with the moved
        ' extent.
        Dim IntersPT1 As New PointDouble(x + dx, y + dy)
        Dim MBR As New MBRDoubleVar
        Dim VctMBR As New PointDouble
        Dim DistanceMBR As Double
        Dim ps() As PointDouble = Nothing
        ' The union's points are gathered into ps by UnionTransPs, SetDblMbr fills MBR from them,
        ' and the rectangle's centre is then measured against the offset insertion point.
        LayerObjectClass.UnionTransPs(unionobj, ps)
        LayerObjectClass.SetDblMbr(ps, MBR)
        VctMBR = GetOriginPtByMbr(MBR)
        DistanceMBR = CalcDistance(VctMBR, IntersPT1)
        Dim d As Double = 0
        Dim w As Double = MBR.XMax - MBR.XMin
        Dim h As Double = MBR.YMax - MBR.YMin
        ' d is half the larger side of the extent, so d * 2 is that side. Example: a 10 by 4
        ' extent gives d = 5, so a centre 6 units from the insertion point is under 10 and the
        ' marker is added.
        If w > h Then
            d = w / 2
        Else
            d = h / 2
        End If
        If DistanceMBR < d * 2 Then
            ' The marker is a radius-1, 0 to 360 arc at the offset insertion point. It is added to
            ' the union before texts are split off, so it goes out with the non-text pieces.
            Dim textobj As ArcBlock = LayerObjectClass.ConstructGraphy(IntersPT1, 1, 0, 360)
            unionobj.data.Add(textobj)
        End If
        Dim unionObj1 As New UnionBlock
        Dim j As Integer
        For j = 1 To unionobj.data.Count
            Dim graphEntity As GraphicsBlock = unionobj.data(j)
            ' Each text piece gets its own record, captioned with its text and appended under its
            ' own PatternCode. Everything else is collected into one union.
            If TypeOf graphEntity Is TextObjectBlock Then
                Dim cadText As New GraphyRec
                ' The shared counter is bumped before use, so each record gets a fresh fid and the
                ' ids keep rising across all inserts loaded.
                LoadCADClass.cadfid += 1
                cadText.fid = LoadCADClass.cadfid
                cadText.caption = CType(graphEntity, TextObjectBlock).TextStr
                cadText.status = DxfInto.BlocksCol.Item(BlockName).id
                cad.AppendObject(graphEntity.PatternCode, graphEntity, cadText)
            Else
                unionObj1.data.Add(graphEntity)
            End If
        Next
        Dim cadGraphy1 As New GraphyRec
        LoadCADClass.cadfid += 1
        cadGraphy1.fid = LoadCADClass.cadfid
        ' The union's record is captioned MRstr, '|', then BlockName. Its status is the block's
        ' id, the same status its text records get.
        cadGraphy1.caption = MRstr & "|" & BlockName
        cadGraphy1.status = DxfInto.BlocksCol.Item(BlockName).id
        unionObj1.PenCode = pencode
        cad.AppendObject(fno, unionObj1, cadGraphy1)
    End Sub
    ''' <summary>
    ''' Grouped path used by draw when isBlock is set. GetInsertObj1 builds the reference as groups
    ''' at dx = dy = 0, GetMoveObj shifts them by (dx, dy) into movedData, and ApendGraphy appends
    ''' them. The layer code, pen code and MRstr are found the same way as in drawBlock, with the
    ''' same early exits.
    ''' </summary>
    Private Sub drawBlock1(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If DxfInto.BlocksCol.Contains(Me.BlockName) = False Then Exit Sub
        Dim block As BlockClass = DxfInto.BlocksCol.Item(Me.BlockName)
        If block.entityCol Is Nothing Then Exit Sub
        If block.entityCol.Count = 0 Then Exit Sub
        Dim MRstr As String = ""
        Dim entity As DXFEntity
        For Each entity In block.entityCol
            If TypeOf entity Is DXFAttrib Then
                If MRstr = "" Then
                    MRstr = CType(entity, DXFAttrib).MRstr
                    Exit For
                End If
            ElseIf TypeOf entity Is DXFAttdef Then
                If MRstr = "" Then
                    MRstr = CType(entity, DXFAttdef).MRstr
                    Exit For
                End If
            End If
        Next
        Dim fno As Integer
        If LoadCADClass.fnos.Contains(layerName) Then
            fno = LoadCADClass.fnos.Item(layerName)
        Else
            Exit Sub
        End If
        Dim pencode As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, pencode) = False Then Exit Sub
        Dim PT As New PointDouble(dx, dy)
        Dim BasePT As New PointDouble(0, 0)
        Dim IntersPT As New PointDouble(dx, dy)
        Dim Distance As Double = CalcDistance(BasePT, IntersPT)
        Dim Angle As Double = GetLineAngle(PT, BasePT)
        Dim pt1 As New PointDouble(dx * 2, dy * 2)
        Dim Distancecc As Double = CalcDistance(PT, pt1)
        Dim InsertEntity As Collection
        InsertEntity = Me.GetInsertObj1(cad, dx, dy, Scaling)
        Dim movedData As Collection = Nothing
        LayerObjectClass.GetMoveObj(InsertEntity, Distance, Angle, movedData)

        Dim data As New Collection
        ' MRstr becomes the caption of the combined union in ApendGraphy's branch for 50 groups or
        ' fewer.
        ApendGraphy(cad, fno, pencode, movedData, MRstr)
    End Sub
    ''' <summary>
    ''' Appends one group for ApendGraphy's branch for more than 50 groups. With more than 50 items,
    ''' each item gets its own record: unions are rebuilt with full-circle arcs split, and texts go
    ''' out alone. With 50 items or fewer, texts still go out alone and everything else, union
    ''' children included, is merged into one union. Captions here use Value, not the MRstr that
    ''' ApendGraphy uses.
    ''' </summary>
    Private Sub ApendsubGraphy(ByVal cad As CadLib.CadCore, ByVal data As Collection)
        Dim ObjCode As Integer = 0
        Dim PenCode As Integer = 0
        Dim PatternCode As Integer = 0
        PenCode = 0
        PatternCode = 0
        Dim subcount As Integer = data.Count
        ObjCode = 0
        ' The 50 counts items in this one group: a 51-item group takes the per-item branch, while
        ' a 50-item group is merged.
        If subcount > 50 Then
            Dim data1 As New Collection
            Dim j As Integer
            For j = 1 To data.Count
                Dim unionobj As GraphicsBlock = data(j)
                If TypeOf unionobj Is UnionBlock Then
                    Dim h As Integer
                    ' Texts inside a union are pulled out into their own records before the rest
                    ' of the union is appended.
                    For h = 1 To CType(unionobj, UnionBlock).data.Count
                        Dim entity As GraphicsBlock = CType(unionobj, UnionBlock).data.Item(h)

                        If TypeOf entity Is TextObjectBlock Then
                            Dim cadText As New GraphyRec
                            LoadCADClass.cadfid += 1
                            cadText.fid = LoadCADClass.cadfid
                            cadText.caption = CType(entity, TextObjectBlock).TextStr
                            cadText.status = DxfInto.BlocksCol.Item(BlockName).id
                            cad.AppendObject(entity.PatternCode, entity, cadText)
                        Else
                            If TypeOf entity Is ArcBlock Then
                                Dim n1, n2 As Double
                                n2 = 360 - CType(entity, ArcBlock).EndAng
                                n1 = 360 - CType(entity, ArcBlock).StartAng
                                ' n1 - n2 equals EndAng - StartAng. An arc spanning more than 359
                                ' degrees, such as 0 to 360, is therefore replaced by two half
                                ' arcs, 0 to 180 and 180 to 360, on the same centre and radius.
                                If (n1 - n2) > 359 Then
                                    Dim OriginPt As PointDouble = GetOriginPtByMbr(entity.DblMbr)
                                    Dim Radius As Double = GetRadiusByMbr(entity.DblMbr)
                                    Dim entity1 As ArcBlock = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 0, 180)
                                    Dim entity2 As ArcBlock = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 180, 360)
                                    data1.Add(entity1)
                                    data1.Add(entity2)
                                    Continue For
                                End If

                            End If
                            data1.Add(entity)
                        End If
                    Next
                    Dim entityObj As New UnionBlock
                    entityObj.data = data1
                    ' data1 is reset after each union, so the parts of one union never carry into
                    ' the next.
                    data1 = New Collection
                    Dim cadGraphy1 As New GraphyRec
                    LoadCADClass.cadfid += 1
                    cadGraphy1.fid = LoadCADClass.cadfid
                    cadGraphy1.caption = Value & "|" & BlockName
                    cadGraphy1.status = DxfInto.BlocksCol.Item(BlockName).id
                    entityObj.PenCode = unionobj.PenCode
                    entityObj.PatternCode = unionobj.PatternCode
                    ' A rebuilt union is appended under its source PatternCode, whereas a plain
                    ' piece in the Else branch below goes out under its own ObjCode.
                    cad.AppendObject(unionobj.PatternCode, entityObj, cadGraphy1)
                ElseIf TypeOf unionobj Is TextObjectBlock Then
                    Dim cadText As New GraphyRec
                    LoadCADClass.cadfid += 1
                    cadText.fid = LoadCADClass.cadfid
                    cadText.caption = CType(unionobj, TextObjectBlock).TextStr
                    cadText.status = DxfInto.BlocksCol.Item(BlockName).id
                    cad.AppendObject(unionobj.PatternCode, unionobj, cadText)
                Else
                    Dim cadGraphy1 As New GraphyRec
                    LoadCADClass.cadfid += 1
                    cadGraphy1.fid = LoadCADClass.cadfid
                    cadGraphy1.caption = Value & "|" & BlockName
                    cadGraphy1.status = DxfInto.BlocksCol.Item(BlockName).id
                    cad.AppendObject(unionobj.ObjCode, unionobj, cadGraphy1)
                End If
            Next
        Else
            Dim data1 As New Collection
            Dim j As Integer
            For j = 1 To data.Count
                ' Merging branch: texts are appended at once, and every other piece is gathered
                ' into data1 for a single union record.
                Dim entity As GraphicsBlock = data(j)
                If TypeOf entity Is TextObjectBlock Then
                    Dim cadText As New GraphyRec
                    LoadCADClass.cadfid += 1
                    cadText.fid = LoadCADClass.cadfid
                    cadText.caption = CType(entity, TextObjectBlock).TextStr
                    cadText.status = DxfInto.BlocksCol.Item(BlockName).id
                    cad.AppendObject(entity.PatternCode, entity, cadText)
                Else
                    If TypeOf entity Is UnionBlock Then
                        ' ObjCode, PenCode and PatternCode are overwritten by every non-text item,
                        ' so the merged union uses the codes of the last such item in the group.
                        ObjCode = entity.ObjCode
                        PenCode = entity.PenCode
                        PatternCode = entity.PatternCode
                        Dim h As Integer
                        For h = 1 To CType(entity, UnionBlock).data.Count
                            Dim en As GraphicsBlock = CType(entity, UnionBlock).data.Item(h)
                            If TypeOf en Is TextObjectBlock Then
                                Dim cadText As New GraphyRec
                                LoadCADClass.cadfid += 1
                                cadText.fid = LoadCADClass.cadfid
                                cadText.caption = CType(en, TextObjectBlock).TextStr
                                cadText.status = DxfInto.BlocksCol.Item(BlockName).id
                                cad.AppendObject(en.PatternCode, en, cadText)
                            Else
                                If TypeOf en Is ArcBlock Then
                                    Dim n1, n2 As Double
                                    n2 = 360 - CType(en, ArcBlock).EndAng
                                    n1 = 360 - CType(en, ArcBlock).StartAng
                                    ' Same full-circle split as in the per-item branch: a span
                                    ' above 359 degrees becomes two half arcs.
                                    If (n1 - n2) > 359 Then
                                        Dim OriginPt As PointDouble = GetOriginPtByMbr(en.DblMbr)
                                        Dim Radius As Double = GetRadiusByMbr(en.DblMbr)
                                        Dim entity1 As ArcBlock = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 0, 180)
                                        Dim entity2 As ArcBlock = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 180, 360)
                                        data1.Add(entity1)
                                        data1.Add(entity2)
                                        Continue For
                                    End If

                                End If
                                data1.Add(en)
                            End If
                        Next
                    Else
                        ObjCode = entity.ObjCode
                        PenCode = entity.PenCode
                        PatternCode = entity.PatternCode
                        data1.Add(entity)
                    End If
                End If
            Next

            ' A group made only of texts has already been fully appended, so no union record is
            ' made for it.
            If data1.Count = 0 Then Exit Sub
            Dim unionObj1 As New UnionBlock
            unionObj1.data = data1
            Dim cadGraphy1 As New GraphyRec
            LoadCADClass.cadfid += 1
            cadGraphy1.fid = LoadCADClass.cadfid
            cadGraphy1.caption = Value & "|" & BlockName
            cadGraphy1.status = DxfInto.BlocksCol.Item(BlockName).id
            unionObj1.PenCode = PenCode
            ' The merged union's own ObjCode is set to &H3F&, while AppendObject's first argument
            ' is the last non-text item's ObjCode.
            unionObj1.ObjCode = &H3F&
            cad.AppendObject(ObjCode, unionObj1, cadGraphy1)
        End If
    End Sub
    ''' <summary>
    ''' Appends the groups from drawBlock1. With more than 50 groups, each group goes to
    ''' ApendsubGraphy, and fno, pencode and captionText play no part in that branch. Otherwise
    ''' every text is appended alone, and all other pieces from all groups, union children
    ''' flattened, become one union on fno with pencode. That union is captioned captionText, '|',
    ''' then BlockName.
    ''' </summary>
    Private Sub ApendGraphy(ByVal cad As CadLib.CadCore, ByVal fno As Integer, ByVal pencode As Integer, ByVal data As Collection, ByVal captionText As String)
        Dim objcode As Integer = 0
        If data Is Nothing Then Exit Sub
        Dim data1 As New Collection
        If data.Count > 50 Then
            Dim i As Integer
            For i = 1 To data.Count
                Dim subdata As Collection = data.Item(i)
                ApendsubGraphy(cad, subdata)
            Next
        Else
            For Each subdata As Collection In data
                For Each entity As GraphicsBlock In subdata
                    If entity Is Nothing Then Continue For
                    If TypeOf entity Is UnionBlock Then
                        For Each en As GraphicsBlock In CType(entity, UnionBlock).data
                            If TypeOf en Is TextObjectBlock Then
                                ' The text's ObjCode is read before it is overwritten with &H11.
                                ' The record is therefore appended under the original code, while
                                ' the object itself keeps &H11 afterwards.
                                Dim objcode1 As Integer = CType(en, TextObjectBlock).ObjCode
                                Dim cadText As New GraphyRec
                                LoadCADClass.cadfid += 1
                                cadText.fid = LoadCADClass.cadfid
                                cadText.caption = CType(en, TextObjectBlock).TextStr
                                cadText.status = DxfInto.BlocksCol.Item(BlockName).id
                                en.ObjCode = &H11
                                cad.AppendObject(objcode1, en, cadText)
                            Else
                                data1.Add(en)
                            End If
                        Next

                    ElseIf TypeOf entity Is TextObjectBlock Then
                        Dim objcode1 As Integer = CType(entity, TextObjectBlock).ObjCode
                        entity.ObjCode = &H11
                        Dim cadText As New GraphyRec
                        LoadCADClass.cadfid += 1
                        cadText.fid = LoadCADClass.cadfid
                        cadText.caption = CType(entity, TextObjectBlock).TextStr
                        cadText.status = DxfInto.BlocksCol.Item(BlockName).id
                        cad.AppendObject(objcode1, entity, cadText)
                    Else
                        data1.Add(entity)
                    End If
                Next
            Next
            ' In this branch arcs of any span are passed through unsplit, and every non-text piece
            ' from every group shares this one union and record.
            Dim unionObj1 As New UnionBlock
            unionObj1.data = data1
            Dim cadGraphy1 As New GraphyRec
            LoadCADClass.cadfid += 1
            cadGraphy1.fid = LoadCADClass.cadfid
            cadGraphy1.caption = captionText & "|" & BlockName
            cadGraphy1.status = DxfInto.BlocksCol.Item(BlockName).id
            unionObj1.PenCode = pencode
            cad.AppendObject(fno, unionObj1, cadGraphy1)
        End If

    End Sub
    ''' <summary>
    ''' Builds the whole reference as one flat UnionBlock in this insert's frame. It returns Nothing
    ''' only when the block is missing or has no entities. Plain entities come from GetdrawObj
    ''' relative to Me. A child reference is copied, built by a recursive GetInsertObj, and then
    ''' carried into this frame by TranObj. Block references must not form a cycle, because each
    ''' level recurses into the block it names.
    ''' </summary>
    Public Function GetInsertObj(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double) As GraphicsBlock
        If DxfInto.BlocksCol.Contains(Me.BlockName) = False Then Return Nothing
        Dim block As BlockClass = DxfInto.BlocksCol.Item(Me.BlockName)
        If block.entityCol Is Nothing Then Return Nothing
        If block.entityCol.Count = 0 Then Return Nothing
        Dim unionobj As New UnionBlock
        Dim entity As DXFEntity
        For Each entity In block.entityCol
            ' Same colour rule as draw, but applied before the type test, so a child reference is
            ' coloured too and its copy takes those values.
            If entity.colorDXF = "" Or entity.colorDXF = "256" Then
                If DxfInto.LayCol.Contains(Me.layerName) Then
                    entity.R = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).R
                    entity.G = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).G
                    entity.B = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).B
                End If
            ElseIf entity.colorDXF = "0" Then
                entity.R = Me.R
                entity.G = Me.G
                entity.B = Me.B
            End If
            Dim entityobj As GraphicsBlock = Nothing
            If TypeOf (entity) Is DXFInsert Then
                Dim DXFInsert As DXFInsert = entity
                ' Unlike NestedInsert, this copy keeps the child's own x, y and scales without
                ' combining them with this insert's. The parent's transform is applied afterwards
                ' by TranObj, which is passed Me.
                Dim insert As New DXFInsert
                insert.x = DXFInsert.x
                insert.y = DXFInsert.y
                insert.tyInfoCol = DXFInsert.tyInfoCol
                insert.Value = DXFInsert.Value
                insert.Angle = DXFInsert.Angle
                insert.B = DXFInsert.B
                insert.BlockName = DXFInsert.BlockName
                insert.colorDXF = DXFInsert.colorDXF
                insert.colorName = DXFInsert.colorName
                insert.G = DXFInsert.G
                insert.isBlock = DXFInsert.isBlock
                insert.layerName = DXFInsert.layerName
                insert.ltypeName = DXFInsert.ltypeName
                insert.objWidth = DXFInsert.objWidth
                insert.R = DXFInsert.R
                insert.width = DXFInsert.width
                insert.xScaline = DXFInsert.xScaline
                insert.yScaline = DXFInsert.yScaline
                ' The child is built at zero offset in its own frame, with the same Scaling.
                Dim newentity As GraphicsBlock = insert.GetInsertObj(cad, 0, 0, Scaling)
                TranObj(newentity, entityobj, Me, Scaling)
            Else
                entityobj = entity.GetdrawObj(cad, Me, 0, 0, Scaling)
            End If
            ' Unions are opened one level and their children added directly. An ellipse is
            ' replaced by two half arcs, 0 to 180 and 180 to 360, taken from its bounding
            ' rectangle. A Nothing result adds nothing.
            If entityobj Is Nothing Then
                Continue For
            ElseIf TypeOf entityobj Is UnionBlock Then
                Dim entityCol As Collection = CType(entityobj, UnionBlock).data
                Dim i As Integer
                For i = 1 To entityCol.Count
                    unionobj.data.Add(entityCol.Item(i))
                Next
            ElseIf TypeOf entityobj Is EllipseBlock Then
                Dim OriginPt As PointDouble = GetOriginPtByMbr(entityobj.DblMbr)
                Dim Radius As Double = GetRadiusByMbr(entityobj.DblMbr)
                Dim entity1 As ArcBlock = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 0, 180)
                Dim entity2 As ArcBlock = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 180, 360)
                unionobj.data.Add(entity1)
                unionobj.data.Add(entity2)
            Else
                unionobj.data.Add(entityobj)
            End If
        Next
        Return unionobj
    End Function
    ''' <summary>
    ''' Grouped counterpart of GetInsertObj. It returns a collection of groups, each a non-empty
    ''' collection of GraphicsBlocks, or Nothing when the block is missing or empty. Each plain
    ''' entity becomes a group of its own, and an ellipse becomes a group of two half arcs carrying
    ''' the ellipse's codes. A child reference adds its groups as TranObj returns them, or, when it
    ''' yields exactly one group, a single merged union.
    ''' </summary>
    Public Function GetInsertObj1(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double) As Collection
        If DxfInto.BlocksCol.Contains(Me.BlockName) = False Then Return Nothing
        Dim block As BlockClass = DxfInto.BlocksCol.Item(Me.BlockName)
        If block.entityCol Is Nothing Then Return Nothing
        If block.entityCol.Count = 0 Then Return Nothing
        Dim unionobj1 As New Collection
        Dim entity As DXFEntity
        For Each entity In block.entityCol
            ' Same colour rule as GetInsertObj, written onto the stored entities before anything
            ' is built.
            If entity.colorDXF = "" Or entity.colorDXF = "256" Then
                If DxfInto.LayCol.Contains(Me.layerName) Then
                    entity.R = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).R
                    entity.G = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).G
                    entity.B = CType(DxfInto.LayCol.Item(Me.layerName), LayerClass).B
                End If
            ElseIf entity.colorDXF = "0" Then
                entity.R = Me.R
                entity.G = Me.G
                entity.B = Me.B
            End If
            Dim entityobj As GraphicsBlock = Nothing
            If TypeOf (entity) Is DXFInsert Then
                Dim DXFInsert As DXFInsert = entity
                ' As in GetInsertObj, the copy keeps the child's own placement, and TranObj
                ' applies this insert's transform to the result.
                Dim insert As New DXFInsert
                insert.x = DXFInsert.x
                insert.y = DXFInsert.y
                insert.tyInfoCol = DXFInsert.tyInfoCol
                insert.Value = DXFInsert.Value
                insert.Angle = DXFInsert.Angle
                insert.B = DXFInsert.B
                insert.BlockName = DXFInsert.BlockName
                insert.colorDXF = DXFInsert.colorDXF
                insert.colorName = DXFInsert.colorName
                insert.G = DXFInsert.G
                insert.isBlock = DXFInsert.isBlock
                insert.layerName = DXFInsert.layerName
                insert.ltypeName = DXFInsert.ltypeName
                insert.objWidth = DXFInsert.objWidth
                insert.R = DXFInsert.R
                insert.width = DXFInsert.width
                insert.xScaline = DXFInsert.xScaline
                insert.yScaline = DXFInsert.yScaline
                Dim data As Collection = insert.GetInsertObj1(cad, 0, 0, Scaling)
                ' A child whose block is missing or empty returns Nothing and adds no group.
                If data Is Nothing Then Continue For
                Dim data1 As Collection = Nothing
                TranObj(data, data1, Me, Scaling)
                ' Several groups from a child are kept separate; for example, three groups add
                ' three entries here.
                If data1.Count > 1 Then
                    Dim i As Integer
                    For i = 1 To data1.Count
                        unionobj1.Add(data1(i))
                    Next
                Else
                    ' Exactly one group is merged: its items, with unions opened one level, go
                    ' into one new union. For example, a group holding a union of four lines and
                    ' one text gives a union of five items.
                    If data1.Count = 0 Then Continue For
                    entityobj = New UnionBlock
                    CType(entityobj, UnionBlock).data = New Collection
                    Dim i As Integer
                    For i = 1 To data1.Count
                        Dim data2 As Collection = data1(i)
                        Dim j As Integer
                        For j = 1 To data2.Count
                            Dim tempGr As GraphicsBlock
                            tempGr = data2(j)
                            If TypeOf tempGr Is UnionBlock Then
                                Dim k As Integer
                                For k = 1 To CType(tempGr, UnionBlock).data.Count
                                    CType(entityobj, UnionBlock).data.Add(CType(tempGr, UnionBlock).data(k))
                                Next
                            Else
                                CType(entityobj, UnionBlock).data.Add(data2(j))
                            End If
                        Next

                    Next
                    ' Reading the first item of the first group is safe because TranObj never
                    ' returns an empty group. The merged union takes that item's PatternCode and
                    ' PenCode.
                    entityobj.PatternCode = CType(CType(data1(1), Collection)(1), GraphicsBlock).PatternCode
                    entityobj.PenCode = CType(CType(data1(1), Collection)(1), GraphicsBlock).PenCode
                    Dim temp As New Collection
                    temp.Add(entityobj)
                    unionobj1.Add(temp)
                End If
            Else
                ' Plain entities are built relative to Me at zero offset; drawBlock1 applies the
                ' (dx, dy) move afterwards.
                entityobj = entity.GetdrawObj(cad, Me, 0, 0, Scaling)
                If entityobj Is Nothing Then
                    Continue For
                ElseIf TypeOf entityobj Is UnionBlock Then
                    Dim temp As New Collection
                    temp.Add(entityobj)
                    unionobj1.Add(temp)
                ElseIf TypeOf entityobj Is EllipseBlock Then
                    Dim OriginPt As PointDouble = GetOriginPtByMbr(entityobj.DblMbr)
                    ' The two half arcs are built from the ellipse's bounding rectangle and then
                    ' given the ellipse's PatternCode and PenCode, so they are appended where the
                    ' ellipse would have been.
                    Dim Radius As Double = GetRadiusByMbr(entityobj.DblMbr)
                    Dim entity1 As ArcBlock = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 0, 180)
                    Dim entity2 As ArcBlock = LayerObjectClass.ConstructGraphy(OriginPt, Radius, 180, 360)
                    entity1.PatternCode = entityobj.PatternCode
                    entity1.PenCode = entityobj.PenCode
                    entity2.PatternCode = entityobj.PatternCode
                    entity2.PenCode = entityobj.PenCode

                    Dim temp As New Collection
                    temp.Add(entity1)
                    temp.Add(entity2)
                    unionobj1.Add(temp)
                Else
                    ' Every other result, a single piece, becomes a one-item group, which keeps
                    ' each entry of the returned collection a Collection as TranObj and
                    ' ApendGraphy expect.
                    Dim temp As New Collection
                    temp.Add(entityobj)

                    unionobj1.Add(temp)
                End If
            End If
        Next
        Return unionobj1
    End Function
End Class
