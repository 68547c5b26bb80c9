' Converts recognised column outlines from a drawing into parametric column components. Each
' outline is classified by its label, matched against or saved into the pub_cpt_item and
' ins_cpt_item tables, and redrawn on the column layers. Init must run first, because it resolves
' the layer numbers and the plan paper that the drawing and duplicate checks read. ChanglePole
' then sends labelled outlines through Drawpole and, when asked, unlabelled ones through
' DrawNoNamePole; each dispatches by shape to a rectangle, round or custom-section path. The
' shared fields GjType, tempPaperid and the TempPole cache carry state from one pole to the next,
' and custom sections are stored as numbered values plus signed references that GetDefualtGraphy
' rebuilds for shape matching.
Imports Func
Imports System.Math
Imports CadLib
Public Class PoleChangleClass
    Inherits PoleClass
    ''' <summary>
    ''' paperid is the drawing the columns are read from and must be set before Init. PolePaperid is
    ''' the plan paper of the same layer group, found in Init; 墙构造柱 insert items are recorded under
    ''' it.
    ''' </summary>
    Public paperid As Integer = 0, PolePaperid As Integer = 0
    ''' <summary>
    ''' Scratch paper id that every draw method resets for the current pole: paperid, or PolePaperid
    ''' for 墙构造柱. AddInsCpt and IsInIns_cpt file the insert item under it.
    ''' </summary>
    Dim tempPaperid As Integer = 0
    ''' <summary>
    ''' Class name of the pole being handled. Drawpole overwrites it for each labelled pole through
    ''' GetGJType, and ChanglePole sets it once for the unlabelled batch. Every draw method reads it
    ''' to choose the graphic type, the paper and the wall or normal drawing path.
    ''' </summary>
    Public GjType As String
    ''' <summary>
    ''' Cache for this instance, keyed by full pole name (beforename plus label). Each value is a
    ''' Collection of insert-item ids already placed under that name, so later poles with the same
    ''' label can reuse one before any database search. Nothing here clears it, so it lasts as long
    ''' as the instance.
    ''' </summary>
    Dim TempPole As New Collection
    ''' <summary>
    ''' Label prefixes for 框架柱. Together with GZs, QZs and QGZs they are set by ChanglePole and
    ''' searched by GetGJType in that list order.
    ''' </summary>
    Public KLs() As String
    Public GZs() As String
    Public QZs() As String
    Public QGZs() As String
    ''' <summary>
    ''' Real layer number of QFGGirderClass.QFGLCNO on the plan paper, set in Init. The wall-column
    ''' methods draw on it and on the two layers above it; VB names ignore case, so Me.QGZZFno is
    ''' this field.
    ''' </summary>
    Dim QgzzFno As Integer = 0
    ''' <summary>
    ''' Shared by all instances: it is prepended to every component name this class builds, for both
    ''' labelled and generated names.
    ''' </summary>
    Public Shared beforename As String = ""
    Dim IsZHNoNameFlag As Boolean = False
    ''' <summary>
    ''' Resolves the real column layer numbers for paperid, then finds the plan paper in the same
    ''' layer group and its girder layer, which wall-column drawing uses. The three InitLayer calls
    ''' prepare the column layers on paperid, the ring and girder layers on the plan paper, and a
    ''' temporary layer. RealZCNO is also the layer that IsHaveSamePole searches for existing
    ''' columns.
    ''' </summary>
    Public Overrides Sub Init()
        RealZCNO = GetRealCNO(paperid, ZCNO)
        RealZFCNO = GetRealCNO(paperid, ZFCNO)
        Dim layerforms As Integer = Func.PaperClass.Getlayerfrom(paperid)
        ' The plan paper is looked up by its name within the layer group of paperid, so both
        ' papers must share that group.
        PolePaperid = PaperClass.GetPaperId("建筑平面图", layerforms)
        QgzzFno = CadObj.GetRealFno(PolePaperid, QFGGirderClass.QFGLCNO)
        InitLayer("柱", paperid)
        InitLayer("圈,反,过梁", PolePaperid)
        InitLayer("临时图层", paperid)
    End Sub
    ''' <summary>
    ''' Entry point for one batch. The prefix arrays are stored before Drawpole because GetGJType
    ''' reads them for each labelled pole. Unlabelled outlines have no label to classify, so when
    ''' IsZHNOName is set they all take PoleClassName as their type. That assignment has to come
    ''' after Drawpole, which rewrites GjType for each pole.
    ''' </summary>
    Public Sub ChanglePole(ByVal polescol As Collection, ByVal noNamePoleCol As Collection, ByVal theKls() As String, _
                           ByVal theGZS() As String, ByVal theQZs() As String, ByVal theQGZs() As String, ByVal IsZHNOName As Boolean, PoleClassName As String)
        KLs = theKls
        GZs = theGZS
        QZs = theQZs
        QGZs = theQGZs
        Drawpole(polescol)
        If IsZHNOName Then
            GjType = PoleClassName
            DrawNoNamePole(noNamePoleCol)
        End If
    End Sub
    ''' <summary>
    ''' Classifies a label in two passes. In the first pass, any entry the caption starts with wins,
    ''' tried in the order KLs, GZs, QZs, QGZs. Failing that, the longest entry found anywhere in
    ''' the caption wins, and a tie keeps the earlier list because the test is strictly greater.
    ''' Example: caption 1KZ2 with KLs {KZ} and GZs {Z} has no prefix match, so KZ (length 2) beats
    ''' Z and gives 框架柱. An empty result means no entry occurs, and Drawpole skips the pole.
    ''' </summary>
    Private Function GetGJType(ByVal caption As String) As String
        Dim MAxLen As Integer = 0, maxType As String = ""
        ' A list left as Nothing is skipped, so a batch may supply only some of the four prefix
        ' kinds.
        If Not KLs Is Nothing Then
            Dim akl As String = ""
            For Each akl In KLs
                ' Contains is tested first, so the Substring below cannot read past the end of a
                ' caption shorter than the prefix.
                If caption.Contains(akl) Then
                    If caption.Substring(0, akl.Length) = akl Then
                        Return "框架柱"
                    End If
                End If
            Next
        End If
        If Not GZs Is Nothing Then
            Dim gz As String = ""
            For Each gz In GZs
                If caption.Contains(gz) Then
                    If caption.Substring(0, gz.Length) = gz Then
                        Return "构造柱"
                    End If
                End If
            Next
        End If
        If Not QZs Is Nothing Then
            Dim qz As String = ""
            For Each qz In QZs
                If caption.Contains(qz) Then
                    If caption.Substring(0, qz.Length) = qz Then
                        Return "墙柱"
                    End If
                End If
            Next
        End If
        If Not QGZs Is Nothing Then
            Dim qgz As String = ""
            For Each qgz In QGZs
                If caption.Contains(qgz) Then
                    If caption.Substring(0, qgz.Length) = qgz Then
                        Return "墙构造柱"
                    End If
                End If
            Next
        End If
        ' Second pass: the longest substring match across all four lists decides the type.
        MAxLen = 0 : maxType = ""
        If Not KLs Is Nothing Then
            Dim akl As String = ""
            For Each akl In KLs
                If caption.Contains(akl) Then
                    If akl.Length > MAxLen Then
                        MAxLen = akl.Length
                        maxType = "框架柱"
                    End If
                End If
            Next
        End If
        If Not GZs Is Nothing Then
            Dim gz As String = ""
            For Each gz In GZs
                If caption.Contains(gz) Then
                    If gz.Length > MAxLen Then
                        MAxLen = gz.Length
                        maxType = "构造柱"
                    End If
                End If
            Next
        End If
        If Not QZs Is Nothing Then
            Dim qz As String = ""
            For Each qz In QZs
                If caption.Contains(qz) Then
                    If qz.Length > MAxLen Then
                        MAxLen = qz.Length
                        maxType = "墙柱"
                    End If
                End If
            Next
        End If
        If Not QGZs Is Nothing Then
            Dim qgz As String = ""
            For Each qgz In QGZs
                If caption.Contains(qgz) Then
                    If qgz.Length > MAxLen Then
                        MAxLen = qgz.Length
                        maxType = "墙构造柱"
                    End If
                End If
            Next
        End If
        Return maxType
    End Function

    ''' <summary>
    ''' Walks the labelled poles (a one-based Collection), classifies each by its label and picks a
    ''' drawing path by outline shape. A closed polyline or polyline-only union that passes the
    ''' rectangle tests is a rectangle. Other closed polylines of four or more points, and other
    ''' unions, are custom sections. Ellipses are round columns.
    ''' </summary>
    Private Sub Drawpole(ByVal polescol As Collection)
        If polescol.Count = 0 Then Exit Sub
        Dim polegj As pole, polelineobj As GraphicsBlock
        Dim ps As PointDouble() = Nothing
        Dim isUnion As Boolean
        For i As Integer = 1 To polescol.Count
            polegj = polescol(i)
            ' GjType is written here and read by whichever draw method follows, so it must be set
            ' before the dispatch.
            GjType = GetGJType(polegj.zBzStr.str)
            If GjType = "" Then Continue For
            polelineobj = polegj.zlineObj
            If TypeOf polelineobj Is PolyLineBlock Then
                ps = CType(polelineobj, PolyLineBlock).ps
                ' Open outlines are skipped. Five points means four corners plus the repeated
                ' closing point. A five-point outline that fails the rectangle tests is left
                ' undrawn, because that Case has no fallback.
                If Not IsSamePoint(ps(0), ps(ps.Length - 1)) Then Continue For
                If ps.Length >= 4 AndAlso IsSamePoint(ps(0), ps(ps.Length - 1)) Then
                    Select Case ps.Length
                        Case 5
                            ' The two IsParallel calls check both pairs of opposite sides and
                            ' IsLineChLine checks the first corner. Only then are ps(0)-ps(1) and
                            ' ps(1)-ps(2) taken as the two sides of a rectangle.
                            If ComponentMath.IsParallel(ps(0), ps(1), ps(2), ps(3)) And ComponentMath.IsParallel(ps(0), ps(3), ps(1), ps(2)) _
                                And IsLineChLine(ps(0), ps(1), ps(1), ps(2)) Then
                                Me.drawJuXPole(polescol(i), ps)
                            End If
                        Case Else
                            Me.DrawOtherPole(polescol(i))
                    End Select
                End If
            ElseIf TypeOf polelineobj Is EllipseBlock Then
                Me.DrawCirclePole(polescol(i))
            ElseIf TypeOf polelineobj Is UnionBlock Then
                ' isUnion is set when data(1), the union's first member, is not a PolyLineBlock;
                ' such unions go to the custom-section path.
                isUnion = False
                For m As Integer = 1 To CType(polelineobj, UnionBlock).data.Count
                    If Not TypeOf CType(polelineobj, UnionBlock).data(1) Is PolyLineBlock Then
                        isUnion = True
                        Exit For
                    End If
                Next
                If isUnion Then
                    Me.DrawOtherPole(polescol(i))
                Else
                    ' GetUnionOrderPS chains the union's segments into one ordered point list, so
                    ' the polyline rectangle test can be applied to it.
                    Call GetUnionOrderPS(CType(polelineobj, UnionBlock), ps)
                    If ps.Length = 5 And ComponentMath.IsParallel(ps(0), ps(1), ps(2), ps(3)) And ComponentMath.IsParallel(ps(0), ps(3), ps(1), ps(2)) _
                                   And IsLineChLine(ps(0), ps(1), ps(1), ps(2)) Then
                        Me.drawJuXPole(polescol(i), ps)
                    Else
                        Me.DrawOtherPole(polescol(i))
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Places one rectangular column. It picks the graphic type and paper from GjType and skips the
    ''' outline if a column already overlaps it. It then looks for a reusable section in three
    ''' steps: insert items cached under the same name in TempPole; an existing pub item with the
    ''' same name, description and parameters; and finally a new pub item, renamed through
    ''' GetCADCopyName if a different section already holds the name. The chosen insert id is
    ''' cached, and the column is drawn at the rectangle centre.
    ''' </summary>
    Private Sub drawJuXPole(ByVal polegj As pole, ps() As PointDouble)
        Dim GjTpe As String = GjType

        Dim ins_cptid As Integer
        Getcpt_id(ins_cptid, GjType)
        Dim insertPt As PointDouble, angle As Double
        Dim graphytype As Integer
        Dim lay_insert_cpt_id As Integer
        Dim pub_cpt_name As String, PoleObj As GraphicsBlock, lay_pub_cpt_id As Integer
        Dim PoleObjName As String
        ' Default paper for the insert item; only 墙构造柱 is filed under the plan paper.
        tempPaperid = paperid
        ' Graphic-type codes for a rectangular section by class; the round methods use a different
        ' set. A GjType outside these four leaves graphytype at its default 0.
        Select Case GjType
            Case "框架柱"
                graphytype = 1
            Case "构造柱"
                graphytype = 6
            Case "墙柱"
                graphytype = 79
            Case "墙构造柱"
                graphytype = 92
                tempPaperid = PolePaperid
        End Select
        PoleObj = polegj.zlineObj
        ' The overlap check runs before any database write, so an outline already covered on the
        ' column layer leaves no record.
        If IsHaveSamePole(PoleObj) Then Exit Sub
        ' The component name is beforename plus the label text. TempPole and the pub_cpt_item
        ' lookups are both keyed on it.
        PoleObjName = beforename + polegj.zBzStr.str
        Dim w As Integer, L As Integer, width As String
        ' Sides come from the first two edges, rounded to whole units. Example: corners
        ' (0,0),(400,0),(400,600),(0,600) give w=400, L=600, description 400×600 and parameters
        ' {400,600}.
        w = Math.Round(CalcDistance(ps(0), ps(1)))
        L = Math.Round(CalcDistance(ps(1), ps(2)))
        width = w & "×" & L
        ' The order {w, L} matters, because GetangleByins_id and GetJuxinAng compare stored values
        ' by row position.
        Dim ParamValues() As Integer = {w, L}
        ' Reuse within this run: each insert item already placed under the name is tried, and
        ' GetangleByins_id accepts it when its two stored values equal the sides in either order.
        ' A 600×400 rectangle therefore matches a stored {400,600} section and is drawn rotated,
        ' with no new item created.
        If TempPole.Contains(PoleObjName) Then
            Dim PoleInsCol As Collection = TempPole(PoleObjName)
            For tempi As Integer = 1 To PoleInsCol.Count
                lay_insert_cpt_id = PoleInsCol(tempi)
                ' Centre is the midpoint of the diagonal ps(0)-ps(2), e.g. (200,300) for the
                ' example rectangle.
                insertPt = New PointDouble((ps(0).X + ps(2).X) / 2, (ps(0).Y + ps(2).Y) / 2)
                If GetangleByins_id(ps, lay_insert_cpt_id, ins_cptid, graphytype, angle) Then
                    If GjType = "墙构造柱" Then
                        ApendWallPole(insertPt, angle, ps, lay_insert_cpt_id, -1)
                    Else
                        Call ApendPole(insertPt, angle, ps, lay_insert_cpt_id, -1)
                    End If
                    Exit Sub
                End If
            Next
        End If
        ' IsRepeatItem matches name and description in any class. IsCompletelySame then narrows
        ' the match to this class, graphic type and parameter list.
        If (IsRepeatItem(PoleObjName, width)) Then
            If IsCompletelySame(ins_cptid, PoleObjName, width, graphytype, ParamValues, lay_pub_cpt_id) Then
                ' The angle comes from whichever side order matches the stored values. If neither
                ' order matches, the local angle keeps its default 0.
                GetJuxinAng(lay_pub_cpt_id, ps, angle, ParamValues)
                ' An insert item for this pub item and paper is created only when none exists yet,
                ' so repeated poles share one.
                If Not IsInIns_cpt(lay_pub_cpt_id, tempPaperid, lay_insert_cpt_id) Then AddCptClass.AddInsCpt(lay_insert_cpt_id, tempPaperid, lay_pub_cpt_id)
            Else
                ' Same name and description but a different section: a new pub item is created
                ' under a copy name from GetCADCopyName.
                pub_cpt_name = DBOperationClass.GetCADCopyName(ins_cptid, PoleObjName)
                AddCptClass.AddPubCpt(ins_cptid, lay_pub_cpt_id, pub_cpt_name, width, graphytype, ParamValues)
                AddCptClass.AddInsCpt(lay_insert_cpt_id, tempPaperid, lay_pub_cpt_id) '墙柱保存图号为建筑平面的，1105收藏
                ' A new section stores {w, L} in drawing order, so the angle is simply that of the
                ' first side.
                angle = GetLineAngle(ps(0), ps(1))
            End If
        Else
            AddCptClass.AddPubCpt(ins_cptid, lay_pub_cpt_id, PoleObjName, width, graphytype, ParamValues)
            AddCptClass.AddInsCpt(lay_insert_cpt_id, tempPaperid, lay_pub_cpt_id) '墙柱保存图号为建筑平面的，1105收藏
            angle = GetLineAngle(ps(0), ps(1))
        End If
        ' Records the insert id under the name, so later poles with the same label try it first.
        If TempPole.Contains(PoleObjName) Then
            CType(TempPole(PoleObjName), Collection).Add(lay_insert_cpt_id)
        Else
            Dim TempInsertCol As New Collection
            TempInsertCol.Add(lay_insert_cpt_id)
            TempPole.Add(TempInsertCol, PoleObjName)
        End If
        ' The same centre is used whether the section was reused or newly created.
        insertPt = New PointDouble((ps(0).X + ps(2).X) / 2, (ps(0).Y + ps(2).Y) / 2)
        ' Wall columns go to the layers from QgzzFno upward; all other classes go through
        ' ApendPole.
        If GjType = "墙构造柱" Then
            Call ApendWallPole(insertPt, angle, ps, lay_insert_cpt_id, -1)
        Else
            Call ApendPole(insertPt, angle, ps, lay_insert_cpt_id, -1)
        End If
    End Sub
    ''' <summary>
    ''' Adds a wall structural column from a block. The outline goes on QGZZFno, a filled copy on
    ''' QGZZFno + 1 and the label on QGZZFno + 2, all under one fid so they form a single part. The
    ''' label point is read from a union; a closed polyline goes to the point-list overload.
    ''' </summary>
    Public Sub ApendWallPole(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal graphy As GraphicsBlock, ByVal type As Integer, ByVal jxAng As Double)
        ' A Nothing block draws nothing. Callers pass the insert-item id as type, so the caption
        ' and pen code are looked up per insert item.
        If graphy Is Nothing Then Exit Sub
        If TypeOf graphy Is PolyLineBlock Then
            ApendWallPole(CenterPt, rotate, CType(graphy, PolyLineBlock).ps, type, jxAng)
            Exit Sub
        End If

        ' LayParamClass.ApendPoleParam builds the status from the centre, rotation and jxAng. It
        ' is stored on the record together with the new fid from ProjFid.
        Dim status = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim gr As New GraphyRec
        gr.type = type
        gr.fid = ProjFid.NextVal()
        gr.status = status
        Dim laypencode As Integer
        gr.caption = DBOperationClass.GetNameByType(gr.type)
        laypencode = DBOperationClass.GetLayPenCode(gr.type)

        graphy.PenCode = laypencode
        Call Me.AddGraphy(graphy, Me.QGZZFno, gr)
        graphy.PatternCode = laypencode
        Call Me.AddGraphy(graphy, Me.QGZZFno + 1, gr)
        Dim labpt As PointDouble
        labpt = GetLabPt(CType(graphy, UnionBlock))

        Me.AddFont(Me.QGZZFno + 2, gr, CadObj, labpt, labpt, laypencode)
    End Sub
    ''' <summary>
    ''' Wall-column drawing for round or custom-section blocks passed whole. It uses the same
    ''' record, layers and pen code as ApendWallPole, but the label point depends on the block type.
    ''' </summary>
    Private Sub ApendArcWallPole(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal Graphy As GraphicsBlock, ByVal type As Integer, ByVal jxAng As Double)
        Dim status = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim gr As New GraphyRec
        gr.type = type
        gr.fid = ProjFid.NextVal()
        gr.status = status
        Dim laypencode As Integer
        gr.caption = DBOperationClass.GetNameByType(gr.type)
        laypencode = DBOperationClass.GetLayPenCode(gr.type)

        Graphy.PenCode = laypencode
        Call Me.AddGraphy(Graphy, Me.QGZZFno, gr)
        Graphy.PatternCode = laypencode
        Call Me.AddGraphy(Graphy, Me.QGZZFno + 1, gr)
        Dim labpt As PointDouble
        labpt = New PointDouble
        ' A union's label comes from GetLabPt. An ellipse's label sits R to the right of its MBR
        ' centre and R+100 above it: centre (1000,2000) with R=200 gives (1200,2300). Other block
        ' types keep the point made by New PointDouble.
        If TypeOf Graphy Is UnionBlock Then
            labpt = GetLabPt(CType(Graphy, UnionBlock))
        ElseIf TypeOf Graphy Is EllipseBlock Then
            Dim oriPt As PointDouble = GetOriginPtByMbr(Graphy.DblMbr)
            Dim R As Double = GetRadiusByMbr(Graphy.DblMbr)
            labpt.X = oriPt.X + R : labpt.Y = oriPt.Y + R + 100
        End If
        Call Me.AddFont(Me.QGZZFno + 2, gr, CadObj, labpt, labpt, laypencode)
    End Sub
    ''' <summary>
    ''' Point-list form, used for rectangles and by the block overload for polylines. AddLines draws
    ''' the outline with pattern 0 on QGZZFno and a filled copy, with pattern equal to the pen code,
    ''' on the next layer; the label goes on the third layer.
    ''' </summary>
    Private Sub ApendWallPole(ByVal CenterPt As PointDouble, ByVal rotate As Double, ByVal poleps() As PointDouble, ByVal type As Integer, ByVal jxAng As Double)
        If poleps Is Nothing Then Exit Sub
        Dim status = LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim gr As New GraphyRec
        gr.type = type
        gr.fid = ProjFid.NextVal()
        gr.status = status
        Dim laypencode As Integer
        gr.caption = DBOperationClass.GetNameByType(gr.type)
        laypencode = DBOperationClass.GetLayPenCode(gr.type)
        Call Me.AddLines(Me.QGZZFno, gr, CadObj, poleps, laypencode, 0)
        Call Me.AddLines(Me.QGZZFno + 1, gr, CadObj, poleps, laypencode, laypencode)
        Dim labpt As PointDouble
        labpt = GetLabPt(poleps)
        Me.AddFont(Me.QGZZFno + 2, gr, CadObj, labpt, labpt, laypencode)
    End Sub
    ''' <summary>
    ''' Places one round column using the same three-step reuse as drawJuXPole, with an empty
    ''' description and a one-element parameter list. The rotation is always 0 and the insertion
    ''' point is the MBR centre. Round wall columns go through ApendArcWallPole, which accepts the
    ''' ellipse block directly.
    ''' </summary>
    Private Sub DrawCirclePole(ByVal polegj As pole)

        Dim ins_cptid As Integer
        Dim graphytype As Integer
        Getcpt_id(ins_cptid, GjType)
        Dim descript As String = ""

        Dim InsertPt As PointDouble

        Dim lay_insert_cpt_id As Integer

        Dim pub_cpt_name As String
        Dim PoleObjName As String, PoleObj As GraphicsBlock
        Dim GjTpe As String = GjType
        ' Paper choice as in drawJuXPole: only 墙构造柱 uses the plan paper.
        tempPaperid = paperid
        Select Case GjType
            Case "框架柱"
                graphytype = 2
            Case "构造柱"
                graphytype = 72
            Case "墙柱"
                graphytype = 80
            Case "墙构造柱"
                graphytype = 93
                tempPaperid = PolePaperid
        End Select
        PoleObj = polegj.zlineObj
        If IsHaveSamePole(PoleObj) Then Exit Sub
        PoleObjName = beforename + polegj.zBzStr.str
        Dim radius As Integer
        ' The stored value is the diameter: an MBR radius of 249.6 rounds to 250 and stores {500}.
        radius = Math.Round(GetRadiusByMbr(PoleObj.DblMbr))

        Dim ParamValues() As Integer = {radius * 2}
        Dim PoleProID As Integer

        InsertPt = GetOriginPtByMbr(PoleObj.DblMbr)

        If TempPole.Contains(PoleObjName) Then
            Dim PoleInsCol As Collection = TempPole(PoleObjName)
            For tempi As Integer = 1 To PoleInsCol.Count
                lay_insert_cpt_id = PoleInsCol(tempi)
                ' IsSameValues accepts a cached insert item whose single stored value lies within
                ' 1 of the diameter.
                If IsSameValues(ParamValues(0), lay_insert_cpt_id, ins_cptid, graphytype) Then
                    If GjType = "墙构造柱" Then
                        ApendArcWallPole(InsertPt, 0, PoleObj, lay_insert_cpt_id, -1)
                    Else
                        Call ApendPole(InsertPt, 0, PoleObj, lay_insert_cpt_id, -1)
                    End If
                    Exit Sub
                End If
            Next
        End If

        ' Every round section has the empty description, so IsRepeatItem effectively matches on
        ' the name alone.
        If (IsRepeatItem(PoleObjName, descript)) Then
            If IsCompletelySame(ins_cptid, PoleObjName, descript, graphytype, ParamValues, PoleProID) Then
                ' On a full match the existing pub item is reused, and an insert item is added
                ' only if this paper has none for it.
                If Not IsInIns_cpt(PoleProID, tempPaperid, lay_insert_cpt_id) Then AddCptClass.AddInsCpt(lay_insert_cpt_id, tempPaperid, PoleProID)
            Else
                ' The name is taken by a different section, so the new pub item gets a copy name.
                pub_cpt_name = DBOperationClass.GetCADCopyName(ins_cptid, PoleObjName)
                AddCptClass.AddPubCpt(ins_cptid, PoleProID, pub_cpt_name, descript, graphytype, ParamValues)
                AddCptClass.AddInsCpt(lay_insert_cpt_id, tempPaperid, PoleProID) '墙柱保存图号为建筑平面的，1105收藏
            End If
        Else
            AddCptClass.AddPubCpt(ins_cptid, PoleProID, PoleObjName, descript, graphytype, ParamValues)
            AddCptClass.AddInsCpt(lay_insert_cpt_id, tempPaperid, PoleProID) '墙柱保存图号为建筑平面的，1105收藏
        End If
        ' Caches the insert id under the name for later round poles with the same label.
        If TempPole.Contains(PoleObjName) Then
            CType(TempPole(PoleObjName), Collection).Add(lay_insert_cpt_id)
        Else
            Dim TempInsertCol As New Collection
            TempInsertCol.Add(lay_insert_cpt_id)
            TempPole.Add(TempInsertCol, PoleObjName)
        End If
        If GjType = "墙构造柱" Then
            Call ApendArcWallPole(InsertPt, 0, PoleObj, lay_insert_cpt_id, -1)
        Else
            Call ApendPole(InsertPt, 0, PoleObj, lay_insert_cpt_id, -1)
        End If
    End Sub
    ''' <summary>
    ''' Places a column of any other shape as a custom section, using the description 自定义截面.
    ''' Matching is by geometry: IsSameDefind rebuilds a candidate's stored template and compares
    ''' edge lengths and corner angles. On a match it returns the rotation and insertion point that
    ''' map the template onto the outline. When no candidate fits, Add_pub_Graphy saves the outline
    ''' as a new template, whose id becomes graphytype, and a pub item and insert item are created
    ''' for it.
    ''' </summary>
    Private Sub DrawOtherPole(ByVal polegj As pole)
        Dim ins_cptid As Integer
        Dim angle As Double
        Dim graphytype As Integer
        Dim doublept As PointDouble
        Dim GraphyObj As GraphicsBlock
        Dim pub_cpt_name As String, cpt_item_name As String
        Dim ParamValues() As Integer
        Dim PoleProID As Integer
        Dim PoleGraphy As New GraphyRec
        cpt_item_name = "自定义截面"
        Dim selfdefinename As String = ""
        Dim layinsert_cpt_id As Integer

        angle = 0
        ParamValues = Nothing
        ' The class id comes from GetClassIdByClassName, and a missing class stops the pole before
        ' anything is written.
        If Not Getpub_cpt_class_id(GjType, ins_cptid) Then
            Exit Sub
        End If
        ' Paper choice as in the other draw methods: the plan paper for 墙构造柱.
        tempPaperid = paperid
        If GjType = "墙构造柱" Then
            tempPaperid = PolePaperid
        End If

        GraphyObj = polegj.zlineObj
        If IsHaveSamePole(GraphyObj) Then Exit Sub
        Dim PoleObjName As String = beforename + polegj.zBzStr.str
        ' Reuse within this run: each cached insert item's template id is looked up with
        ' GetgraphyType and compared with the outline.
        If TempPole.Contains(PoleObjName) Then
            Dim PoleInsCol As Collection = TempPole(PoleObjName)
            For tempi As Integer = 1 To PoleInsCol.Count
                layinsert_cpt_id = PoleInsCol(tempi)
                GetgraphyType(layinsert_cpt_id, graphytype)
                If IsSameDefind(GraphyObj, graphytype, angle, doublept) Then
                    If GjType = "墙构造柱" Then
                        ' In this reuse path, wall columns are drawn with rotation 0 and the whole
                        ' block, while other columns receive the matched angle.
                        ApendWallPole(doublept, 0, GraphyObj, layinsert_cpt_id, -1)
                    Else
                        Call ApendPole(doublept, angle, GraphyObj, layinsert_cpt_id, -1)
                    End If
                    Exit Sub
                End If
            Next
        End If
        ' The fixed description 自定义截面 means IsRepeatItem finds any custom section already stored
        ' under this name.
        If (IsRepeatItem(PoleObjName, cpt_item_name)) Then
            ' Takes the first pub item with this class, name and description and tests the outline
            ' against its template. A mismatch falls through to saving a new template under a copy
            ' name.
            If Get_put_cpt_item_grapytype(ins_cptid, PoleObjName, cpt_item_name, PoleProID, graphytype) Then
                If IsSameDefind(GraphyObj, graphytype, angle, doublept) Then
                    If Not IsInIns_cpt(PoleProID, tempPaperid, layinsert_cpt_id) Then AddCptClass.AddInsCpt(layinsert_cpt_id, tempPaperid, PoleProID)
                    If GjType = "墙构造柱" Then
                        ApendWallPole(doublept, 0, GraphyObj, layinsert_cpt_id, -1)
                    Else
                        Call ApendPole(doublept, angle, GraphyObj, layinsert_cpt_id, -1)
                    End If
                    Exit Sub

                End If
            End If
            pub_cpt_name = DBOperationClass.GetCADCopyName(ins_cptid, PoleObjName)
        Else
            pub_cpt_name = PoleObjName

        End If
        ' Add_pub_Graphy writes the new template id into graphytype and its reference point into
        ' doublept.
        Call Add_pub_Graphy(GraphyObj, doublept, graphytype, ins_cptid)
        Dim par_id_values As DataSet = Nothing
        ' The new template's values, in id order, become the pub item's parameter list. Template
        ' ids start at 1 and rise by one, so array index k holds id k+1.
        Dim sqlQuery As String = "select value from pub_cpt_graphy_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphytype)
        If Not g_db.QueryInterfacePara(sqlQuery, par_id_values, "得名称构件id出错！") Then Exit Sub
        ' A template with no stored values leaves ParamValues as Nothing when it reaches
        ' AddPubCpt.
        If Not par_id_values Is Nothing AndAlso par_id_values.Tables(0).Rows.Count <> 0 Then
            For i As Integer = 0 To par_id_values.Tables(0).Rows.Count - 1
                If ParamValues Is Nothing Then
                    ReDim ParamValues(0)
                Else
                    ' ReDim Preserve with an upper bound equal to the old length grows the array
                    ' by one element.
                    ReDim Preserve ParamValues(ParamValues.Length)
                End If
                ParamValues(ParamValues.Length - 1) = par_id_values.Tables(0).Rows(i)("value")
            Next
        End If
        AddCptClass.AddPubCpt(ins_cptid, PoleProID, pub_cpt_name, cpt_item_name, graphytype, ParamValues)
        AddCptClass.AddInsCpt(layinsert_cpt_id, tempPaperid, PoleProID) '墙柱保存图号为建筑平面的，1105收藏
        ' Caches the new insert id under the name, so later poles with the same label compare
        ' against this template first.
        If TempPole.Contains(PoleObjName) Then
            CType(TempPole(PoleObjName), Collection).Add(layinsert_cpt_id)
        Else
            Dim TempInsertCol As New Collection
            TempInsertCol.Add(layinsert_cpt_id)
            TempPole.Add(TempInsertCol, PoleObjName)
        End If
        ' Matching the outline against the template just saved recomputes the angle and insertion
        ' point that reproduce it. If that match fails, doublept keeps GetZpt's reference point
        ' and the angle stays 0.
        IsSameDefind(GraphyObj, graphytype, angle, doublept)
        If GjType = "墙构造柱" Then
            Call ApendWallPole(doublept, angle, GraphyObj, layinsert_cpt_id, -1)
        Else
            Call ApendPole(doublept, angle, GraphyObj, layinsert_cpt_id, -1)
        End If

    End Sub
    ''' <summary>
    ''' Normalises the orientation of a union before it is saved. It records the direction of each
    ''' polyline member's first segment. At the first member whose direction plus 90 equals an
    ''' earlier one, it rotates the whole object by minus that direction about the member's start
    ''' point and stops. Example: directions 120 then 30; 30+90 matches 120, so the union is rotated
    ''' by -30 about the second segment's start. Arc members are ignored, and non-union objects are
    ''' left unchanged.
    ''' </summary>
    Private Sub SetDefindAreaObj(ByRef Obj As GraphicsBlock)
        Dim angle As Double
        Dim angleArray As Double() = Nothing
        Dim Line1Pt1 As PointDouble, Line1Pt2 As PointDouble
        Dim LineObjAry As GraphicsBlock
        LineObjAry = Obj
        If TypeOf Obj Is UnionBlock Then
            For i As Integer = 1 To CType(Obj, UnionBlock).data.Count
                If TypeOf CType(Obj, UnionBlock).data(i) Is PolyLineBlock Then

                    Line1Pt1 = CType(CType(Obj, UnionBlock).data(i), PolyLineBlock).ps(0)
                    Line1Pt2 = CType(CType(Obj, UnionBlock).data(i), PolyLineBlock).ps(1)
                    angle = GetLineAngle(Line1Pt1, Line1Pt2)
                    If angleArray Is Nothing Then
                        ReDim angleArray(0)
                        angleArray(0) = angle
                    Else
                        For j As Integer = 0 To angleArray.Length - 1
                            If ComponentMath.IsSameAngle(angleArray(j), angle + 90) Then
                                ' Obj is ByRef, so the caller's variable now refers to the rotated
                                ' object.
                                Obj = LayerObjectClass.GetRotateObj(LineObjAry, -angle, Line1Pt1)
                                Exit Sub
                            End If
                        Next
                        ReDim Preserve angleArray(angleArray.Length)
                        angleArray(angleArray.Length - 1) = angle

                    End If
                ElseIf TypeOf CType(Obj, UnionBlock).data(i) Is ArcBlock Then
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Saves an outline as a new custom-section template. After its orientation is normalised,
    ''' GetZpt fixes a reference point, and a new template id and the name 导入柱 plus that id are
    ''' written. Every segment is then stored through SaveLine, SaveArc or SaveElipse as offsets
    ''' from that reference point. The method returns False before writing anything when GetZpt
    ''' fails.
    ''' </summary>
    Private Function Add_pub_Graphy(ByVal obj As GraphicsBlock, ByRef insertpt As PointDouble, ByRef mapid As Integer, ByVal classid As Integer) As Boolean
        Dim mbr As New MBRVar, srcInrect As PointDouble
        ' obj is a ByVal parameter, so the rotation replaces only this method's reference; the
        ' caller keeps its original object.
        SetDefindAreaObj(obj)
        Call LayerObjectClass.GetMbrValue(obj, mbr)
        srcInrect.X = (mbr.XMax + mbr.XMin) / 2
        srcInrect.Y = (mbr.YMax + mbr.YMin) / 2

        If Not GetZpt(obj, insertpt) Then Return False
        Dim pubcpt_name As String
        Dim Line As LineShape, arc As ArcShape
        mapid = ZDYAreaClass.GetZDYGraphyNextId()
        pubcpt_name = "导入柱" & mapid

        DBOperationClass.Insertpub_cpt_graphy(classid, mapid, pubcpt_name)
        Dim Params() As ZDYPapram = Nothing
        If TypeOf obj Is UnionBlock Then
            For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                If TypeOf CType(obj, UnionBlock).data(i) Is PolyLineBlock Then
                    ' Only the first two points of each polyline member are stored, so union
                    ' members are treated as single segments.
                    Line.Pt1 = CType(CType(obj, UnionBlock).data(i), PolyLineBlock).ps(0)
                    Line.pt2 = CType(CType(obj, UnionBlock).data(i), PolyLineBlock).ps(1)
                    Call SaveLine(Line, Params, mapid, insertpt)
                ElseIf TypeOf CType(obj, UnionBlock).data(i) Is ArcBlock Then

                    arc.OriginPt = GetOriginPtByMbr(CType(CType(obj, UnionBlock).data(i), GraphicsBlock).DblMbr)
                    arc.Radius = GetRadiusByMbr(CType(CType(obj, UnionBlock).data(i), GraphicsBlock).DblMbr)
                    ' Arc angles are mirrored as 360 minus each angle, with the two ends swapped.
                    ' An ArcBlock from 30 to 90 is therefore saved as an arc from 270 to 330.
                    arc.StartAngle = 360 - CType(CType(obj, UnionBlock).data(i), ArcBlock).EndAng
                    arc.EndAngle = 360 - CType(CType(obj, UnionBlock).data(i), ArcBlock).StartAng
                    Call SaveArc(arc, Params, mapid, insertpt)
                End If
            Next
        ElseIf TypeOf obj Is PolyLineBlock Then
            ' A polyline is stored edge by edge, so a closed five-point rectangle gives four line
            ' rows.
            For i As Integer = 0 To CType(obj, PolyLineBlock).ps.Length - 2
                Line.Pt1 = CType(obj, PolyLineBlock).ps(i) : Line.pt2 = CType(obj, PolyLineBlock).ps(i + 1)
                Call SaveLine(Line, Params, mapid, insertpt)
            Next
        ElseIf TypeOf obj Is EllipseBlock Then
            ' A round outline stores only its radius.
            SaveElipse(GetRadiusByMbr(obj.DblMbr), Params, mapid)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reference point for the stored offsets: a polyline's first point, the first point or arc
    ''' start of a union's first member, or an ellipse's MBR centre. Only an empty union returns
    ''' False.
    ''' </summary>
    Private Function GetZpt(ByVal obj As GraphicsBlock, ByRef zpt As PointDouble) As Boolean
        If TypeOf obj Is PolyLineBlock Then
            zpt = CType(obj, PolyLineBlock).ps(0)
        ElseIf TypeOf obj Is UnionBlock Then
            If CType(obj, UnionBlock).data.Count = 0 Then Return False
            If TypeOf CType(obj, UnionBlock).data(1) Is PolyLineBlock Then
                zpt = CType(CType(obj, UnionBlock).data(1), PolyLineBlock).ps(0)
            ElseIf TypeOf CType(obj, UnionBlock).data(1) Is ArcBlock Then
                Dim ep, sp As PointDouble
                CType(CType(obj, UnionBlock).data(1), ArcBlock).GetBegEndPoint(sp, ep)

                zpt = sp
            End If
        ElseIf TypeOf obj Is EllipseBlock Then
            zpt = GetOriginPtByMbr(obj.DblMbr)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Stores an arc as three points (start, middle and end) relative to insertPt, with each
    ''' coordinate replaced by a signed parameter id, in a row of kind 0. GetDefualtGraphy later
    ''' rebuilds the arc through ThreeEnsureCircle from the same three points.
    ''' </summary>
    Private Sub SaveArc(ByVal arcObj As ArcShape, ByRef param() As ZDYPapram, ByVal mapid As Integer, ByVal insertPt As PointDouble)
        Dim arcAngle As Double
        Dim x1 As Integer = 0, y1 As Integer = 0, x2 As Integer = 0, y2 As Integer = 0, x3 As Integer = 0, y3 As Integer = 0
        Dim origin As PointDouble
        Dim pt1, pt2, pt3 As PointDouble
        pt1 = GetExtendPt(arcObj.OriginPt, arcObj.StartAngle, arcObj.Radius)
        ' The middle angle adds 360 when the arc wraps past zero. Start 300 and end 60 give
        ' (300+60+360)/2 = 360 rather than 180, which keeps the middle point on the arc itself.
        pt2 = GetExtendPt(arcObj.OriginPt, (arcObj.StartAngle + arcObj.EndAngle + If(arcObj.StartAngle > arcObj.EndAngle, 360, 0)) / 2, arcObj.Radius)
        pt3 = GetExtendPt(arcObj.OriginPt, arcObj.EndAngle, arcObj.Radius)
        Dim radius As Double, r As Double
        ' ThreeEnsureCircle recomputes the centre and radius from the three points; only the
        ' radius is used here, to detect a degenerate arc.
        ThreeEnsureCircle(pt1, pt2, pt3, origin, radius, r, arcAngle)
        Dim value As Single
        Dim Line As LineShape
        ' A radius of 0.1 or less is treated as degenerate, and the arc is saved as a straight
        ' line from its start to its end.
        If radius <= 0.1 Then
            Line.Pt1 = pt1 : Line.pt2 = pt3
            Call SaveLine(Line, param, mapid, insertPt)
            Exit Sub
        End If

        ' Each offset becomes a parameter id whose sign carries the direction: an X offset of -200
        ' becomes minus the id of the value 200.
        value = pt1.X - insertPt.X
        Call GetValueId(value, param, x1, mapid, 1)
        If value < 0 Then x1 = -x1
        value = pt1.Y - insertPt.Y
        Call GetValueId(value, param, y1, mapid, 0)
        If value < 0 Then y1 = -y1

        value = pt2.X - insertPt.X
        Call GetValueId(value, param, x2, mapid, 1)
        If value < 0 Then x2 = -x2
        value = pt2.Y - insertPt.Y
        Call GetValueId(value, param, y2, mapid, 0)
        If value < 0 Then y2 = -y2

        value = pt3.X - insertPt.X
        Call GetValueId(value, param, x3, mapid, 1)
        If value < 0 Then x3 = -x3
        value = pt3.Y - insertPt.Y
        Call GetValueId(value, param, y3, mapid, 0)
        If value < 0 Then y3 = -y3

        ' Row kind 0 holds six signed ids, in the same layout GetDefualtGraphy reads back.
        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 0, x1, y1, x2, y2, x3, y3)

    End Sub
    ''' <summary>
    ''' Stores one segment as a row of kind 1 holding four signed parameter ids for its end points
    ''' relative to insertPt; the last two fields are 0.
    ''' </summary>
    Private Sub SaveLine(ByVal LineObj As LineShape, ByRef param() As ZDYPapram, ByVal mapid As Integer, ByVal insertPt As PointDouble)
        Dim x1 As Integer = 0, y1 As Integer = 0, x2 As Integer = 0, y2 As Integer = 0

        Dim value As Single
        value = LineObj.Pt1.X - insertPt.X
        Call GetValueId(value, param, x1, mapid, 1)
        If value < 0 Then x1 = -x1
        value = LineObj.Pt1.Y - insertPt.Y
        Call GetValueId(value, param, y1, mapid, 0)
        If value < 0 Then y1 = -y1
        value = LineObj.pt2.X - insertPt.X
        Call GetValueId(value, param, x2, mapid, 1)
        If value < 0 Then x2 = -x2
        value = LineObj.pt2.Y - insertPt.Y
        Call GetValueId(value, param, y2, mapid, 0)
        If value < 0 Then y2 = -y2

        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 1, x1, y1, x2, y2, 0, 0)

    End Sub
    ''' <summary>
    ''' Maps one coordinate offset to a parameter id. An offset within 0.1 of zero gets id 0,
    ''' meaning no offset. Any other magnitude reuses the id of an equal value (within 0.1) on the
    ''' same axis already in param. Otherwise it takes the next id for the template, is cached in
    ''' param, and is inserted into pub_cpt_graphy_param. Example: a line from (-200,0) to (200,0)
    ''' relative to the reference stores only the value 200, and the caller then signs the x ids as
    ''' -1 and 1.
    ''' </summary>
    Private Sub GetValueId(ByVal value As Single, ByRef param() As ZDYPapram, ByRef id As Integer, ByVal mapid As Integer, ByVal isx As Integer)
        If Math.Abs(value - 0) > 0.1 Then
            value = Math.Abs(value)
            If Not IsSameValue(param, value, isx, id) Then

                ' Ids are the database maximum plus one, so they run 1, 2, 3 per template.
                ' GetDefualtGraphy relies on that when it reads the value for id k at index k-1.
                id = GetNextIdbyPid(mapid)
                If param Is Nothing Then
                    ReDim param(0)
                Else
                    ReDim Preserve param(param.Length)
                End If
                With param(param.Length - 1)
                    .Id = id : .IsX = isx
                    .Value = value
                    DBOperationClass.Insertpub_cpt_graphy_param(mapid, id, value)
                End With
            End If
        Else
            id = 0
        End If
    End Sub
    ''' <summary>
    ''' A round template always uses parameter id 1 for the radius, plus a row of kind 3 that points
    ''' at it in x1.
    ''' </summary>
    Private Sub SaveElipse(ByVal radius As Double, ByRef param() As ZDYPapram, ByVal mapid As Integer)
        Dim id As Integer = 1

        DBOperationClass.Insertpub_cpt_graphy_param(mapid, id, radius)
        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 3, id, 0, 0, 0, 0, 0)
    End Sub
    ''' <summary>
    ''' Linear search over the values cached for the current template. X and Y values are
    ''' deduplicated separately through the IsX flag.
    ''' </summary>
    Private Function IsSameValue(ByVal Param() As ZDYPapram, ByVal value As Single, ByVal IsX As Integer, ByRef id As Integer) As Boolean
        If Param Is Nothing Then Return False
        If Param.Length = 0 Then Return False
        For i As Integer = 0 To Param.Length - 1
            If IsX = Param(i).IsX AndAlso Abs(value - Param(i).Value) < 0.1 Then
                id = Param(i).Id
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Next parameter id for a template: 1 when it has no values yet (MAX returns NULL), and 0 if
    ''' the query fails.
    ''' </summary>
    Private Function GetNextIdbyPid(ByVal pid As Integer) As Integer
        Dim sqlQuery As String = " select max(id) from pub_cpt_graphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        Dim ispPoleProID As DataSet = Nothing
        If Not g_db.QueryInterfacePara(sqlQuery, ispPoleProID, "") Then
            Return 0
        End If
        If Convert.IsDBNull(ispPoleProID.Tables(0).Rows(0)(0)) Then Return 1
        Return ispPoleProID.Tables(0).Rows(0)(0) + 1
    End Function
    ''' <summary>
    ''' Finds an insert item for a pub item on a paper. The paper id is bound first and the pub id
    ''' second, matching pid and pub_id in the query; the id of the first row returned is used.
    ''' </summary>
    Private Function IsInIns_cpt(ByVal pid As Integer, ByVal paperid As Integer, ByRef id As Integer) As Boolean
        Dim sqlQuery As String = "select id from ins_cpt_item where pid=? and pub_id =?"
        Dim MaxID As New DataSet
        MaxID = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperid)
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara(sqlQuery, MaxID, "查询公共构件名称出错！") Then
            Return False
        End If
        ' No row means the caller has to create the insert item itself.
        If MaxID.Tables(0).Rows.Count = 0 Then Return False
        id = MaxID.Tables(0).Rows(0)(0)
        MaxID.Dispose()
        MaxID = Nothing
        Return True
    End Function
    Private Function GetNextIns_cpt_item_id() As Integer
        Dim sqlQuery As String = "select max(id) from ins_cpt_item"
        Dim MaxID As New DataSet
        MaxID = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlQuery, MaxID, "查询公共构件名称出错！") Then
            Return 1
        End If
        If MaxID Is Nothing OrElse IsDBNull(MaxID.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        GetNextIns_cpt_item_id = MaxID.Tables(0).Rows(0)(0) + 1
        MaxID.Dispose()
        MaxID = Nothing
    End Function
    Private Function GetNextPub_cpt_item_id() As Integer
        Dim sqlQuery As String = "select max(id) from pub_cpt_item"
        Dim MaxID As New DataSet
        MaxID = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlQuery, MaxID, "查询公共构件名称出错！") Then
            Return 1
        End If
        If MaxID Is Nothing OrElse IsDBNull(MaxID.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        GetNextPub_cpt_item_id = MaxID.Tables(0).Rows(0)(0) + 1
        MaxID.Dispose()
        MaxID = Nothing
    End Function
    ''' <summary>
    ''' True only for a positive class id from GetClassIdByClassName.
    ''' </summary>
    Private Function Getpub_cpt_class_id(ByVal cptName As String, ByRef id As Integer) As Boolean

        id = DBOperationClass.GetClassIdByClassName(cptName)

        If id <= 0 Then
            Return False
        End If

        Return True
    End Function
    Private Function Getpub_cpt_item_graphytype(ByVal id As Integer, ByRef graphytype As Integer) As Boolean
        Dim sqlQuery As String = "select  graphytype from pub_cpt_item where id=? "
        Dim result As New DataSet
        result = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "查询公共构件出错") Then
            Return False
        End If
        If result Is Nothing OrElse result.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        graphytype = result.Tables(0).Rows(0)(0)
        result.Dispose()
        result = Nothing
        Return True

    End Function
    ''' <summary>
    ''' True when a pub item of any existing class has this trimmed name and description. A query
    ''' failure counts as no repeat, which sends callers down the path that creates a new item.
    ''' </summary>
    Private Function IsRepeatItem(ByVal name As String, ByVal descript As String) As Boolean
        Dim result As New DataSet
        result = Nothing

        Dim sqlQuery As String = "select * from pub_cpt_item a, pub_cpt_class b where a.name=? and a.descript=? and a.pid=b.id "

        Dim tempname As String, tempdeScript As String
        tempname = Trim(name) : tempdeScript = Trim(descript)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(tempname)
        g_db.SqlParameters.Add(tempdeScript)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "查询公共构件名称出错！") Then
            Return False
        End If
        If result.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        If Not result Is Nothing Then
            result.Dispose()
            result = Nothing
        End If
        Return True
    End Function
    ''' <summary>
    ''' Finds the first pub item matching class, name, description and graphic type and writes its
    ''' id. It then compares that item's values, in id order, with values. When values has elements,
    ''' the row count must equal its length and each CInt value must equal the entry at the same
    ''' position. id has already been written by the time a value mismatch returns False.
    ''' </summary>
    Private Function IsCompletelySame(ByVal pid As Integer, ByVal name As String, ByVal descript As String, ByVal Graphyid As Integer, ByVal values() As Integer, ByRef id As Integer) As Boolean
        Dim result As New DataSet
        result = Nothing

        Dim sqlQuery As String = "select id from pub_cpt_item where pid=? and name=? and descript=? and graphytype=? "

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(descript)
        g_db.SqlParameters.Add(Graphyid)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "") Then
            Return False
        End If
        If result.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        id = result.Tables(0).Rows(0)("id")
        sqlQuery = "select value from pub_cpt_item_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(sqlQuery, result, "")
        If values Is Nothing OrElse values.Length = 0 Then
            If result Is Nothing OrElse result.Tables(0).Rows.Count = 0 Then
                Return True
            End If
        Else
            If result Is Nothing OrElse result.Tables(0).Rows.Count <> values.Length Then
                Return False
            End If
            For i As Integer = 0 To result.Tables(0).Rows.Count - 1
                If CInt(result.Tables(0).Rows(i)("value")) <> values(i) Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Tests whether a cached insert item's section fits a rectangle. Only five-point outlines
    ''' qualify. The two stored values of its pub item, restricted to the given class and graphic
    ''' type, must equal the rounded sides either in drawing order or swapped. The angle then comes
    ''' from ps(0)-ps(1) for the direct order, or from ps(1)-ps(2) when swapped.
    ''' </summary>
    Private Function GetangleByins_id(ByVal ps() As PointDouble, ByVal ins_id As Integer, ByVal cpt_id As Integer, ByVal graphyid As Integer, ByRef angle As Double) As Boolean
        If ps Is Nothing OrElse ps.Length <> 5 Then
            Return False
        End If
        Dim sqlQuery As String, result As DataSet, Liststr(1) As Integer
        ' Assigning the distances to Integer elements rounds them, in line with the rounded values
        ' drawJuXPole stored.
        Liststr(0) = CalcDistance(ps(0), ps(1)) : Liststr(1) = CalcDistance(ps(1), ps(2))
        result = Nothing
        sqlQuery = "select value from ins_cpt_item a,pub_cpt_item_param b ,pub_cpt_item c where a.pub_id= b.pid and a.id=? and a.pub_id=c.id and c.pid=? and c.graphytype=?  "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ins_id)
        g_db.SqlParameters.Add(cpt_id)
        g_db.SqlParameters.Add(graphyid)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "查询公共构件名称出错！") Then
            Return False
        End If
        If result Is Nothing OrElse result.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        ' Any row count other than two rejects the item, so a round or custom section cached under
        ' the same name never passes here.
        If result.Tables(0).Rows.Count <> Liststr.Length Then Return False
        If Liststr.Length = 2 AndAlso result.Tables(0).Rows.Count = 2 Then
            If CInt(result.Tables(0).Rows(0)("value")) = Liststr(0) And CInt(result.Tables(0).Rows(1)("value")) = Liststr(1) Then
                angle = GetLineAngle(ps(0), ps(1))
                Return True
            ElseIf CInt(result.Tables(0).Rows(0)("value")) = Liststr(1) And CInt(result.Tables(0).Rows(1)("value")) = Liststr(0) Then
                angle = GetLineAngle(ps(1), ps(2))
                Return True
            End If
        Else
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same side-order test as GetangleByins_id, but against a known pub item. With stored
    ''' {400,600}, a 400×600 rectangle takes the angle of ps(0)-ps(1) and a 600×400 one the angle of
    ''' ps(1)-ps(2). Anything other than two values returns False and leaves angle unchanged.
    ''' </summary>
    Private Function GetJuxinAng(ByVal pid As Integer, ByVal ps() As PointDouble, ByRef angle As Double, ByVal values() As Integer) As Boolean
        Dim sqlQuery As String, result As DataSet = Nothing
        result = Nothing
        sqlQuery = "select value from pub_cpt_item_param a where a.pid=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "查询公共构件名称出错！") Then
            Return False
        End If
        If result Is Nothing OrElse result.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        If result.Tables(0).Rows.Count <> values.Length Then Return False
        If values.Length = 2 AndAlso result.Tables(0).Rows.Count = 2 Then
            If CInt(result.Tables(0).Rows(0)("value")) = values(0) And CInt(result.Tables(0).Rows(1)("value")) = values(1) Then
                angle = GetLineAngle(ps(0), ps(1))
                Return True
            ElseIf CInt(result.Tables(0).Rows(0)("value")) = values(1) And CInt(result.Tables(0).Rows(1)("value")) = values(0) Then
                angle = GetLineAngle(ps(1), ps(2))
                Return True
            End If
        Else
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Round-section check. The insert item's pub item must have the given class and graphic type
    ''' and exactly one value, and that value must lie within 1 of the argument, which
    ''' DrawCirclePole passes as the diameter. Stored 500 therefore accepts 499 to 501.
    ''' </summary>
    Private Function IsSameValues(ByVal radius As Integer, ByVal ins_id As Integer, ByVal cpt_id As Integer, ByVal graphyid As Integer) As Boolean
        Dim sqlQuery As String, result As DataSet
        result = Nothing
        sqlQuery = "select value from ins_cpt_item a,pub_cpt_item_param b , pub_cpt_item c where a.pub_id= b.pid and a.id=? and a.pub_id=c.id and c.pid =? and c.graphytype=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ins_id)
        g_db.SqlParameters.Add(cpt_id)
        g_db.SqlParameters.Add(graphyid)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "查询公共构件名称出错！") Then
            Return False
        End If
        If result Is Nothing OrElse result.Tables(0).Rows.Count <> 1 Then
            Return False
        End If
        If Math.Abs(CInt(result.Tables(0).Rows(0)("value")) - radius) > 1 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds a custom-section template as a UnionBlock around pt. Values are read in id order,
    ''' and each stored row becomes one member: kind 1 a two-point line, kind 0 an arc through three
    ''' points, kind 3 a full circle. Points are rotated by Angle about pt. When JXAngle is not -1,
    ''' they are also passed through GetJXPt with pt and the point 100 units from pt at JXAngle.
    ''' graphy stays as passed when either query fails or returns no rows.
    ''' </summary>
    Private Sub GetDefualtGraphy(ByVal pt As PointDouble, ByVal graphyId As Integer, ByVal Angle As Double, ByRef graphy As UnionBlock, ByVal JXAngle As Double)
        Dim sqlQuery As String, result As DataSet = Nothing
        sqlQuery = "select id,value from pub_cpt_graphy_param where pid=? order by id"
        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(graphyId)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "得名称构件id出错！") Then
            Return
        End If
        If result Is Nothing Then
            Return
        ElseIf result.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ' ArrayList index k-1 holds the value with id k, since the ids run 1..n.
        Dim ParamValues As New ArrayList
        For i As Integer = 0 To result.Tables(0).Rows.Count - 1
            ParamValues.Add(CSng(result.Tables(0).Rows(i)("value")))
        Next

        sqlQuery = "select isLine ,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyId)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "查询自定义图形默认参数出错！") Then
            Return
        End If
        If result.Tables(0).Rows.Count = 0 Then
            Return
        End If
        graphy = New UnionBlock
        For i As Integer = 0 To result.Tables(0).Rows.Count - 1
            If CInt(result.Tables(0).Rows(i)("IsLine")) = 1 Then

                Dim ps(1) As PointDouble, value As Integer
                ps(0) = pt : ps(1) = pt
                ' A coordinate id of 0 keeps pt's coordinate, a positive id k adds value k, and a
                ' negative id -k subtracts it. With values {200}, a line row (-1,0,1,0) at pt
                ' (0,0) gives the segment (-200,0)-(200,0).
                value = CInt(result.Tables(0).Rows(i)("x1"))
                If value = 0 Then
                    ps(0).X = ps(0).X
                ElseIf value < 0 Then
                    ps(0).X -= CDbl(ParamValues(0 - value - 1))
                Else
                    ps(0).X += CDbl(ParamValues(value - 1))
                End If
                value = CInt(result.Tables(0).Rows(i)("y1"))
                If value = 0 Then
                    ps(0).Y = ps(0).Y
                ElseIf value < 0 Then
                    ps(0).Y -= CDbl(ParamValues(0 - value - 1))
                Else
                    ps(0).Y += CDbl(ParamValues(value - 1))
                End If
                value = CInt(result.Tables(0).Rows(i)("x2"))
                If value = 0 Then
                    ps(1).X = ps(1).X
                ElseIf value < 0 Then
                    ps(1).X -= CDbl(ParamValues(0 - value - 1))
                Else
                    ps(1).X += CDbl(ParamValues(value - 1))
                End If
                value = CInt(result.Tables(0).Rows(i)("y2"))
                If value = 0 Then
                    ps(1).Y = ps(1).Y
                ElseIf value < 0 Then
                    ps(1).Y -= CDbl(ParamValues(0 - value - 1))
                Else
                    ps(1).Y += CDbl(ParamValues(value - 1))
                End If
                ' Rotation about pt is applied before the optional GetJXPt mapping, in both the
                ' line and the arc branches.
                For j As Integer = 0 To ps.Length - 1
                    RotatePoint(ps(j), Angle, pt)
                Next
                Dim pline As New PolyLineBlock
                Dim JXptAftrR As PointDouble   '基于半径，角度为JXAngle的点
                If JXAngle <> -1 Then
                    JXptAftrR = GetExtendPt(pt, JXAngle, 100)
                    For k As Integer = 0 To ps.Length - 1
                        ps(k) = GetJXPt(pt, JXptAftrR, ps(k))
                    Next
                End If
                pline.ps = ps
                graphy.data.Add(pline)
            ElseIf CInt(result.Tables(0).Rows(i)("IsLine")) = 0 Then
                Dim circleCenter As New PointDouble, R1 As Double = 0, R2 As Double = 0, Angle1 As Double = 0
                Dim PolyPs(2) As PointDouble, value As Integer
                PolyPs(0) = pt : PolyPs(1) = pt : PolyPs(2) = pt
                value = CInt(result.Tables(0).Rows(i)("x1"))
                If value = 0 Then
                    PolyPs(0).X = pt.X
                ElseIf value < 0 Then
                    PolyPs(0).X -= CDbl(ParamValues(0 - value - 1))
                Else
                    PolyPs(0).X += CDbl(ParamValues(value - 1))
                End If
                value = CInt(result.Tables(0).Rows(i)("y1"))
                If value = 0 Then
                    PolyPs(0).Y = pt.Y
                ElseIf value < 0 Then
                    PolyPs(0).Y -= CDbl(ParamValues(0 - value - 1))
                Else
                    PolyPs(0).Y += CDbl(ParamValues(value - 1))
                End If
                value = CInt(result.Tables(0).Rows(i)("x2"))
                If value = 0 Then
                    PolyPs(1).X = pt.X
                ElseIf value < 0 Then
                    PolyPs(1).X -= CDbl(ParamValues(0 - value - 1))
                Else
                    PolyPs(1).X += CDbl(ParamValues(value - 1))
                End If
                value = CInt(result.Tables(0).Rows(i)("y2"))
                If value = 0 Then
                    PolyPs(1).Y = pt.Y
                ElseIf value < 0 Then
                    PolyPs(1).Y -= CDbl(ParamValues(0 - value - 1))
                Else
                    PolyPs(1).Y += CDbl(ParamValues(value - 1))
                End If
                value = CInt(result.Tables(0).Rows(i)("x3"))
                If value = 0 Then
                    PolyPs(2).X = pt.X
                ElseIf value < 0 Then
                    PolyPs(2).X -= CDbl(ParamValues(0 - value - 1))
                Else
                    PolyPs(2).X += CDbl(ParamValues(value - 1))
                End If
                value = CInt(result.Tables(0).Rows(i)("y3"))
                If value = 0 Then
                    PolyPs(2).Y = pt.Y
                ElseIf value < 0 Then
                    PolyPs(2).Y -= CDbl(ParamValues(0 - value - 1))
                Else
                    PolyPs(2).Y += CDbl(ParamValues(value - 1))
                End If
                For j As Integer = 0 To PolyPs.Length - 1
                    RotatePoint(PolyPs(j), Angle, pt)
                Next
                If JXAngle <> -1 Then '获取基于角度的点
                    Dim JXptAftrR As PointDouble   '基于半径，角度为JXAngle的点
                    JXptAftrR = GetExtendPt(pt, JXAngle, 100)

                    For k As Integer = 0 To PolyPs.Length - 1
                        PolyPs(k) = GetJXPt(pt, JXptAftrR, PolyPs(k))
                    Next
                End If
                ' Rows whose three points do not define a circle are skipped, so the union can
                ' have fewer members than there are rows.
                If Not ThreeEnsureCircle(PolyPs(0), PolyPs(1), PolyPs(2), circleCenter, R1, R2, Angle1) Then Continue For
                graphy.data.Add(LayerObjectClass.ConstructGraphy(circleCenter, R1, R2, Angle1))
            ElseIf CInt(result.Tables(0).Rows(i)("IsLine")) = 3 Then
                ' A circle row keeps its centre at pt (after the optional GetJXPt mapping) and
                ' takes its radius from the id in x1.
                Dim pt1 As PointDouble = pt, R1 As Double = 0, R2 As Double = 0, Angle1 As Double = 360, value As Integer
                value = result.Tables(0).Rows(i)("x1")
                R1 = CDbl(ParamValues(value - 1))
                If JXAngle <> -1 Then '获取基于角度的点
                    Dim JXptAftrR As PointDouble   '基于半径，角度为JXAngle的点
                    JXptAftrR = GetExtendPt(pt, JXAngle, 100)
                    pt1 = GetJXPt(pt, JXptAftrR, pt1)
                End If
                graphy.data.Add(LayerObjectClass.ConstructGraphy(pt1, R1, R2, Angle1))
            End If
        Next
        result.Dispose()
        result = Nothing
    End Sub
    ''' <summary>
    ''' Tests an outline against a stored custom template; graphic types that are not templates fail
    ''' at once. The template is rebuilt at a fixed far point with no rotation, and a polyline
    ''' outline is first split into two-point segments so that both sides are unions. If the first
    ''' comparison fails, the template is rebuilt with JXAngle 0 and compared once more. Ellipses
    ''' and other block types return False.
    ''' </summary>
    Private Function IsSameDefind(ByVal obj As GraphicsBlock, ByVal graphytype As Integer, ByRef angle As Double, ByRef insertpt As PointDouble) As Boolean
        If ZDYAreaClass.IsZDYArea(graphytype) = False Then
            Return False
        End If
        Dim DefaultDrawPT As New PointDouble(5000000, 5000000)
        Dim IsyIsYSame As Boolean
        Dim GraphyDefualObj As UnionBlock = Nothing
        ' JXAngle -1 turns off the GetJXPt mapping for the first attempt.
        Call GetDefualtGraphy(DefaultDrawPT, graphytype, 0, GraphyDefualObj, -1)
        If TypeOf obj Is PolyLineBlock Then
            Dim unionObj As New UnionBlock
            Call PoleToUnion(obj, unionObj)
            If Not IsSameAreaGraphy(unionObj, GraphyDefualObj, DefaultDrawPT, angle, insertpt) Then
                GraphyDefualObj = Nothing
                Call GetDefualtGraphy(DefaultDrawPT, graphytype, 0, GraphyDefualObj, 0)
                Return IsSameAreaGraphy(unionObj, GraphyDefualObj, DefaultDrawPT, angle, insertpt)
            Else
                Return True
            End If
        ElseIf TypeOf obj Is UnionBlock Then
            If Not IsSameAreaGraphy(CType(obj, UnionBlock), GraphyDefualObj, DefaultDrawPT, angle, insertpt) Then
                GraphyDefualObj = Nothing
                Call GetDefualtGraphy(DefaultDrawPT, graphytype, 0, GraphyDefualObj, 0)
                Return IsSameAreaGraphy(CType(obj, UnionBlock), GraphyDefualObj, DefaultDrawPT, angle, insertpt)
            Else
                Return True
            End If
        End If
        Return IsyIsYSame
    End Function
    ''' <summary>
    ''' Splits a polyline of n points into n-1 two-point segments, so a closed five-point rectangle
    ''' becomes four members, the same form GetDefualtGraphy builds.
    ''' </summary>
    Private Sub PoleToUnion(ByVal lineobj As PolyLineBlock, ByRef unionObj As UnionBlock)
        unionObj = New UnionBlock
        For i As Integer = 0 To lineobj.ps.Length - 2
            Dim plined As New PolyLineBlock, graphyPS(1) As PointDouble
            graphyPS(0) = lineobj.ps(i) : graphyPS(1) = lineobj.ps(i + 1)
            plined.ps = graphyPS
            unionObj.data.Add(plined)
        Next


    End Sub
    Private Function IsSameAreaGraphy(ByVal obj As UnionBlock, ByVal SrcObj As UnionBlock, ByVal DefualInsertPt As PointDouble, _
                                      ByVal wc As Integer, ByRef angle As Double, ByRef insertpt As PointDouble) As Boolean
        If obj.data.Count <> SrcObj.data.Count Then Return False
        Dim SourcelineCount As Integer = 0, SourcearcCount As Integer = 0, DestlineCount As Integer = 0, DestarcCount As Integer = 0
        For i As Integer = 1 To obj.data.Count
            If TypeOf obj.data(i) Is PolyLineBlock Then
                SourcelineCount += 1
            Else
                SourcearcCount += 1
            End If
        Next
        For i As Integer = 1 To SrcObj.data.Count
            If TypeOf SrcObj.data(i) Is PolyLineBlock Then
                DestlineCount += 1
            Else
                DestarcCount += 1
            End If
        Next
        If SourcelineCount <> DestlineCount Or SourcearcCount <> DestarcCount Then Return False
        Dim Sourceps() As PointDouble = Nothing, Destps() As PointDouble = Nothing
        GetUnionOrderPS(obj, Sourceps)
        GetUnionOrderPS(SrcObj, Destps)
        If Sourceps Is Nothing OrElse Sourceps.Length < 2 Then Return False
        If Destps Is Nothing OrElse Destps.Length < 2 Then Return False
        If Sourceps.Length <> Destps.Length Then Return False
        Dim SourceLineInfo(Sourceps.Length - 2) As GraphyInfo, DestlineInfo(Destps.Length - 2) As GraphyInfo
        If Not MathClass.GetPtsDirect(Sourceps) Then
            For i As Integer = 2 To Sourceps.Length - 1
                SourceLineInfo(i - 1).Len = CalcDistance(Sourceps(i), Sourceps(i - 1))
                SourceLineInfo(i - 1).Ang = GetTowLinesAngle(Sourceps(i), Sourceps(i - 2), Sourceps(i - 1))
                SourceLineInfo(i - 1).pt1 = Sourceps(i) : SourceLineInfo(i - 1).pt2 = Sourceps(i - 1)
            Next
            SourceLineInfo(SourceLineInfo.Length - 1).Len = CalcDistance(Sourceps(1), Sourceps(0))
            SourceLineInfo(SourceLineInfo.Length - 1).Ang = GetTowLinesAngle(Sourceps(1), Sourceps(Sourceps.Length - 2), Sourceps(0))
            SourceLineInfo(SourceLineInfo.Length - 1).pt1 = Sourceps(1) : SourceLineInfo(SourceLineInfo.Length - 1).pt2 = Sourceps(0)
        Else
            For i As Integer = 0 To Sourceps.Length - 3
                SourceLineInfo(i).Len = CalcDistance(Sourceps(i), Sourceps(i + 1))
                SourceLineInfo(i).Ang = GetTowLinesAngle(Sourceps(i), Sourceps(i + 2), Sourceps(i + 1))
                SourceLineInfo(i).pt1 = Sourceps(i) : SourceLineInfo(i).pt2 = Sourceps(i + 1)
            Next
            SourceLineInfo(SourceLineInfo.Length - 1).Len = CalcDistance(Sourceps(Sourceps.Length - 2), Sourceps(Sourceps.Length - 1))
            SourceLineInfo(SourceLineInfo.Length - 1).Ang = GetTowLinesAngle(Sourceps(Sourceps.Length - 2), Sourceps(1), Sourceps(Sourceps.Length - 1))
            SourceLineInfo(SourceLineInfo.Length - 1).pt1 = Sourceps(Sourceps.Length - 2) : SourceLineInfo(SourceLineInfo.Length - 1).pt2 = Sourceps(Sourceps.Length - 1)
        End If
        '目的图    
        If Not MathClass.GetPtsDirect(Destps) Then
            For i As Integer = 2 To Sourceps.Length - 1
                DestlineInfo(i - 1).Len = CalcDistance(Destps(i), Destps(i - 1))
                DestlineInfo(i - 1).Ang = GetTowLinesAngle(Destps(i), Destps(i - 2), Destps(i - 1))
                DestlineInfo(i - 1).pt1 = Destps(i) : DestlineInfo(i - 1).pt2 = Destps(i - 1)

            Next
            DestlineInfo(DestlineInfo.Length - 1).Len = CalcDistance(Destps(1), Destps(0))
            DestlineInfo(DestlineInfo.Length - 1).Ang = GetTowLinesAngle(Destps(1), Destps(Destps.Length - 2), Destps(0))
            DestlineInfo(DestlineInfo.Length - 1).pt1 = Destps(1) : DestlineInfo(DestlineInfo.Length - 1).pt2 = Destps(0)
        Else
            For i As Integer = 0 To Destps.Length - 3
                DestlineInfo(i).Len = CalcDistance(Destps(i), Destps(i + 1))
                DestlineInfo(i).Ang = GetTowLinesAngle(Destps(i), Destps(i + 2), Destps(i + 1))
                DestlineInfo(i).pt1 = Destps(i) : DestlineInfo(i).pt2 = Destps(i + 1)
            Next
            DestlineInfo(DestlineInfo.Length - 1).Len = CalcDistance(Destps(Destps.Length - 2), Destps(Destps.Length - 1))
            DestlineInfo(DestlineInfo.Length - 1).Ang = GetTowLinesAngle(Destps(Destps.Length - 2), Destps(1), Destps(Destps.Length - 1))
            DestlineInfo(DestlineInfo.Length - 1).pt1 = Destps(Destps.Length - 2) : DestlineInfo(DestlineInfo.Length - 1).pt2 = Destps(Destps.Length - 1)
        End If
        For i As Integer = 0 To SourceLineInfo.Length - 1
            If Math.Abs(SourceLineInfo(i).Len - DestlineInfo(0).Len) <= wc AndAlso ComponentMath.IsSameAngle1(SourceLineInfo(i).Ang, DestlineInfo(i).Ang) Then
                Dim j As Integer = 0
                For j = i To SourceLineInfo.Length - 1
                    If Not Math.Abs(SourceLineInfo(j).Len - DestlineInfo(j - i).Len) < wc OrElse Not ComponentMath.IsSameAngle1(SourceLineInfo(j).Ang, DestlineInfo(j - i).Ang) Then
                        Exit For
                    End If
                Next
                If j = SourceLineInfo.Length Then
                    For j = 0 To i - 1
                        If Not Math.Abs(SourceLineInfo(j).Len - DestlineInfo(DestlineInfo.Length - i + j).Len) < wc OrElse Not ComponentMath.IsSameAngle1(SourceLineInfo(j).Ang, DestlineInfo(DestlineInfo.Length - i + j).Ang) Then
                            Exit For
                        End If
                    Next
                    If j = i Then
                        '求角度
                        Dim pt1 As PointDouble = GetTowLineIntersecPt(SourceLineInfo(i).pt1, SourceLineInfo(i).pt2, DestlineInfo(0).pt1, DestlineInfo(0).pt2)
                        If IsPtDblNothing(pt1) Then
                            angle = 0
                        Else
                            angle = GetTowLinesAngle(DestlineInfo(0).pt1, SourceLineInfo(i).pt1, pt1)
                        End If
                        Dim insertpt1 As PointDouble = DestlineInfo(0).pt1
                        RotatePoint(insertpt1, angle, DefualInsertPt)
                        insertpt = GetExtendPt(DefualInsertPt, GetLineAngle(SourceLineInfo(i).pt1, insertpt1), CalcDistance(insertpt1, SourceLineInfo(i).pt1))
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Decides whether outline obj is template SrcObj moved and rotated. Both must have the same
    ''' number of members and the same split between polylines and other members, and
    ''' GetUnionOrderPS must give point lists of equal length. Each edge is described by its length
    ''' and a corner angle. Every cyclic start in obj is tried against the template read forwards,
    ''' then against the template read backwards, with lengths agreeing within 1 and angles by
    ''' IsSameAngle1. The first fit sets angle and insertpt.
    ''' </summary>
    Private Function IsSameAreaGraphy(ByVal obj As UnionBlock, ByVal SrcObj As UnionBlock, ByVal DefualInsertPt As PointDouble, ByRef angle As Double, ByRef insertpt As PointDouble) As Boolean
        If obj.data.Count <> SrcObj.data.Count Then Return False
        Dim SourcelineCount As Integer = 0, SourcearcCount As Integer = 0, DestlineCount As Integer = 0, DestarcCount As Integer = 0
        For i As Integer = 1 To obj.data.Count
            If TypeOf obj.data(i) Is PolyLineBlock Then
                SourcelineCount += 1
            Else
                SourcearcCount += 1
            End If
        Next
        For i As Integer = 1 To SrcObj.data.Count
            If TypeOf SrcObj.data(i) Is PolyLineBlock Then
                DestlineCount += 1
            Else
                DestarcCount += 1
            End If
        Next
        If SourcelineCount <> DestlineCount Or SourcearcCount <> DestarcCount Then Return False
        Dim Sourceps() As PointDouble = Nothing, Destps() As PointDouble = Nothing
        ' Both unions are ordered into point chains; a chain shorter than 2, or chains of unequal
        ' length, cannot match.
        GetUnionOrderPS(obj, Sourceps)
        GetUnionOrderPS(SrcObj, Destps)
        If Sourceps Is Nothing OrElse Sourceps.Length < 2 Then Return False
        If Destps Is Nothing OrElse Destps.Length < 2 Then Return False
        If Sourceps.Length <> Destps.Length Then Return False
        Dim SourceLineInfo(Sourceps.Length - 2) As GraphyInfo, DestlineInfo(Destps.Length - 2) As GraphyInfo, DestlineInfoR(Destps.Length - 2) As GraphyInfo
        ' Entry i-1 holds edge ps(i)-ps(i-1) and the angle at ps(i-1) between its neighbours.
        ' Entry 0 closes the ring using ps(n-2) as the neighbour of ps(0), which relies on the
        ' chain repeating its first point at the end.
        For i As Integer = 2 To Sourceps.Length - 1
            SourceLineInfo(i - 1).Len = CalcDistance(Sourceps(i), Sourceps(i - 1))
            SourceLineInfo(i - 1).Ang = GetTowLinesAngle(Sourceps(i), Sourceps(i - 2), Sourceps(i - 1))
            SourceLineInfo(i - 1).pt1 = Sourceps(i) : SourceLineInfo(i - 1).pt2 = Sourceps(i - 1)

        Next
        SourceLineInfo(0).Len = CalcDistance(Sourceps(1), Sourceps(0))
        SourceLineInfo(0).Ang = GetTowLinesAngle(Sourceps(1), Sourceps(Sourceps.Length - 2), Sourceps(0))
        SourceLineInfo(0).pt1 = Sourceps(1) : SourceLineInfo(0).pt2 = Sourceps(0)
        For i As Integer = 2 To Destps.Length - 1
            DestlineInfo(i - 1).Len = CalcDistance(Destps(i), Destps(i - 1))
            DestlineInfo(i - 1).Ang = GetTowLinesAngle(Destps(i), Destps(i - 2), Destps(i - 1))
            DestlineInfo(i - 1).pt1 = Destps(i) : DestlineInfo(i - 1).pt2 = Destps(i - 1)

        Next
        DestlineInfo(0).Len = CalcDistance(Destps(1), Destps(0))
        DestlineInfo(0).Ang = GetTowLinesAngle(Destps(1), Destps(Destps.Length - 2), Destps(0))
        DestlineInfo(0).pt1 = Destps(1) : DestlineInfo(0).pt2 = Destps(0)
        ' DestlineInfoR takes each template corner angle from the other neighbour, and
        ' DestlineInfoRR reverses the edge order. Together they give the template traversed in the
        ' opposite direction for the second search.
        For i As Integer = 2 To Destps.Length - 1
            DestlineInfoR(i - 1).Len = CalcDistance(Destps(i), Destps(i - 1))
            If i = Destps.Length - 1 Then
                DestlineInfoR(i - 1).Ang = GetTowLinesAngle(Destps(i - 1), Destps(1), Destps(i))
            Else
                DestlineInfoR(i - 1).Ang = GetTowLinesAngle(Destps(i - 1), Destps(i + 1), Destps(i))
            End If

            DestlineInfoR(i - 1).pt1 = Destps(i) : DestlineInfoR(i - 1).pt2 = Destps(i - 1)

        Next
        DestlineInfoR(0).Len = CalcDistance(Destps(1), Destps(0))
        DestlineInfoR(0).Ang = GetTowLinesAngle(Destps(0), Destps(2), Destps(1))
        DestlineInfoR(0).pt1 = Destps(1) : DestlineInfoR(0).pt2 = Destps(0)
        Dim DestlineInfoRR(Destps.Length - 2) As GraphyInfo
        For i As Integer = 0 To DestlineInfoR.Length - 1
            DestlineInfoRR(DestlineInfoR.Length - i - 1) = DestlineInfoR(i)
        Next
        ' Cyclic match: source edge i is aligned with template edge 0, edges i onward are checked
        ' against the template from 0, then edges 0..i-1 against the template's last i edges. With
        ' a template whose edges run 400,600,400,600 and an outline starting on a 600 edge, i=1
        ' succeeds when all corner angles agree.
        For i As Integer = 0 To SourceLineInfo.Length - 1
            If Math.Abs(SourceLineInfo(i).Len - DestlineInfo(0).Len) <= 1 AndAlso ComponentMath.IsSameAngle1(SourceLineInfo(i).Ang, DestlineInfo(0).Ang) Then
                Dim j As Integer = 0
                For j = i To SourceLineInfo.Length - 1
                    If Not Math.Abs(SourceLineInfo(j).Len - DestlineInfo(j - i).Len) < 1 OrElse Not ComponentMath.IsSameAngle1(SourceLineInfo(j).Ang, DestlineInfo(j - i).Ang) Then
                        Exit For
                    End If
                Next
                If j = SourceLineInfo.Length Then
                    For j = 0 To i - 1
                        If Not Math.Abs(SourceLineInfo(j).Len - DestlineInfo(DestlineInfo.Length - i + j).Len) < 1 OrElse Not ComponentMath.IsSameAngle1(SourceLineInfo(j).Ang, DestlineInfo(DestlineInfo.Length - i + j).Ang) Then
                            Exit For
                        End If
                    Next
                    If j = i Then
                        '求角度
                        Dim pt1 As PointDouble = GetTowLineIntersecPt(SourceLineInfo(i).pt1, SourceLineInfo(i).pt2, DestlineInfo(0).pt1, DestlineInfo(0).pt2)
                        If IsPtDblNothing(pt1) Then
                            angle = 0
                        Else
                            angle = GetTowLinesAngle(DestlineInfo(0).pt1, SourceLineInfo(i).pt1, pt1)
                        End If
                        Dim insertpt1 As PointDouble = DestlineInfo(0).pt1
                        RotatePoint(insertpt1, angle, DefualInsertPt)
                        insertpt = GetExtendPt(DefualInsertPt, GetLineAngle(SourceLineInfo(i).pt1, insertpt1), CalcDistance(insertpt1, SourceLineInfo(i).pt1))
                        Return True
                    End If
                End If
            End If
        Next
        ' Second search, against the reversed template, for outlines traversed in the opposite
        ' direction.
        For i As Integer = 0 To SourceLineInfo.Length - 1
            If Math.Abs(SourceLineInfo(i).Len - DestlineInfoRR(0).Len) <= 1 AndAlso ComponentMath.IsSameAngle1(SourceLineInfo(i).Ang, DestlineInfoRR(0).Ang) Then
                Dim j As Integer = 0
                For j = i To SourceLineInfo.Length - 1
                    If Not Math.Abs(SourceLineInfo(j).Len - DestlineInfoRR(j - i).Len) < 1 OrElse Not ComponentMath.IsSameAngle1(SourceLineInfo(j).Ang, DestlineInfoRR(j - i).Ang) Then
                        Exit For
                    End If
                Next
                If j = SourceLineInfo.Length Then
                    For j = 0 To i - 1
                        If Not Math.Abs(SourceLineInfo(j).Len - DestlineInfoRR(DestlineInfoRR.Length - i + j).Len) < 1 OrElse Not ComponentMath.IsSameAngle1(SourceLineInfo(j).Ang, DestlineInfoRR(DestlineInfoRR.Length - i + j).Ang) Then
                            Exit For
                        End If
                    Next
                    If j = i Then
                        '求角度
                        Dim pt1 As PointDouble = GetTowLineIntersecPt(SourceLineInfo(i).pt1, SourceLineInfo(i).pt2, DestlineInfoRR(0).pt1, DestlineInfoRR(0).pt2)
                        If IsPtDblNothing(pt1) Then
                            angle = 0
                        Else
                            angle = GetTowLinesAngle(DestlineInfoRR(0).pt1, SourceLineInfo(i).pt1, pt1)
                        End If
                        Dim insertpt1 As PointDouble = DestlineInfoRR(0).pt1
                        RotatePoint(insertpt1, angle, DefualInsertPt)
                        insertpt = GetExtendPt(DefualInsertPt, GetLineAngle(SourceLineInfo(i).pt1, insertpt1), CalcDistance(insertpt1, SourceLineInfo(i).pt1))
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function
    Private Function IsSameGraphy(ByVal obj As UnionBlock, ByVal obj1 As UnionBlock, ByRef angle As Double, ByRef insertpt As PointDouble) As Boolean

        If obj.data.Count <> obj1.data.Count Then Return False
        Dim line1Count As Integer = 0, arcCount As Integer = 0, line2Count As Integer = 0, arc2Count As Integer = 0
        For i As Integer = 1 To obj.data.Count
            If TypeOf obj.data(i) Is PolyLineBlock Then
                line1Count += 1
            Else
                arcCount += 1
            End If
        Next
        For i As Integer = 1 To obj1.data.Count
            If TypeOf obj1.data(i) Is PolyLineBlock Then
                line2Count += 1
            Else
                arc2Count += 1
            End If
        Next
        If line1Count <> line2Count Or arcCount <> arc2Count Then Return False
        Dim Sourceps() As PointDouble = Nothing, Destps() As PointDouble = Nothing
        GetUnionOrderPS(obj, Sourceps)
        GetUnionOrderPS(obj1, Destps)
        If Sourceps Is Nothing OrElse Sourceps.Length < 2 Then Return False
        If Destps Is Nothing OrElse Destps.Length < 2 Then Return False
        If Sourceps.Length <> Destps.Length Then Return False
        If Not MathClass.GetPtsDirect(Sourceps) Then
            For i As Integer = 0 To Int(Sourceps.Length / 2)
                Dim pt1 As PointDouble = Sourceps(i)
                Sourceps(i) = Sourceps(Sourceps.Length - 1 - i)
                Sourceps(Sourceps.Length - 1 - i) = pt1
            Next
        End If

        If Not MathClass.GetPtsDirect(Destps) Then
            For i As Integer = 0 To Int(Destps.Length / 2)
                Dim pt3 As PointDouble = Destps(i)
                Destps(i) = Destps(Destps.Length - 1 - i)
                Destps(Destps.Length - 1 - i) = pt3
            Next
        End If
        Dim Sourceps1() As PointDouble = Nothing
        If IsSamePoint(Sourceps(0), Sourceps(Sourceps.Length - 1)) Then
            Sourceps1 = Sourceps
            ReDim Sourceps(Sourceps1.Length - 2)
            For i As Integer = 0 To Sourceps1.Length - 2
                Sourceps(i) = Sourceps1(i)
            Next
        End If
        Dim Destps1() As PointDouble = Nothing
        If IsSamePoint(Destps(0), Destps(Destps.Length - 1)) Then
            Destps1 = Destps
            ReDim Destps(Destps1.Length - 2)
            For i As Integer = 0 To Destps1.Length - 2
                Destps(i) = Destps1(i)
            Next
        End If
        If Sourceps.Length <> Destps.Length Then Return False
        Dim SourceValue As Double, SourceAngle As Double
        SourceValue = CalcDistance(Sourceps(1), Sourceps(0))
        SourceAngle = GetLineAngle(Sourceps(1), Sourceps(0))
        Dim i1 As Integer = 0, i2 As Integer = 0
        For i As Integer = 0 To Destps.Length - 1
            i1 = (i + 1) Mod Destps.Length
            Dim value As Double, tempAngle As Double
            value = CalcDistance(Destps(i), Destps(i1))
            If Math.Abs(value - SourceValue) < 2 Then
                Dim isIndexSame As Integer = i1, isSame As Boolean = True, SourceCalAngle As Double
                tempAngle = GetLineAngle(Destps(i1), Destps(i)) '目的线与x轴夹角
                SourceCalAngle = SourceAngle - tempAngle ' 按目的线生成副图，所需旋转的角度
                If SourceCalAngle < 0 Then SourceCalAngle += 360
                Dim PlinePt As PointDouble = Destps(i) '相同直线时作参照的点
                RotatePoint(PlinePt, SourceCalAngle, New PointDouble(0, 0))  '旋转，使目的图的 直线与源相同
                insertpt.X = Sourceps(0).X - PlinePt.X : insertpt.Y = Sourceps(0).Y - PlinePt.Y

                For j As Integer = 1 To Sourceps.Length - 2

                    SourceValue = CalcDistance(Sourceps(j), Sourceps(j + 1))
                    SourceAngle = GetLineAngle(Sourceps(j + 1), Sourceps(j))
                    '格式化其中一个点的索引，使目的点与源的点相同
                    i1 = (isIndexSame + j - 1) Mod Sourceps.Length
                    i2 = (i1 + 1) Mod Sourceps.Length
                    Dim value1 As Double, tempAngle1 As Double
                    value1 = CalcDistance(Destps(i1), Destps(i2))
                    tempAngle1 = GetLineAngle(Destps(i2), Destps(i1))

                    If Math.Abs(value1 - SourceValue) < 2 Then

                        If Not IssameAng(SourceCalAngle, SourceAngle - tempAngle1) Then
                            isSame = False
                            SourceValue = CalcDistance(Sourceps(1), Sourceps(0))
                            SourceAngle = GetLineAngle(Sourceps(1), Sourceps(0))
                            Exit For
                        End If
                    Else
                        isSame = False
                        SourceValue = CalcDistance(Sourceps(1), Sourceps(0))
                        SourceAngle = GetLineAngle(Sourceps(1), Sourceps(0))
                        Exit For
                    End If
                Next
                If isSame Then
                    angle = SourceCalAngle
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    Private Function IssameAng(ByVal ang As Double, ByVal ang1 As Double) As Boolean
        If ang < 0 Then ang += 360
        If ang1 < 0 Then ang1 += 360
        If Math.Abs(ang - ang1) Mod 360 < 1 OrElse Math.Abs(360 - Math.Abs(ang - ang1) Mod 360) < 1 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Graphic type of the pub item behind an insert item; DrawOtherPole uses it to choose which
    ''' template to compare.
    ''' </summary>
    Private Function GetgraphyType(ByVal ins_id As Integer, ByRef graphytype As Integer) As Boolean
        Dim sqlQuery As String = "select graphytype from ins_cpt_item a ,pub_cpt_item b " & _
                                " where a.pub_id=b.id and a.id=? "
        Dim result As New DataSet
        result = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ins_id)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "查询公共构件出错") Then
            Return False
        End If
        If result Is Nothing OrElse result.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        graphytype = result.Tables(0).Rows(0)(0)
        Return True
    End Function
    Private Sub Insert_pub_cpt_item(ByVal pid As Integer, ByVal id As Integer, ByVal name As String, ByVal descript As String, ByVal graphytype As Integer, ByVal orderid As Integer)
        Dim Inssql As String = "insert into pub_cpt_item values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(descript)
        g_db.SqlParameters.Add(graphytype)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(Inssql, True, "插入公共构件表出错", CommandType.Text)
    End Sub
    ''' <summary>
    ''' First pub item with this class, name and description, returning both its id and its graphic
    ''' type.
    ''' </summary>
    Private Function Get_put_cpt_item_grapytype(ByVal cptid As Integer, ByVal name As String, ByVal descript As String, ByRef id As Integer, ByRef graphytype As Integer) As Boolean
        Dim sqlQuery As String = "select id,graphytype from pub_cpt_item where pid=? and name=? and descript =?"
        Dim result As New DataSet
        result = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(descript)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "查询公共构件表出错！") Then
            Return False
        End If
        If result Is Nothing OrElse result.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        id = result.Tables(0).Rows(0)("id") : graphytype = result.Tables(0).Rows(0)("graphytype")
        Return True
    End Function
    ''' <summary>
    ''' Colours a column's outline layer fno and fill layer fno+1 by class: colour index 1 for 框架柱
    ''' and 3 for 构造柱. Other classes keep their current colour.
    ''' </summary>
    Public Sub SetPoleColor(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        Dim className As String = DBOperationClass.GetClassName(type)
        Select Case className
            Case "框架柱"
                Me.CadObj.SetGraphyColor(fno, fid, 1)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 1)

            Case "构造柱"
                Me.CadObj.SetGraphyColor(fno, fid, 3)
                Me.CadObj.SetGraphyColor(fno + 1, fid, 3)
        End Select
    End Sub
    Private Sub GetInsertPt_Angle(ByVal ps() As PointDouble, ByVal mapid As Integer, ByRef InsertPt As PointDouble, ByRef Angle As Double)
        Dim sqlQuery As String, oldAngle As Double, chlAngle As Double, AreaAngle1 As Double, frAngle As Double
        Dim ZdyparamCol As New Collection
        Dim areaPS() As PointDouble
        sqlQuery = "select  id,value from pub_cpt_graphy_param where pid= ? order by id  "
        Dim result As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(mapid)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "得名称构件id出错！") Then
            Return
        End If
        If Not result Is Nothing Then
            If result.Tables(0).Rows.Count = 0 Then
                Return
            End If
            For i As Integer = 0 To result.Tables(0).Rows.Count - 1
                ZdyparamCol.Add(result.Tables(0).Rows(i)(1), result.Tables(0).Rows(i)(0))
            Next
            sqlQuery = "select * from pub_cpt_ZDYgraphy_param where pid=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(mapid)
            If Not g_db.QueryInterfacePara(sqlQuery, result, "得名称构件id出错！") Then
                Return
            End If
            If Not result Is Nothing Then
                If result.Tables(0).Rows.Count = 0 Then
                    Return
                End If
                Dim AreaPS1() As PointDouble = Nothing, islinearea As Boolean = True
                For i As Integer = 0 To result.Tables(0).Rows.Count - 1
                    If AreaPS1 Is Nothing Then
                        ReDim AreaPS1(1)
                    Else
                        ReDim Preserve AreaPS1(AreaPS1.Length + 1)
                    End If
                    Dim ValueX As Integer = result.Tables(0).Rows(i)(2), ValueY As Integer = result.Tables(0).Rows(i)(3)
                    If ValueX > 0 Then
                        AreaPS1(AreaPS1.Length - 2).X = ZdyparamCol(CStr(Math.Abs(ValueX)))
                    Else
                        AreaPS1(AreaPS1.Length - 2).X = CDbl(ZdyparamCol(CStr(Math.Abs(ValueX)))) * -1
                    End If
                    If ValueY > 0 Then
                        AreaPS1(AreaPS1.Length - 2).Y = ZdyparamCol(CStr(Math.Abs(ValueY)))
                    Else
                        AreaPS1(AreaPS1.Length - 2).Y = CDbl(ZdyparamCol(CStr(Math.Abs(ValueY)))) * -1
                    End If
                    If CInt(result.Tables(0).Rows(i)(1)) = 1 Then
                        ValueX = result.Tables(0).Rows(i)(4) : ValueY = result.Tables(0).Rows(i)(5)
                    Else
                        ValueX = result.Tables(0).Rows(i)(6) : ValueY = result.Tables(0).Rows(i)(7)
                    End If
                    If ValueX > 0 Then
                        AreaPS1(AreaPS1.Length - 1).X = ZdyparamCol(CStr(Math.Abs(ValueX)))
                    Else
                        AreaPS1(AreaPS1.Length - 1).X = CDbl(ZdyparamCol(CStr(Math.Abs(ValueX)))) * -1
                    End If
                    If ValueY > 0 Then
                        AreaPS1(AreaPS1.Length - 1).Y = ZdyparamCol(CStr(Math.Abs(ValueY)))
                    Else
                        AreaPS1(AreaPS1.Length - 1).Y = CDbl(ZdyparamCol(CStr(Math.Abs(ValueY)))) * -1
                    End If
                Next
                ReDim areaPS(CInt(AreaPS1.Length / 2) + 1)
                Dim index As Integer = 0, len1 As Double, len2 As Double
                len1 = Math.Min(Math.Abs(AreaPS1(0).X - AreaPS1(2).X) + Math.Abs(AreaPS1(0).Y - AreaPS1(2).Y), Math.Abs(AreaPS1(0).X - AreaPS1(3).X) + Math.Abs(AreaPS1(0).Y - AreaPS1(3).Y))
                len2 = Math.Min(Math.Abs(AreaPS1(1).X - AreaPS1(2).X) + Math.Abs(AreaPS1(1).Y - AreaPS1(2).Y), Math.Abs(AreaPS1(1).X - AreaPS1(3).X) + Math.Abs(AreaPS1(1).Y - AreaPS1(3).Y))
                If len1 < len2 Then index = 1 Else index = 0
                areaPS(0) = AreaPS1(index)
                index = 0
                For i As Integer = 0 To areaPS.Length - 1
                    If Math.Abs(AreaPS1(index).X - areaPS(areaPS.Length - 1).X) + Math.Abs(AreaPS1(index).Y - areaPS(areaPS.Length - 1).Y) <= Math.Abs(AreaPS1(index + 1).X - areaPS(areaPS.Length - 1).X) + Math.Abs(AreaPS1(index + 1).Y - areaPS(areaPS.Length - 1).Y) Then
                        areaPS(i) = AreaPS1(index + 1)
                    Else
                        areaPS(i) = AreaPS1(index)
                    End If
                    index += 2
                Next
                AreaAngle1 = GetLineAngle(areaPS(0), areaPS(1)) : chlAngle = GetLineAngle(areaPS(2), areaPS(1))

                '按相同的与其它直线形成的角点在图中的顺序确认 相同导入截面点的顺序
                '确定相所导入截面相同的点（与二条相同直线相交形成的点，或与一条直线垂直的直线所形成的点，这个点在源图中位于导入截面二条相同直线所与之相交点的顺
                '序是相同的，且与二条直线所形成的角度是相等的
                index = 0
                For i As Integer = 0 To ps.Length - 1

                    If i = 0 Then
                        oldAngle = GetLineAngle(ps(ps.Length - 1), ps(i))
                    Else
                        oldAngle = GetLineAngle(ps(i - 1), areaPS(i))
                    End If
                    If i = ps.Length - 1 Then
                        frAngle = GetLineAngle(ps(0), areaPS(i))
                    Else
                        frAngle = GetLineAngle(ps(i + 1), areaPS(i))

                    End If

                    If ComponentMath.IsSameAngle(AreaAngle1, oldAngle) And ComponentMath.IsSameAngle(chlAngle, frAngle) OrElse ComponentMath.IsSameAngle(AreaAngle1, frAngle) And ComponentMath.IsSameAngle(chlAngle, oldAngle) Then
                        index = i
                        Exit For
                    End If
                Next

                InsertPt.X = ps(index).X - areaPS(1).X : InsertPt.Y = ps(index).Y - areaPS(1).Y
                Angle = GetLineAngle(ps(index), InsertPt) - GetLineAngle(areaPS(1), New PointDouble(0, 0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Guards against drawing a column twice. It fetches objects on layer RealZCNO inside the
    ''' outline's bounding box and returns True if any of them overlaps the outline according to
    ''' OverlayClass.IsOverGraphy. Running the conversion again over the same drawing therefore
    ''' skips columns already placed.
    ''' </summary>
    Private Function IsHaveSamePole(ByVal obj As GraphicsBlock) As Boolean
        Dim mbrColumn As New MBRVar, minbounds As New MBRVar
        Dim FoundEnts() As Integer = Nothing
        LayerObjectClass.GetMbrValue(obj, mbrColumn)
        CadObj.GetLayerObj(RealZCNO, mbrColumn.XMin, mbrColumn.YMin, mbrColumn.XMax, mbrColumn.YMax, FoundEnts, True)
        If FoundEnts Is Nothing OrElse FoundEnts.Length = 0 Then Return False
        Dim gobj As GraphicsBlock
        For i As Integer = 0 To FoundEnts.Length - 1
            gobj = CadObj.GetObjValue(RealZCNO, FoundEnts(i))
            If OverlayClass.IsOverGraphy(obj, gobj) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Class id by exact typename; cpt_id is left unchanged when no row matches. Callers pass
    ''' GjType, so the type names in pub_cpt_class must equal the strings GetGJType returns.
    ''' </summary>
    Private Function Getcpt_id(ByRef cpt_id As Integer, ByVal name As String) As Boolean
        Dim sqlQuery As String = "select a.id from pub_cpt_class a where a.typename=? "
        Dim result As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        If Not g_db.QueryInterfacePara(sqlQuery, result, "查询构件类型出错") Then
            Return False
        End If
        If result Is Nothing OrElse result.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        cpt_id = result.Tables(0).Rows(0)(0)
        result.Dispose()
        result = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Same shape dispatch as Drawpole, for outlines without a label (Zb items). Nothing is
    ''' classified here: every outline uses the GjType set by ChanglePole, and these paths do not
    ''' use the TempPole cache.
    ''' </summary>
    Private Sub DrawNoNamePole(ByVal col As Collection)
        Dim polegj As Zb, polelineobj As GraphicsBlock
        Dim ps As PointDouble() = Nothing
        Dim isUnion As Boolean
        For i As Integer = 1 To col.Count
            polegj = col(i)
            polelineobj = polegj.zlineObj

            If TypeOf polelineobj Is PolyLineBlock Then
                ps = CType(polelineobj, PolyLineBlock).ps
                If Not IsSamePoint(ps(0), ps(ps.Length - 1)) Then Continue For
                If ps.Length >= 4 AndAlso IsSamePoint(ps(0), ps(ps.Length - 1)) Then
                    Select Case ps.Length
                        Case 5
                            If ComponentMath.IsParallel(ps(0), ps(1), ps(2), ps(3)) And ComponentMath.IsParallel(ps(0), ps(3), ps(1), ps(2)) _
                                And IsLineChLine(ps(0), ps(1), ps(1), ps(2)) Then
                                Me.drawNoNameJuXPole(polelineobj, ps)
                            End If
                        Case Else
                            Me.DrawNonameOtherPole(polelineobj)
                    End Select
                End If
            ElseIf TypeOf polelineobj Is EllipseBlock Then
                Me.DrawNonameCirclePole(polelineobj)
            ElseIf TypeOf polelineobj Is UnionBlock Then
                isUnion = False
                For m As Integer = 1 To CType(polelineobj, UnionBlock).data.Count
                    ' As in Drawpole, a union whose data(1) is not a PolyLineBlock goes straight
                    ' to the custom-section path.
                    If Not TypeOf CType(polelineobj, UnionBlock).data(1) Is PolyLineBlock Then
                        isUnion = True
                        Exit For
                    End If
                Next
                If isUnion Then
                    Me.DrawNonameOtherPole(polelineobj)
                Else
                    Call GetUnionOrderPS(CType(polelineobj, UnionBlock), ps)
                    If ps.Length = 5 And ComponentMath.IsParallel(ps(0), ps(1), ps(2), ps(3)) And ComponentMath.IsParallel(ps(0), ps(3), ps(1), ps(2)) _
                                   And IsLineChLine(ps(0), ps(1), ps(1), ps(2)) Then
                        Me.drawNoNameJuXPole(polelineobj, ps)
                    Else
                        Me.DrawNonameOtherPole(polelineobj)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rectangular column without a label. Reuse is by section alone: the first pub item of this
    ''' class and graphic type whose values are exactly {w, L} is taken. Otherwise a name is
    ''' generated from the class prefix and GetCopyName and prefixed with beforename. ApendPole
    ''' receives an extra False argument on this path.
    ''' </summary>
    Private Sub drawNoNameJuXPole(ByVal lineobj As GraphicsBlock, ByVal ps() As PointDouble)
        If lineobj Is Nothing Then
            Exit Sub
        End If
        Dim ins_cptid As Integer
        Dim PoleObjName As String = "", width As String = ""
        Getcpt_id(ins_cptid, GjType)
        Dim graphytype As Integer, Angle As Double, insert_cpt_id As Integer
        tempPaperid = paperid
        Dim lay_pub_cpt_id As Integer
        Select Case GjType
            Case "框架柱"
                graphytype = 1
            Case "构造柱"
                graphytype = 6
            Case "墙柱"
                graphytype = 79
            Case "墙构造柱"
                graphytype = 92
                tempPaperid = PolePaperid
        End Select

        ' Overlapping columns on the column layer are skipped before any lookup or write.
        If IsHaveSamePole(lineobj) Then Exit Sub
        Dim w As Integer, L As Integer, ParamValues() As Integer

        w = Math.Round(CalcDistance(ps(0), ps(1))) : L = Math.Round(CalcDistance(ps(1), ps(2)))
        width = w & "×" & L : ParamValues = New Integer() {w, L}
        Angle = 0
        ' Values must match in stored order, unlike GetangleByins_id, so a stored {400,600} does
        ' not serve a rectangle measured as 600×400; that case creates a new pub item.
        If IsNoNamePoleSameValues(graphytype, ParamValues, ins_cptid, lay_pub_cpt_id) Then
            ' The angle comes from the side order that matches the reused pub item's stored
            ' values.
            GetJuxinAng(lay_pub_cpt_id, ps, Angle, ParamValues)
            If Not IsInIns_cpt(lay_pub_cpt_id, tempPaperid, insert_cpt_id) Then AddCptClass.AddInsCpt(insert_cpt_id, tempPaperid, lay_pub_cpt_id)
        Else
            Dim pubnamePre As String = GetClassPre(ins_cptid)
            ' GetCopyName produces a name under the class prefix, and beforename is then prepended
            ' as it is for labelled poles.
            PoleObjName = DBOperationClass.GetCopyName(ins_cptid, pubnamePre) : PoleObjName = beforename + PoleObjName
            AddCptClass.AddPubCpt(ins_cptid, lay_pub_cpt_id, PoleObjName, width, graphytype, ParamValues)
            AddCptClass.AddInsCpt(insert_cpt_id, tempPaperid, lay_pub_cpt_id) '墙柱保存图号为建筑平面的，1105收藏
            Angle = GetLineAngle(ps(0), ps(1))
        End If
        Dim CenterPt = New PointDouble((ps(0).X + ps(2).X) / 2, (ps(0).Y + ps(2).Y) / 2)
        If GjType = "墙构造柱" Then
            Call Me.ApendWallPole(CenterPt, Angle, ps, insert_cpt_id, -1)
        Else
            Call ApendPole(CenterPt, Angle, ps, insert_cpt_id, -1, False)
        End If
    End Sub
    ''' <summary>
    ''' Name prefix stored for a class, used to generate names for unlabelled columns; the query
    ''' failing gives an empty string.
    ''' </summary>
    Private Function GetClassPre(ByVal id As Integer) As String
        Dim result As DataSet = Nothing
        Dim pSql As String = "select  prename from pub_cpt_class where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(pSql, result, "查询构件类型表不成功！") Then Return ""
        Return result.Tables(0).Rows(0)("prename")
    End Function
    ''' <summary>
    ''' Scans every pub item of the class and graphic type and returns the first whose value list,
    ''' ordered by id, equals values element by element. With an empty values array nothing can
    ''' match, so the method returns False.
    ''' </summary>
    Private Function IsNoNamePoleSameValues(ByVal graphytype As Integer, ByVal values() As Integer, ByVal cpt_id As Integer, ByRef pub_id As Integer) As Boolean
        Dim sqlQuery As String, result As DataSet = Nothing, subresult As DataSet = Nothing, insPubid As Integer
        sqlQuery = "select id  from pub_cpt_item where pid=? and graphytype =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cpt_id)
        g_db.SqlParameters.Add(graphytype)
        g_db.QueryInterfacePara(sqlQuery, result, "查询公共构件出错")
        If result Is Nothing OrElse result.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        For i As Integer = 0 To result.Tables(0).Rows.Count - 1
            insPubid = result.Tables(0).Rows(i)("id")
            sqlQuery = "select value from pub_cpt_item_param where pid=? order by id"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(insPubid)
            g_db.QueryInterfacePara(sqlQuery, subresult, "")
            If values Is Nothing OrElse values.Length = 0 Then
                If Not subresult Is Nothing AndAlso subresult.Tables(0).Rows.Count = 0 Then
                End If
            Else
                If Not subresult Is Nothing AndAlso subresult.Tables(0).Rows.Count = values.Length Then
                    Dim issameValues As Boolean = True
                    For j As Integer = 0 To subresult.Tables(0).Rows.Count - 1
                        If CInt(subresult.Tables(0).Rows(j)("value")) <> values(j) Then
                            issameValues = False
                            Exit For
                        End If
                    Next
                    If issameValues Then
                        pub_id = insPubid
                        result.Dispose() : result = Nothing : subresult.Dispose() : result = Nothing
                        Return True
                    End If
                End If
            End If
        Next
        result.Dispose() : result = Nothing
        subresult.Dispose() : subresult = Nothing
        Return False
    End Function
    ''' <summary>
    ''' Round column without a label. The section is matched or created by its rounded radius, and
    ''' the column is placed unrotated at the MBR centre.
    ''' </summary>
    Private Sub DrawNonameCirclePole(ByVal lineobj As GraphicsBlock)
        Dim ins_cptid As Integer, PoleObjName As String = ""
        Dim graphytype As Integer
        Getcpt_id(ins_cptid, GjType)
        Dim descript As String = "", InsertPt As PointDouble
        tempPaperid = paperid
        Dim lay_pub_cpt_id As Integer, layinsert_cpt_id As Integer
        Select Case GjType
            Case "框架柱"
                graphytype = 2
            Case "构造柱"
                graphytype = 72
            Case "墙柱"
                graphytype = 80
            Case "墙构造柱"
                graphytype = 93
                tempPaperid = PolePaperid
        End Select
        If IsHaveSamePole(lineobj) Then Exit Sub
        Dim radius As Integer
        radius = Math.Round(GetRadiusByMbr(lineobj.DblMbr))
        ' The stored value here is the rounded radius, e.g. {250} for an MBR radius of 249.6.
        Dim ParamValues() As Integer = {radius}

        InsertPt = GetOriginPtByMbr(lineobj.DblMbr)
        If IsNoNamePoleSameValues(graphytype, ParamValues, ins_cptid, lay_pub_cpt_id) Then
            If Not IsInIns_cpt(lay_pub_cpt_id, tempPaperid, layinsert_cpt_id) Then AddCptClass.AddInsCpt(layinsert_cpt_id, tempPaperid, lay_pub_cpt_id)
        Else
            Dim pubnamePre As String = GetClassPre(ins_cptid)
            PoleObjName = DBOperationClass.GetCopyName(ins_cptid, pubnamePre) : PoleObjName = beforename + PoleObjName
            AddCptClass.AddPubCpt(ins_cptid, lay_pub_cpt_id, PoleObjName, descript, graphytype, ParamValues)
            AddCptClass.AddInsCpt(layinsert_cpt_id, tempPaperid, lay_pub_cpt_id) '墙柱保存图号为建筑平面的，1105收藏

        End If
        If GjType = "墙构造柱" Then
            Call ApendArcWallPole(InsertPt, 0, lineobj, layinsert_cpt_id, -1)
        Else
            Call ApendPole(InsertPt, 0, lineobj, layinsert_cpt_id, -1, False)
        End If
    End Sub
    ''' <summary>
    ''' Custom-section column without a label. It first looks for any stored template of this class
    ''' that fits the outline; on a hit it reuses that pub item and makes sure the paper has one
    ''' insert item for it. Otherwise the outline is saved as a new template with a generated name
    ''' and description 自定义截面. The column is then placed at the reference point returned by
    ''' Add_pub_Graphy.
    ''' </summary>
    Private Sub DrawNonameOtherPole(ByVal graphyobj As GraphicsBlock)
        If graphyobj Is Nothing Then
            Exit Sub
        End If
        Dim InsertPt As PointDouble, angle As Double
        Dim pub_cpt_name As String

        Dim PoleProID As Integer
        Dim cpt_item_name As String = "自定义截面"
        Dim selfdefinename As String = ""
        Dim layinsert_cpt_id As Integer, LayPubcpt_id As Integer
        Dim ParamValues() As Integer = Nothing
        angle = 0
        If Not Getpub_cpt_class_id(GjType, LayPubcpt_id) Then
            Exit Sub
        End If
        tempPaperid = paperid
        If GjType = "墙构造柱" Then
            tempPaperid = PolePaperid
        End If
        If IsHaveSamePole(graphyobj) Then Exit Sub
        ' A hit supplies both the insertion point and the angle from the template match, and the
        ' method exits after drawing.
        If IsNoNameDefinePoleSameValues(graphyobj, LayPubcpt_id, PoleProID, InsertPt, angle) Then
            If Not IsInIns_cpt(PoleProID, tempPaperid, layinsert_cpt_id) Then AddCptClass.AddInsCpt(layinsert_cpt_id, tempPaperid, PoleProID)
            If GjType = "墙构造柱" Then
                Call ApendWallPole(InsertPt, angle, graphyobj, layinsert_cpt_id, -1)
            Else
                Call ApendPole(InsertPt, angle, graphyobj, layinsert_cpt_id, -1, False)
            End If
            Exit Sub
        Else '保存图元
            Dim graphytype1 As Integer
            IsNoNameDefinePoleSameValues(graphyobj, LayPubcpt_id, PoleProID, InsertPt, angle)
            Dim pubnamePre As String = GetClassPre(LayPubcpt_id)
            pub_cpt_name = DBOperationClass.GetCopyName(LayPubcpt_id, pubnamePre)
            pub_cpt_name = beforename + pub_cpt_name
            ' graphytype1 receives the new template id, and InsertPt receives the reference point
            ' chosen by GetZpt.
            Call Add_pub_Graphy(graphyobj, InsertPt, graphytype1, LayPubcpt_id)
            Dim par_id_values As DataSet = Nothing
            Dim sqlQuery As String = "select value from pub_cpt_graphy_param where pid=? order by id"
            g_db.SqlParameters.Clear()

            g_db.SqlParameters.Add(graphytype1)
            If Not g_db.QueryInterfacePara(sqlQuery, par_id_values, "得名称构件id出错！") Then Exit Sub
            If Not par_id_values Is Nothing AndAlso par_id_values.Tables(0).Rows.Count <> 0 Then
                For i As Integer = 0 To par_id_values.Tables(0).Rows.Count - 1
                    If ParamValues Is Nothing Then
                        ReDim ParamValues(0)
                    Else
                        ReDim Preserve ParamValues(ParamValues.Length)
                    End If
                    ParamValues(ParamValues.Length - 1) = par_id_values.Tables(0).Rows(i)("value")
                Next
            End If
            AddCptClass.AddPubCpt(LayPubcpt_id, PoleProID, pub_cpt_name, cpt_item_name, graphytype1, ParamValues)
            AddCptClass.AddInsCpt(layinsert_cpt_id, tempPaperid, PoleProID) '墙柱保存图号为建筑平面的，1105收藏
        End If
        If GjType = "墙构造柱" Then
            Call ApendWallPole(InsertPt, angle, graphyobj, layinsert_cpt_id, -1)
        Else
            Call ApendPole(InsertPt, angle, graphyobj, layinsert_cpt_id, -1, False)
        End If

    End Sub
    ''' <summary>
    ''' Tries the templates of every pub item in the class whose graphic type is 1000 or more, in
    ''' query order. It returns the first one IsSameDefind accepts, with the angle and insertion
    ''' point from that match.
    ''' </summary>
    Private Function IsNoNameDefinePoleSameValues(ByVal obj As GraphicsBlock, ByVal cpt_id As Integer, ByRef pub_id As Integer, ByRef insertpt As PointDouble, ByRef angle As Double) As Boolean
        Dim sqlQuery As String, result As DataSet = Nothing
        sqlQuery = "select id,graphytype from pub_cpt_item where pid=? and graphytype >=1000 "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cpt_id)
        g_db.QueryInterfacePara(sqlQuery, result, "查询公共构件出错")
        If result Is Nothing OrElse result.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        For i As Integer = 0 To result.Tables(0).Rows.Count - 1
            If IsSameDefind(obj, result.Tables(0).Rows(i)(1), angle, insertpt) Then
                pub_id = result.Tables(0).Rows(i)(0)
                result.Dispose() : result = Nothing
                Return True
            End If
        Next
        result.Dispose() : result = Nothing
        Return False
    End Function
End Class
