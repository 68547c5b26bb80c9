' Manages pole components on a CAD drawing. Each pole is a shape on a component layer with a text
' label on a second layer, plus a parameter record holding its center, rotation and jxAng, kept
' through LayParamClass. The graphic type decides the shape: custom-area types get a UnionBlock
' from ZDYAreaClass, types 2 and 72 get a circle, and all others get a point outline from
' GraphySizeClass. Creation, retyping, editing, redrawing and copying all follow the same order:
' write the parameter record first, then give the resulting status to a new GraphyRec, then add
' the shape and its label.
Imports CadLib
Imports Func

Public Class PoleClass
    Inherits BaseComponet
    ''' <summary>
    ''' Logical layer numbers for the shape and label layers. The constructor turns them into this
    ''' drawing's real numbers, and CopyObj resolves them again for each paper.
    ''' </summary>
    Public Shared ZCNO As Integer = 101 '元件层
    Public Shared ZFCNO As Integer = 102 '元件名称层

    Public RealZCNO As Integer '元件层
    Public RealZFCNO As Integer '元件名称层

    ''' <summary>
    ''' Pen code 7 marks "no custom colour". ReDraw compares shapes against it to decide whether to
    ''' keep their colours, and the bn=False ApendPole overloads draw with it.
    ''' </summary>
    Public CAD_Pencode As Integer = 7

    ''' <summary>
    ''' The real layer numbers are fixed once here. Every method that writes to RealZCNO or
    ''' RealZFCNO uses these values, not the paper passed to ReDraw or CopyObj.
    ''' </summary>
    Public Sub New()
        RealZCNO = GetRealCNO(ZCNO)
        RealZFCNO = GetRealCNO(ZFCNO)
    End Sub

    ''' <summary>
    ''' Removes the shape at fno and its label at fno + 1, so fno must be a shape layer whose label
    ''' layer directly follows it.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid) '柱
        CadObj.DeleteObject(fno + 1, fid) '柱名称
    End Function

    ''' <summary>
    ''' Runs when the tool is left: closes the angle dialog, discards the temporary preview and
    ''' state, then refreshes the canvas so the preview is gone.
    ''' </summary>
    Public Overrides Sub Leave()
        SetAngle.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(CADCanvas.RedrawType.rdtRefresh)
    End Sub

    ''' <summary>
    ''' Gives each selected pole a new component type while keeping its center, rotation and jxAng.
    ''' A pole whose parameters or new geometry can't be read is skipped and left untouched. For
    ''' every other pole, the replacement is added under a new fid before the old pole and label are
    ''' deleted.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim fid As Integer = 0
        Dim CenterPt As PointDouble, rotate As Double, cptGraphyType As Integer 'rotate为构件的旋转角度
        Dim jxAng As Double '检修角
        For i As Integer = 0 To fids.Length - 1
            fid = fids(i)
            rotate = 0
            jxAng = 0
            If Not LayParamClass.GetPoleParam(CadObj, RealZCNO, fid, CenterPt.X, CenterPt.Y, rotate, jxAng) Then Continue For

            ' The shape family comes from the new type, not the old one, so a pole can change from
            ' a rectangle to a circle here.
            cptGraphyType = GetGraphytype(DBOperationClass.GetPubId(type))
            If ZDYAreaClass.IsZDYArea(cptGraphyType) Then
                Dim graphy As UnionBlock = Nothing
                ZDYAreaClass.GetZDYgraphy(CenterPt, GetPubId(type), cptGraphyType, rotate, graphy, jxAng)
                If graphy Is Nothing Then Continue For
                ChangeNamePole(RealZCNO, fid, CenterPt, rotate, graphy, type, jxAng)
            Else
                Select Case cptGraphyType
                    Case 2, 72
                        '圆形变压器
                        Dim TrOut() As Integer = Nothing
                        GetMapInfoById(GetPubId(type), TrOut)
                        If TrOut Is Nothing Then Continue For
                        ' The first map value is used as a diameter, so a value of 400 draws a
                        ' circle of radius 200.
                        ChangeNameArcPole(RealZCNO, fid, CenterPt, TrOut(0) / 2, type, jxAng)
                    Case Else
                        Dim poleps() As PointDouble = Nothing
                        GraphySizeClass.GetPolePs(CenterPt, rotate, poleps, GetPubId(type), cptGraphyType, jxAng)
                        If poleps Is Nothing Then Continue For
                        ChangeNamePole(RealZCNO, fid, CenterPt, rotate, poleps, type, jxAng)
                End Select
            End If

            ' Deleting only after the add keeps the old shape's label readable, because
            ' ChangeNamePole needs its pen code.
            Delete(RealZCNO, fid)
        Next
        CadObj.Repaint(CADCanvas.RedrawType.rdtRefresh)
    End Sub

    ''' <summary>
    ''' Rewrites the parameter record and adds a ready-made block (union or ellipse) as the new
    ''' pole. It takes the block's pen code from the layer pen of the type. The label pen is picked
    ''' from the parity of the old label's pen code.
    ''' </summary>
    Public Sub ChangeNamePole(ByVal fno As Integer, ByVal fid As Integer, ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal graphy As GraphicsBlock _
                              , ByVal type As Integer, ByVal jxAng As Double)
        If graphy Is Nothing Then Exit Sub
        Dim status As Integer = LayParamClass.EditPoleParam(CadObj, fno, fid, CenterPt.X, CenterPt.Y, rotate, jxAng)

        Dim newrec As New GraphyRec
        newrec.type = type
        newrec.fid = ProjFid.NextVal()
        newrec.status = status
        newrec.caption = GetNameByType(newrec.type)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(newrec.type)
        graphy.PenCode = penCode

        ' The shape is always added to RealZCNO, while the old label is read from fno + 1, so fno
        ' is expected to be RealZCNO.
        Me.AddGraphy(graphy, RealZCNO, newrec)

        Dim labPt As PointDouble
        ' Union blocks place the label through GetLabPt. Ellipses place it at the top-right of
        ' their bounding circle, 100 units higher. A circle centered at (0,0) with radius 50 gets
        ' its label at (50,150). Any other block type leaves labPt at its default.
        If TypeOf (graphy) Is UnionBlock Then
            labPt = GetLabPt(CType(graphy, UnionBlock))
        ElseIf TypeOf (graphy) Is EllipseBlock Then
            Dim ptOrigin As PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
            labPt.X = ptOrigin.X + radius
            labPt.Y = ptOrigin.Y + radius + 100
        End If
        Dim gbk As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        ' If the old label's pen is odd, the new label uses the layer pen. If it is even, the new
        ' label uses the layer pen plus one. With a layer pen of 3 and an old label pen of 5, the
        ' label gets 3; with an old label pen of 4, it gets 4.
        If gbk.PenCode Mod 2 = 1 Then
            AddFont(fno + 1, newrec, CadObj, labPt, labPt, penCode)
        Else
            AddFont(fno + 1, newrec, CadObj, labPt, labPt, penCode + 1)
        End If
    End Sub
    ''' <summary>
    ''' Same as the block overload, but draws the new pole as lines through the outline points and
    ''' places the label with GetLabPt on those points.
    ''' </summary>
    Public Sub ChangeNamePole(ByVal fno As Integer, ByVal fid As Integer, ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal poleps() As PointDouble, ByVal type As Integer _
                              , ByVal jxAng As Double)
        If poleps Is Nothing Then Exit Sub
        Dim status As Integer = LayParamClass.EditPoleParam(CadObj, fno, fid, CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim newrec As New GraphyRec
        newrec.type = type
        newrec.fid = ProjFid.NextVal()
        newrec.status = status
        newrec.caption = GetNameByType(newrec.type)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(newrec.type)
        AddLines(fno, newrec, CadObj, poleps, penCode, 0)
        Dim labPt As PointDouble = GetLabPt(poleps)
        Dim gbk As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        If gbk.PenCode Mod 2 = 1 Then
            AddFont(fno + 1, newrec, CadObj, labPt, labPt, penCode)
        Else
            AddFont(fno + 1, newrec, CadObj, labPt, labPt, penCode + 1)
        End If
    End Sub
    ''' <summary>
    ''' Circular version: the parameter record is rewritten with rotation 0, since a circle has no
    ''' orientation. The circle is drawn at CenterPt with radius r.
    ''' </summary>
    Public Sub ChangeNameArcPole(ByVal fno As Integer, ByVal fid As Integer, ByVal CenterPt As PointDouble, ByVal r As Double, ByVal type As Integer, ByVal jxAng As Double)
        Dim status As Integer = LayParamClass.EditPoleParam(CadObj, fno, fid, CenterPt.X, CenterPt.Y, 0, jxAng)
        Dim newrec As New GraphyRec
        newrec.type = type
        newrec.fid = ProjFid.NextVal()
        newrec.status = status
        newrec.caption = GetNameByType(newrec.type)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(newrec.type)
        AddElliPs(RealZCNO, newrec, CadObj, CenterPt, r, penCode, 0)
        Dim labPt As PointDouble
        ' The label sits at the top-right of the circle's bounding square, 100 units higher.
        ' Center (1000,2000) with r 200 gives (1200,2300).
        labPt.X = CenterPt.X + r
        labPt.Y = CenterPt.Y + r + 100
        Dim gbk As GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        If gbk.PenCode Mod 2 = 1 Then
            AddFont(fno + 1, newrec, CadObj, labPt, labPt, penCode)
        Else
            AddFont(fno + 1, newrec, CadObj, labPt, labPt, penCode + 1)
        End If
    End Sub

    ''' <summary>
    ''' Returns whichever of pt1 and pt2 lies closer to pt. On a tie it returns pt1.
    ''' </summary>
    Private Function GetMinPoint(ByVal pt As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PointDouble
        If ComponentMath.CalcDistance(pt, pt1) > ComponentMath.CalcDistance(pt, pt2) Then
            Return pt2
        End If
        Return pt1
    End Function

    ''' <summary>
    ''' Clears fids first, so a query that finds nothing leaves it Nothing, not stale ids from an
    ''' earlier call.
    ''' </summary>
    Public Sub GetObjfidsBymbr(ByVal cadobj As CadCore, ByVal mbr As MBRVar, ByVal fno As Integer, ByRef fids() As Integer)
        fids = Nothing
        cadobj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, False)
    End Sub

    '附加柱
    Public Sub ApendPole(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal poleps() As PointDouble, _
                         ByVal type As Integer, ByVal jxAng As Double)
        ' A missing outline aborts before the parameter record is written, so no record is left
        ' without a shape.
        If poleps Is Nothing Then Exit Sub
        ' ApendPoleParam returns the id of the new parameter record. It is stored as the shape's
        ' status, and the drawing fid comes separately from ProjFid.
        Dim fid As Integer = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)

        Dim newrec As New GraphyRec
        newrec.type = type
        newrec.fid = ProjFid.NextVal()
        newrec.status = fid
        newrec.caption = GetNameByType(newrec.type)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(newrec.type)
        AddLines(RealZCNO, newrec, CadObj, poleps, penCode, 0)
        Dim labPt As PointDouble = GetLabPt(poleps)
        ' The label goes on RealZFCNO under the same record and fid as the shape, using the same
        ' pen code, with no parity adjustment.
        AddFont(RealZFCNO, newrec, CadObj, labPt, labPt, penCode)
    End Sub
    Public Sub ApendPole(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal graphy As GraphicsBlock, _
                         ByVal type As Integer, ByVal jxAng As Double)
        If graphy Is Nothing Then Exit Sub
        Dim fid As Integer = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)

        Dim newrec As New GraphyRec
        newrec.type = type
        newrec.fid = ProjFid.NextVal()
        newrec.status = fid
        newrec.caption = GetNameByType(newrec.type)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(newrec.type)

        ' Overwrites the pen code on the caller's block before it is added.
        graphy.PenCode = penCode

        Me.AddGraphy(graphy, RealZCNO, newrec)
        Dim labPt As PointDouble
        If TypeOf (graphy) Is UnionBlock Then
            labPt = GetLabPt(CType(graphy, UnionBlock))
        ElseIf TypeOf (graphy) Is EllipseBlock Then
            Dim ptOrigin As PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(graphy.DblMbr)
            labPt.X = ptOrigin.X + radius
            labPt.Y = ptOrigin.Y + radius + 100
        End If
        AddFont(RealZFCNO, newrec, CadObj, labPt, labPt, penCode)
    End Sub

    '附加圆弧柱
    Public Sub ApendArcPole(ByVal CenterPt As PointDouble, ByVal r As Double, ByVal type As Integer, ByVal jxAng As Double)
        ' Circles store rotation 0 in their parameter record, like ChangeNameArcPole.
        Dim fid As Integer = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, 0, jxAng)
        Dim newrec As New GraphyRec
        newrec.type = type
        newrec.fid = ProjFid.NextVal()
        newrec.status = fid
        newrec.caption = GetNameByType(newrec.type)
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(newrec.type)
        AddElliPs(RealZCNO, newrec, CadObj, CenterPt, r, penCode, 0)
        Dim labPt As PointDouble
        labPt.X = CenterPt.X + r
        labPt.Y = CenterPt.Y + r + 100
        AddFont(RealZFCNO, newrec, CadObj, labPt, labPt, penCode)
    End Sub

    '计算柱四个点
    Public Function CalPoleFourPs(ByVal fno As Integer, ByVal fid As Integer, ByRef fourPs() As PointDouble) As Boolean
        Dim x As Double = 0, y As Double = 0, rotate As Double = 0, jxAng As Double = 0
        If Not LayParamClass.GetPoleParam(CadObj, fno, fid, x, y, rotate, jxAng) Then Return False
        Dim rec As New GraphyRec
        CadObj.GetObjValue(fno, fid, rec)
        Dim graphytype As Integer = DBOperationClass.GetGraphytype(GetPubId(rec.type))
        Try
            Dim paramOut() As Integer = Nothing
            GetMapInfoById(GetPubId(rec.type), paramOut)
            If paramOut Is Nothing Then Return False
            Select Case graphytype
                ' Plain rectangle: width paramOut(0), height paramOut(1), centered. At (0,0) with
                ' 400x600, the corners run counter-clockwise from (-200,-300) to (200,-300),
                ' (200,300) and (-200,300).
                Case 1, 6, 79, 92
                    ReDim fourPs(3)
                    fourPs(0).X = x - paramOut(0) / 2
                    fourPs(0).Y = y - paramOut(1) / 2
                    fourPs(1).X = x + paramOut(0) / 2
                    fourPs(1).Y = y - paramOut(1) / 2
                    fourPs(2).X = x + paramOut(0) / 2
                    fourPs(2).Y = y + paramOut(1) / 2
                    fourPs(3).X = x - paramOut(0) / 2
                    fourPs(3).Y = y + paramOut(1) / 2
                ' Square of side paramOut(0): a circle's diameter gives the bounding square.
                Case 2, 72, 80
                    ReDim fourPs(3)
                    fourPs(0).X = x - paramOut(0) / 2
                    fourPs(0).Y = y - paramOut(0) / 2
                    fourPs(1).X = x + paramOut(0) / 2
                    fourPs(1).Y = y - paramOut(0) / 2
                    fourPs(2).X = x + paramOut(0) / 2
                    fourPs(2).Y = y + paramOut(0) / 2
                    fourPs(3).X = x - paramOut(0) / 2
                    fourPs(3).Y = y + paramOut(0) / 2
                ' Center offset: the left edge is x - p0 - p1/2 and the width is p0+p1+p2. The
                ' bottom is y - p4 - p3/2 and the height is p3+p4. With x=0 and p0..p4 =
                ' 100,400,100,400,100, the box runs from (-300,-300) to (300,200).
                Case 3, 73, 81, 94
                    ReDim fourPs(3)
                    fourPs(0).X = x - paramOut(0) - paramOut(1) / 2
                    fourPs(0).Y = y - paramOut(4) - paramOut(3) / 2

                    fourPs(1).X = fourPs(0).X + paramOut(0) + paramOut(1) + paramOut(2)
                    fourPs(1).Y = fourPs(0).Y

                    fourPs(2).X = fourPs(1).X
                    fourPs(2).Y = fourPs(1).Y + paramOut(3) + paramOut(4)

                    fourPs(3).X = fourPs(2).X - paramOut(0) - paramOut(1) - paramOut(2)
                    fourPs(3).Y = fourPs(2).Y

                ' Like the previous case, but the bottom is y - p3 - p4/2 and the height adds a
                ' sixth value: p3+p4+p5.
                Case 4, 74, 82, 95
                    ReDim fourPs(3)
                    fourPs(0).X = x - paramOut(0) - paramOut(1) / 2
                    fourPs(0).Y = y - paramOut(3) - paramOut(4) / 2

                    fourPs(1).X = fourPs(0).X + paramOut(0) + paramOut(1) + paramOut(2)
                    fourPs(1).Y = fourPs(0).Y

                    fourPs(2).X = fourPs(1).X
                    fourPs(2).Y = fourPs(1).Y + paramOut(3) + paramOut(4) + paramOut(5)

                    fourPs(3).X = fourPs(2).X - paramOut(0) - paramOut(1) - paramOut(2)
                    fourPs(3).Y = fourPs(2).Y
                ' The box starts half of p0 left and half of p2 below the center, extending by
                ' p0+p1 in width and p2+p3 in height.
                Case 5, 75, 83, 96
                    ReDim fourPs(3)
                    fourPs(0).X = x - paramOut(0) / 2
                    fourPs(0).Y = y - paramOut(2) / 2

                    fourPs(1).X = fourPs(0).X + paramOut(0) + paramOut(1)
                    fourPs(1).Y = fourPs(0).Y

                    fourPs(2).X = fourPs(1).X
                    fourPs(2).Y = fourPs(1).Y + paramOut(2) + paramOut(3)

                    fourPs(3).X = fourPs(2).X - paramOut(0) - paramOut(1)
                    fourPs(3).Y = fourPs(2).Y
                    '精处理器扩展
                Case 76, 78, 84, 86, 87, 88, 89, 90, 91, 93
                Case Else
                    Dim pubid As Integer = DBOperationClass.GetPubId(rec.type)
                    Dim basePt As New PointDouble(x, y)
                    ' Other types get their corners from the custom-area definition, with rotation
                    ' 0 here because rotation is applied in the loop below.
                    ZDYAreaClass.GetZDYAreaFourPs(basePt, pubid, graphytype, 0, -1, fourPs)
            End Select

            For i As Integer = 0 To fourPs.Length - 1
                ' Every corner is rotated about the pole center by the stored rotation, so all
                ' cases above can be written unrotated.
                ComponentMath.RotatePoint(fourPs(i), rotate, New PointDouble(x, y))
            Next
            '进行偏心处理 构件偏心点在柱顶与柱底连线上
            If jxAng <> -1 Then
                Dim sPt As New PointDouble(x, y)
                Dim ePt As PointDouble = ComponentMath.GetExtendPt(sPt, jxAng, 1000) '延长1米
                For i As Integer = 0 To fourPs.Length - 1
                    fourPs(i) = ComponentMath.GetJXPt(sPt, ePt, fourPs(i))
                Next
            End If
        Catch ex As Exception
            MsgBox("得柱偏心坐标出错！")
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Updates an existing line-drawn pole: sets its status, replaces its outline with Ps, and
    ''' moves its label on RealZFCNO to GetLabPt(Ps) with the caption refreshed from its type.
    ''' </summary>
    Public Sub EditPole(ByVal fid As Integer, ByVal Ps() As PointDouble, ByVal status As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealZCNO, fid, rec)
        rec.status = status
        EditLines(RealZCNO, rec, CadObj, Ps)
        Dim labPt As PointDouble = GetLabPt(Ps)
        EditFont(RealZFCNO, fid, rec.type, CadObj, labPt, labPt, GetNameByType(rec.type))
    End Sub

    ''' <summary>
    ''' Ellipse version of EditPole. The label goes to the same top-right, +100 point used when
    ''' circles are created.
    ''' </summary>
    Public Sub EditElliPole(ByVal fid As Integer, ByVal CenPt As PointDouble, ByVal R As Double, ByVal status As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealZCNO, fid, rec)
        rec.status = status
        EditEllips(RealZCNO, rec, CadObj, CenPt, R)
        Dim labPt As New PointDouble
        labPt.X = CenPt.X + R
        labPt.Y = CenPt.Y + R + 100
        EditFont(RealZFCNO, fid, rec.type, CadObj, labPt, labPt, GetNameByType(rec.type))
    End Sub

    ''' <summary>
    ''' Union-block version. graphy is cast to UnionBlock for the label, so it must be one.
    ''' </summary>
    Public Sub EditUnionPole(ByVal fid As Integer, ByVal graphy As GraphicsBlock, ByVal status As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(RealZCNO, fid, rec)
        rec.status = status
        EditGraphy(graphy, RealZCNO, fid, rec)
        Dim labPt As PointDouble = GetLabPt(CType(graphy, UnionBlock))
        EditFont(RealZFCNO, fid, rec.type, CadObj, labPt, labPt, GetNameByType(rec.type))
    End Sub

    ''' <summary>
    ''' Rebuilds every pole of the types tied to pubid from its stored parameters. Each new shape is
    ''' drawn for graphytype and reuses the object's existing fid. The original shape and label are
    ''' deleted only once the new geometry exists, so an object whose geometry fails keeps its old
    ''' drawing.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        CadObj = theCadobj
        Dim types() As Integer = Nothing
        Dim bnreal As Integer
        Dim zcno As Integer
        Dim selFids() As Integer, ffids() As Integer
        Dim idx As Integer = -1
        Dim tempTypes() As Integer = Nothing
        ' types and tempTypes are indexed together: types(i) picks the layer and goes into the
        ' rebuilt record, and tempTypes(i) selects the objects and gives the layer pen and
        ' caption.
        GetTypebyPubId(pubid, types, tempTypes)
        If tempTypes Is Nothing Then Exit Sub
        selFids = Nothing : ffids = Nothing
        For i = 0 To tempTypes.Length - 1
            bnreal = GetRealCNO(types(i), ZCNO)
            GetFidsByType(bnreal, CadObj, tempTypes(i), selFids)
            If selFids Is Nothing OrElse selFids.Length = 0 Then Continue For
            zcno = DBOperationClass.GetLayPenCode(tempTypes(i))
            Dim caption As String = DBOperationClass.GetNameByType(tempTypes(i))
            For k = 0 To selFids.Length - 1

                If ffids Is Nothing Then
                    ReDim ffids(0)
                Else
                    ReDim Preserve ffids(ffids.Length)
                End If
                ffids(ffids.Length - 1) = selFids(k)
                Dim TrGbk As GraphicsBlock = CadObj.GetObjValue(bnreal, selFids(k))
                '点
                Dim CenterPt As PointDouble, rotate As Double, jxAng As Double
                If TrGbk Is Nothing Then Continue For
                CenterPt = Nothing : rotate = 0 : jxAng = 0
                If Not LayParamClass.GetPoleParam(CadObj, bnreal, selFids(k), CenterPt.X, CenterPt.Y, rotate, jxAng) Then
                    Continue For
                End If
                ' Rewriting the parameter record yields the status stored on the rebuilt shape and
                ' label.
                idx = LayParamClass.EditPoleParam(CadObj, bnreal, selFids(k), CenterPt.X, CenterPt.Y, rotate, jxAng)
                Dim newrec As New GraphyRec
                newrec.fid = selFids(k)
                newrec.type = types(i)
                newrec.caption = caption
                newrec.status = idx

                ' fontgbk is read from the shape layer, so both colour decisions below depend on
                ' the shape's pen, not the label's.
                Dim fontgbk As GraphicsBlock = CadObj.GetObjValue(bnreal, newrec.fid)
                Dim fontgbk1 As GraphicsBlock = CadObj.GetObjValue(bnreal + 1, newrec.fid)

                ' A shape still on pen 7 gets the type's layer pen. A shape that has a custom pen
                ' keeps it.
                If fontgbk.PenCode <> CAD_Pencode Then
                    zcno = TrGbk.PenCode
                Else
                    zcno = DBOperationClass.GetLayPenCode(tempTypes(i))
                End If
                Dim realFontPenCode As Integer = 0
                ' The label follows the shape: with the shape on pen 7 it takes the layer pen,
                ' otherwise it keeps its own previous pen.
                If fontgbk.PenCode = CAD_Pencode Then
                    realFontPenCode = zcno
                Else
                    realFontPenCode = fontgbk1.PenCode
                End If
                '新增对象
                If ZDYAreaClass.IsZDYArea(graphytype) Then
                    Dim graphy As UnionBlock = Nothing
                    ZDYAreaClass.GetZDYgraphy(CenterPt, GetPubId(types(i)), graphytype, rotate, graphy, jxAng)
                    If graphy Is Nothing Then Continue For
                    '删除原对象
                    CadObj.DeleteObject(bnreal, newrec.fid)
                    CadObj.DeleteObject(bnreal + 1, newrec.fid)
                    Me.AddGraphy(graphy, bnreal, newrec)
                    CadObj.SetGraphyColor(bnreal, newrec.fid, zcno)
                    ' Fonts are added with pen 0 and coloured right after, so the final colours
                    ' come only from SetGraphyColor.
                    AddFont(bnreal + 1, newrec, CadObj, GetLabPt(graphy), GetLabPt(graphy), 0)
                    CadObj.SetGraphyColor(bnreal + 1, newrec.fid, realFontPenCode)
                Else
                    Select Case graphytype
                        Case 2, 72
                            Dim TrOut() As Integer = Nothing
                            GetMapInfoById(GetPubId(types(i)), TrOut)
                            If TrOut Is Nothing Then Continue For
                            '删除原对象
                            CadObj.DeleteObject(bnreal, newrec.fid)
                            CadObj.DeleteObject(bnreal + 1, newrec.fid)
                            ' As in ChangeNameCPT, the first map value is a diameter. Here the
                            ' label sits at the circle's top-right with no extra 100 offset.
                            AddElliPs(bnreal, newrec, CadObj, CenterPt, TrOut(0) / 2, TrGbk.PenCode, 0)
                            CadObj.SetGraphyColor(bnreal, newrec.fid, zcno)
                            Dim labPt As New PointDouble(CenterPt.X + TrOut(0) / 2, CenterPt.Y + TrOut(0) / 2)
                            AddFont(bnreal + 1, newrec, CadObj, labPt, labPt, realFontPenCode)
                            CadObj.SetGraphyColor(bnreal + 1, newrec.fid, realFontPenCode)
                        Case Else
                            '获取四个像素点
                            Dim poleps() As PointDouble = Nothing
                            ' The outline is looked up with the pubid passed in, while the circle
                            ' case above uses GetPubId(types(i)).
                            GraphySizeClass.GetPolePs(CenterPt, rotate, poleps, pubid, graphytype, jxAng)
                            If poleps Is Nothing Then Continue For
                            '删除原对象
                            CadObj.DeleteObject(bnreal, newrec.fid)
                            CadObj.DeleteObject(bnreal + 1, newrec.fid)
                            AddLines(bnreal, newrec, CadObj, poleps)
                            CadObj.SetGraphyColor(bnreal, newrec.fid, zcno)
                            AddFont(bnreal + 1, newrec, CadObj, GetLabPt(poleps), GetLabPt(poleps), 0)
                            CadObj.SetGraphyColor(bnreal + 1, newrec.fid, realFontPenCode)

                    End Select
                End If
            Next
        Next
        ' Clears trace points left from before the rebuild, then refreshes the view once for all
        ' objects.
        CadObj.ResetTracePS()
        CadObj.Repaint(CADCanvas.RedrawType.rdtRefresh)
    End Sub

    ''' <summary>
    ''' Copies the poles of comptype from paper yPaperId to paper mPaperId. First it clears and
    ''' reinitialises the target's shape and label layers. Then each source shape and its label are
    ''' appended to the target under a new fid, with the type given back by CopyCom.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim CNos(1) As Integer
        CNos(0) = CadObj.GetRealFno(mPaperId, ZCNO) : CNos(1) = CadObj.GetRealFno(mPaperId, ZFCNO)
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(comptype)
        ' Clearing happens before CopyCom, so earlier copies on the target paper are replaced, not
        ' duplicated.
        LayerObjectClass.ClearLayer(CNos, PenCode, CadObj)
        InitLayer("柱", mPaperId)
        Dim retTypes() As Integer = Nothing, retPubIds() As Integer = Nothing
        CopyCom(yPaperId, mPaperId, comptype, retTypes, retPubIds)
        Dim ryLNo As Integer = 0, rmlNo As Integer = 0
        ryLNo = CadObj.GetRealFno(yPaperId, ZCNO) : rmlNo = CadObj.GetRealFno(mPaperId, ZCNO)
        If retTypes Is Nothing Then Exit Sub
        For i As Integer = 0 To retTypes.Length - 1
            Dim selFids() As Integer = Nothing, objType As Integer = 0
            LayerObjectClass.GetFidsByType(ryLNo, CadObj, retTypes(i), selFids)
            If selFids Is Nothing OrElse selFids.Length = 0 Then Continue For
            ' retPubIds(i) is the type the copies get, while retTypes(i) selects the source
            ' objects.
            objType = retPubIds(i)
            ' One record is reused for all copies of a type. Its fid and status are overwritten
            ' before each append, so each copy still gets its own values.
            Dim newrec As New GraphyRec, affectRows As Integer = 0, insertRows As Integer, objFid As Integer
            newrec.caption = GetNameByType(objType)
            newrec.type = objType
            For k = 0 To selFids.Length - 1
                insertRows = ProjFid.NextVal() : objFid = selFids(k)
                ' The parameter record is written with 0,0 against the source object, and its
                ' return value becomes the copy's status.
                affectRows = LayParamClass.EditLayParam(CadObj, ryLNo, objFid, 0, 0)
                newrec.fid = insertRows : newrec.status = affectRows
                '获取柱的形状
                Dim polegbk As GraphicsBlock = CadObj.GetObjValue(ryLNo, objFid)
                CadObj.AppendObject(rmlNo, polegbk, newrec)

                ' The label is copied from the layer after the source shape layer into the layer
                ' after the target shape layer, so the target layers must be adjacent too.
                polegbk = CadObj.GetObjValue(ryLNo + 1, objFid)
                CadObj.AppendObject(rmlNo + 1, polegbk, newrec)
            Next
        Next
    End Sub


    '附加--是否需要修改变量
    Public Sub ApendPole(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal poleps() As PointDouble, _
                         ByVal type As Integer, ByVal jxAng As Double, ByVal bn As Boolean)
        If poleps Is Nothing Then Exit Sub
        Dim fid As Integer = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)

        Dim newrec As New GraphyRec
        newrec.type = type
        newrec.fid = ProjFid.NextVal()
        newrec.status = fid
        newrec.caption = GetNameByType(newrec.type)
        Dim penCode As Integer
        If bn Then
            penCode = DBOperationClass.GetLayPenCode(newrec.type)
        Else
            penCode = CAD_Pencode
        End If
        AddLines(RealZCNO, newrec, CadObj, poleps, penCode, 0)
        Dim labPt As PointDouble = GetLabPt(poleps)
        AddFont(RealZFCNO, newrec, CadObj, labPt, labPt, penCode)
    End Sub

    Public Sub ApendPole(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal graphy As GraphicsBlock, _
                     ByVal type As Integer, ByVal jxAng As Double, ByVal bn As Boolean)
        If graphy Is Nothing Then Exit Sub
        Dim fid As Integer = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)

        Dim newrec As New GraphyRec
        newrec.type = type
        newrec.fid = ProjFid.NextVal()
        newrec.status = fid
        newrec.caption = GetNameByType(newrec.type)

        Dim penCode As Integer
        If bn Then
            penCode = DBOperationClass.GetLayPenCode(newrec.type)
        Else
            penCode = CAD_Pencode
        End If

        graphy.PenCode = penCode
        Me.AddGraphy(graphy, RealZCNO, newrec)

        Dim labPt As PointDouble
        ' Union blocks use GetLabPt. Ellipses put the label at the top-right of their bounding
        ' box, 100 units higher. Other block types leave labPt at its default.
        If TypeOf (graphy) Is UnionBlock Then
            labPt = GetLabPt(CType(graphy, UnionBlock))
        ElseIf TypeOf (graphy) Is EllipseBlock Then
            Dim ptOrigin As PointDouble = ComponentMath.GetOriginPtByMbr(graphy.DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(graphy.DblMbr)

            labPt.X = ptOrigin.X + radius
            labPt.Y = ptOrigin.Y + radius + 100
        End If

        AddFont(RealZFCNO, newrec, CadObj, labPt, labPt, penCode)
    End Sub

End Class
