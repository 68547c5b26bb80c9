' Converts recognised straight and arc girders into component records and drawing entities for one
' paper. ChangleGirder sends straight girders and then arc girders through a loop that looks up
' each girder's class, finds or creates a shared component item with matching width×height
' parameters and an instance on the paper, and then draws it. TempPole, a name-keyed cache of
' instance ids used by both loops, lets later girders with the same name reuse an instance and
' lets zero-size girders borrow the first instance of their name. Init must run first so the layer
' ids used by the drawing calls are resolved. Straight girders are drawn from paired edge lines
' reduced to centrelines; arcs are drawn from their centre, radius and angles.
Imports Cad3DLib
Imports CadLib
Imports Func
Public Class JCLChange
    Inherits DrawJCLClass

    ''' <summary>
    ''' Paper whose instances are looked up and created; it is also passed to GetRealCNO and
    ''' InitLayer in Init.
    ''' </summary>
    Public paperid As Integer
    ''' <summary>
    ''' Maps a girder name to a Collection of instance ids created or reused by this object; it is
    ''' shared by the straight and arc loops and is never cleared here.
    ''' </summary>
    Private TempPole As New Collection
    ''' <summary>
    ''' Gap threshold for Draw: consecutive centrelines whose nearest endpoints are closer than this
    ''' are merged into one segment.
    ''' </summary>
    Public size As Integer
    ''' <summary>
    ''' Pen code used when a component's second parameter is exactly 1, instead of the layer's pen.
    ''' </summary>
    Private Cad_Pencode As Integer = 5

    ''' <summary>
    ''' Resolves the real layer ids that every AddLines, AddArc, AddUnion and font call writes to,
    ''' so it must run before any drawing.
    ''' </summary>
    Public Overrides Sub Init()
        RealJCLCNO = GetRealCNO(paperid, JCLCNO)
        RealJCLCNO1 = GetRealCNO(paperid, JCLCNO1)
        RealJCLFCNO = GetRealCNO(paperid, JCLFCNO)
        RealJCLMSCNO = GetRealCNO(paperid, JCLMSCNO)
        InitLayer("基础梁", paperid)
    End Sub

    ''' <summary>
    ''' Straight girders are processed before arcs, and sized lists before no-size lists, so that
    ''' TempPole already holds instances when zero-size girders look for one to borrow. Processed
    ''' girders are removed from the passed collections, so whatever remains afterwards was not
    ''' drawn.
    ''' </summary>
    Public Sub ChangleGirder(ByVal Linelastcol As Collection, ByVal noSizeLinecol As Collection, ByVal arclastcol As Collection, ByVal NosizeArcCol As Collection, ByVal isChangleNosize As Boolean)
        DrawtoLineGirder(Linelastcol)
        DrawtoArcGirder(arclastcol)
        If isChangleNosize Then
            DrawtoLineGirder(noSizeLinecol)
            DrawtoArcGirder(NosizeArcCol)
        End If
    End Sub

    ''' <summary>
    ''' Decides whether two parallel segments overlap along their direction by projecting pt0 and
    ''' pt1 onto the other line. It is true when both projections fall on the other segment, when
    ''' both of its ends fall between the projections, or when either projection lies strictly
    ''' inside it; touching only at an endpoint does not count.
    ''' </summary>
    Private Function LineProjectionline(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble) As Boolean
        ' Non-parallel segments skip every Return, so the Boolean function yields its default
        ' value, False.
        If ComponentMath.IsParallel(pt0, pt1, linept0, linept1) Then
            Dim ptTop As PointDouble = ComponentMath.NormalLineInterSect(pt0, linept0, linept1)
            Dim ptbottom As PointDouble = ComponentMath.NormalLineInterSect(pt1, linept0, linept1)
            If ComponentMath.IsOnSect(ptTop, linept0, linept1) = True And ComponentMath.IsOnSect(ptbottom, linept0, linept1) = True Then
                Return True
            ElseIf ComponentMath.IsOnSect(linept0, ptTop, ptbottom) = True And ComponentMath.IsOnSect(linept1, ptbottom, ptTop) = True Then
                Return True
            ElseIf ComponentMath.IsOnSect(ptTop, linept0, linept1) = True AndAlso ((Not (ComponentMath.IsSamePoint(ptTop, linept0))) And Not (ComponentMath.IsSamePoint(ptTop, linept1))) Then
                Return True
            ElseIf ComponentMath.IsOnSect(ptbottom, linept0, linept1) = True AndAlso ((Not (ComponentMath.IsSamePoint(ptbottom, linept0))) And (Not (ComponentMath.IsSamePoint(ptbottom, linept1)))) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Gives each straight girder an instance id and draws it, removing it from lastcol once
    ''' handled. Lookup order: cached instances with matching parameters, then a database item with
    ''' the same name and size text, then a newly created item.
    ''' </summary>
    Private Function DrawtoLineGirder(ByVal lastcol As Collection) As Boolean
        Dim cpt_id, graphytype, pub_id, ins_id, i As Integer
        Dim ParamStr As String = ""
        Dim CopyName As String
        Dim dataset1 As DataSet = Nothing
        Dim currentPoleStr As String = ""
        Dim currentPole As Girder
        Dim params(1) As Integer
        Dim poleLbz As Lbz
        i = 1
        ' VB Collection indexes start at 1, and Remove shifts later items down, so i is advanced
        ' only when an item is left in place.
        While i <= lastcol.Count
            currentPole = CType(lastcol.Item(i), Girder)

            poleLbz = currentPole.lbz
            ' The description text is "width×height", for example 300×600, and params holds the
            ' same two numbers in that order, which is the order IsSameGirder and ApendGirder
            ' later read back.
            currentPoleStr = poleLbz.width & "×" & poleLbz.higth
            params(0) = poleLbz.width
            params(1) = poleLbz.higth
            Getcpt_id_graphytype(cpt_id, graphytype, poleLbz.classname)

            ' A girder with no width or height cannot define its own component, so it borrows the
            ' first instance cached under its name; if none exists it stays in lastcol and is
            ' skipped.
            If poleLbz.width = 0 Or poleLbz.higth = 0 Then
                If TempPole.Contains(poleLbz.name) Then
                    Dim col As Collection = TempPole.Item(poleLbz.name)
                    ins_id = CInt(col.Item(1))
                    Draw(currentPole, ins_id)
                    lastcol.Remove(i)
                Else
                    i = i + 1
                End If
                Continue While
            End If

            If TempPole.Contains(poleLbz.name) Then
                Dim tmpCol As Collection = CType(TempPole.Item(poleLbz.name), Collection)
                ' Only cached instances whose stored parameters equal this girder's width and
                ' height are reused, so two girders sharing a name but differing in size get
                ' separate instances.
                For j As Integer = 1 To tmpCol.Count
                    ins_id = CInt(tmpCol.Item(j))
                    If (IsSameGirder(currentPole.lbz.width, currentPole.lbz.higth, ins_id, cpt_id, graphytype)) Then
                        Draw(currentPole, ins_id)
                        lastcol.Remove(i)
                        ' Jumps to the end of the While body; i is not advanced because the
                        ' current item was just removed.
                        GoTo loop0
                    End If
                Next
                ' IsRepeatItem matches on trimmed name and size text; IsCompletelySame then also
                ' requires the same class, graphy type and parameter values, and sets pub_id to
                ' the found item.
                If (IsRepeatItem(poleLbz.name, currentPoleStr)) Then
                    If (IsCompletelySame(cpt_id, poleLbz.name, currentPoleStr, graphytype, params, pub_id)) Then
                        ' Reuses this paper's existing instance of that item when there is one
                        ' (IsInIns_cpt sets ins_id); otherwise a new instance is added.
                        If Not IsInIns_cpt(pub_id, paperid, ins_id) Then
                            AddInsCpt(ins_id, paperid, pub_id)
                        End If
                    Else
                        ' Same name and size text but a different item definition, so a new item
                        ' is created under the copy name that GetCopyName returns for the class.
                        CopyName = DBOperationClass.GetCopyName(cpt_id, poleLbz.name)
                        AddPubCpt(cpt_id, pub_id, CopyName, currentPoleStr, graphytype, params)
                        AddInsCpt(ins_id, paperid, pub_id)
                    End If
                Else
                    CopyName = poleLbz.name
                    AddPubCpt(cpt_id, pub_id, CopyName, currentPoleStr, graphytype, params)
                    AddInsCpt(ins_id, paperid, pub_id)
                End If
                ' The name is known to be in TempPole on this branch, so the new or reused id is
                ' appended to its existing list.
                CType(TempPole.Item(poleLbz.name), Collection).Add(ins_id)
                Draw(currentPole, ins_id)
                lastcol.Remove(i)

            Else
                If (IsRepeatItem(poleLbz.name, currentPoleStr)) Then
                    If (IsCompletelySame(cpt_id, poleLbz.name, currentPoleStr, graphytype, params, pub_id)) Then
                        If Not IsInIns_cpt(pub_id, paperid, ins_id) Then
                            AddInsCpt(ins_id, paperid, pub_id)
                        End If
                    Else
                        CopyName = DBOperationClass.GetCopyName(cpt_id, poleLbz.name)
                        AddPubCpt(cpt_id, pub_id, CopyName, currentPoleStr, graphytype, params)
                        AddInsCpt(ins_id, paperid, pub_id)
                    End If
                Else
                    AddPubCpt(cpt_id, pub_id, poleLbz.name, currentPoleStr, graphytype, params)
                    AddInsCpt(ins_id, paperid, pub_id)
                End If
                ' Creates the TempPole entry keyed by name on first use, holding a one-element
                ' Collection of instance ids.
                If TempPole.Contains(poleLbz.name) Then

                    CType(TempPole.Item(poleLbz.name), Collection).Add(ins_id)
                Else
                    Dim ins_id_tempPole As New Collection()
                    ins_id_tempPole.Add(ins_id)
                    TempPole.Add(ins_id_tempPole, poleLbz.name)
                End If
                Draw(currentPole, ins_id)
                lastcol.Remove(i)
            End If
loop0:
        End While

    End Function

    ''' <summary>
    ''' Reads the parameter values of the item behind instance ins_id, restricted to class cpt_id
    ''' and graphy type graphytype, in parameter id order. It is true only for exactly two rows
    ''' equal to width then height; for example stored 300, 600 matches a 300×600 girder but not a
    ''' 600×300 one.
    ''' </summary>
    Private Function IsSameGirder(ByVal width As Integer, ByVal higth As Integer, ByVal ins_id As Integer, ByVal cpt_id As Integer, ByVal graphytype As Integer) As Boolean
        Dim paramstr As String
        Dim ds As DataSet = Nothing
        paramstr = "select value from ins_cpt_item a,pub_cpt_item_param b ,pub_cpt_item c where a.pub_id= b.pid and a.id=? and a.pub_id=c.id and c.pid=? and c.graphytype=?  order by b.id"
        ' Parameters are positional and must be added in the order of the ? marks in the query.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ins_id)
        g_db.SqlParameters.Add(cpt_id)
        g_db.SqlParameters.Add(graphytype)
        If g_db.QueryInterfacePara(paramstr, ds, "查询公共构件名称出错！") = False Then Return False
        If ds Is Nothing Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        If ds.Tables(0).Rows.Count <> 2 Then Return False
        If CInt(ds.Tables(0).Rows(0).Item(0)) = width And CInt(ds.Tables(0).Rows(1).Item(0)) = higth Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Pairs each edge line in llist0 with the first overlapping line in llist1 and turns each pair
    ''' into one centreline, then merges centrelines whose gap is below size and draws each
    ''' resulting segment. Paired lines are removed from the beam's lists, so unpaired lines remain
    ''' in them afterwards.
    ''' </summary>
    Private Sub Draw(ByVal beam As Girder, ByVal ins_id As Integer)
        Dim lastline As Boolean
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim line As GirderLineShape
        Dim line1 As GirderLineShape
        Dim len As Double
        Dim col As Collection = New Collection
        ' Both edge lists are sorted before pairing, so for each llist0 line the first overlapping
        ' llist1 line in sorted order is the one chosen.
        OrderClass.GirderLineSort(beam.llist0)
        OrderClass.GirderLineSort(beam.llist1)
        While i < beam.llist0.Count
            line = CType(beam.llist0.Item(i), GirderLineShape)
            lastline = False
            j = 0
            While j < beam.llist1.Count
                line1 = CType(beam.llist1.Item(j), GirderLineShape)
                ' j keeps the index of the matched line after Exit While, which RemoveAt below
                ' relies on.
                If (LineProjectionline(line.Pt1, line.pt2, line1.Pt1, line1.pt2)) Then
                    lastline = True
                    Exit While
                End If
                j = j + 1
            End While
            If (lastline) Then
                Dim afterline As New GirderLineShape
                Dim afterlineLen As Double
                Dim ptarr(3) As PointDouble
                ptarr(0) = line.Pt1
                ptarr(1) = line.pt2
                ptarr(2) = line1.Pt1
                ptarr(3) = line1.pt2
                ' The perpendicular distance from line1's first point to line is the gap between
                ' the two edges; half of it is passed to MoveByCross for each edge, with a point
                ' of the opposite edge as reference.
                afterlineLen = ComponentMath.GetPtToLine(ptarr(0), ptarr(1), ptarr(2))
                ComponentMath.MoveByCross(ptarr(0), ptarr(1), afterlineLen / 2, ptarr(2))
                ComponentMath.MoveByCross(ptarr(2), ptarr(3), afterlineLen / 2, ptarr(0))
                ' After ordering, the first and last of the four points are the extreme ends, so
                ' the centreline spans the full length covered by both edges.
                OrderClass.PtOrder(ptarr)
                afterline.Pt1 = ptarr(0)
                afterline.pt2 = ptarr(3)
                col.Add(afterline)

                ' Both matched lines are removed; i stays the same because the next llist0 line
                ' has shifted into position i.
                beam.llist0.RemoveAt(i)
                beam.llist1.RemoveAt(j)
            Else
                i = i + 1
            End If
        End While

        If col Is Nothing Then Exit Sub
        If col.Count = 0 Then Exit Sub
        ' col is 1-based; line holds the segment being grown, starting from the first centreline.
        line = CType(col.Item(1), GirderLineShape)
        ' With a single centreline the four processing steps run once; the order LengthShortLine1,
        ' LengthShortLine2, YCLParallel, DrawGirderIsTrue is the same wherever a segment is
        ' emitted.
        If col.Count = 1 Then
            LengthShortLine1(line.Pt1, line.pt2)
            LengthShortLine2(line.Pt1, line.pt2, ins_id)
            YCLParallel(line.Pt1, line.pt2, ins_id)
            DrawGirderIsTrue(line.Pt1, line.pt2, ins_id, beam.bn)

            Exit Sub
        End If
        i = 2

        While i <= col.Count

            line1 = CType(col.Item(i), GirderLineShape)
            ' The gap is the shortest of the four endpoint-to-endpoint distances. For example,
            ' with size 50, a segment ending at (1000,0) and the next starting at (1030,0) are 30
            ' apart and are merged into one spanning both.
            len = GetTwoLineLength(line, line1)

            If len < size Then
                Dim apptline(3) As PointDouble
                apptline(0) = line.Pt1
                apptline(1) = line.pt2
                apptline(2) = line1.Pt1
                apptline(3) = line1.pt2
                OrderClass.PtOrder(apptline)
                ' Merging changes line in place to the extreme points of both segments, so further
                ' short gaps keep extending the same segment.
                line.Pt1 = apptline(0)
                line.pt2 = apptline(3)
            Else
                LengthShortLine1(line.Pt1, line.pt2)
                LengthShortLine2(line.Pt1, line.pt2, ins_id)

                YCLParallel(line.Pt1, line.pt2, ins_id)

                DrawGirderIsTrue(line.Pt1, line.pt2, ins_id, beam.bn)

                ' The finished segment has been drawn; the next centreline becomes the segment
                ' being grown.
                line = line1
            End If

            ' The final segment, merged or not, is emitted only here, because the Else branch
            ' above emits only the segment before the current one.
            If i = col.Count Then
                LengthShortLine1(line.Pt1, line.pt2)
                LengthShortLine2(line.Pt1, line.pt2, ins_id)
                YCLParallel(line.Pt1, line.pt2, ins_id)
                DrawGirderIsTrue(line.Pt1, line.pt2, ins_id, beam.bn)
            End If
            i = i + 1
        End While
        col = Nothing
    End Sub

    ''' <summary>
    ''' type is an instance id; the girder width comes from its item and is split in half on each
    ''' side of the centreline to get the two outline point lists.
    ''' </summary>
    Public Sub DrawGirderIsTrue(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer, ByVal bn As Boolean)
        Dim ps1() As PointDouble = Nothing
        Dim ps2() As PointDouble = Nothing
        Dim width As Integer = GetGirderWidth(DBOperationClass.GetPubId(type))
        GraphySizeClass.GetGirderPs(pt1, pt2, width / 2, ps1, ps2)
        ApendGirder(ps1, ps2, type, bn)

    End Sub

    ''' <summary>
    ''' Writes a straight girder's two outlines plus two text labels to four layers; pen and text
    ''' placement depend on the item's parameters and on bn.
    ''' </summary>
    Private Sub ApendGirder(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer, ByVal bn As Boolean)
        Dim parValue As Integer
        Dim pencode As Integer
        Dim parArr() As Integer
        Dim ParamStr As String = ""

        ' ParamStr is passed in two argument positions; its return value becomes the record
        ' status.
        parValue = ApendJCLParam(1, ParamStr, ParamStr, "")
        Dim GRec As New GraphyRec
        GRec.status = parValue
        GRec.fid = ProjFid.NextVal
        GRec.type = type
        GRec.caption = DBOperationClass.GetNameByType(type)
        parArr = Nothing
        ' parArr holds the item's parameter values in stored order, so parArr(1) is the second
        ' value, the height when the item was created by this class.
        GetMapInfoById(DBOperationClass.GetPubId(type), parArr)
        pencode = DBOperationClass.GetLayPenCode(type)

        ' Pen choice: bn with a second parameter above 1 uses the layer pen; a second parameter of
        ' exactly 1 uses Cad_Pencode; any other case, including bn False with a larger value, uses
        ' the layer pen plus 1.
        If bn And parArr(1) > 1 Then
            AddLines(RealJCLCNO, GRec, CadObj, ps1, pencode, 0)
            AddLines(RealJCLCNO1, GRec, CadObj, ps2, pencode, pencode)
            AddLineFont(RealJCLFCNO, GRec, CadObj, ps1(0), ps1(1), GetGirderWidth(DBOperationClass.GetPubId(type)), pencode)
            ' The width label is written with the item's name as caption; the caption is then
            ' switched to the description before the second label, whose offset is the girder
            ' width minus FontSize.
            GRec.caption = DBOperationClass.GetdescriptByType(type)
            AddLineFont(RealJCLMSCNO, GRec, CadObj, ps1(0), ps1(1), GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type)) - FontSize, pencode)
        ElseIf parArr(1) = 1 Then
            AddLines(RealJCLCNO, GRec, CadObj, ps1, Cad_Pencode, 0)
            AddLines(RealJCLCNO1, GRec, CadObj, ps2, Cad_Pencode, Cad_Pencode)
            AddLineFont(RealJCLFCNO, GRec, CadObj, ps1(0), ps1(1), GetGirderWidth(DBOperationClass.GetPubId(type)), Cad_Pencode)
            GRec.caption = DBOperationClass.GetdescriptByType(type)
            AddLineFont(RealJCLMSCNO, GRec, CadObj, ps1(0), ps1(1), GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type)) - FontSize, Cad_Pencode)
        Else
            AddLines(RealJCLCNO, GRec, CadObj, ps1, pencode + 1, 0)
            AddLines(RealJCLCNO1, GRec, CadObj, ps2, pencode + 1, pencode + 1)
            AddLineFont(RealJCLFCNO, GRec, CadObj, ps1(0), ps1(1), GetGirderWidth(DBOperationClass.GetPubId(type)), pencode + 1)
            GRec.caption = DBOperationClass.GetdescriptByType(type)
            AddLineFont(RealJCLMSCNO, GRec, CadObj, ps1(0), ps1(1), GraphySizeClass.GetGirderWidth(DBOperationClass.GetPubId(type)) - FontSize, pencode + 1)
        End If
    End Sub


    ''' <summary>
    ''' Same lookup-and-create flow as DrawtoLineGirder, for arc girders drawn by DrawARC, and it
    ''' shares TempPole with it so arcs can reuse instances cached by straight girders of the same
    ''' name. Here the repeat test and the item and instance inserts go through AddCptClass, and the
    ''' repeat test also receives cpt_id.
    ''' </summary>
    Private Sub DrawtoArcGirder(ByVal arclastcol As Collection)
        Dim cpt_id, graphytype As Integer
        Dim pub_id, ins_id, i As Integer
        Dim ParamStr As String = ""
        Dim CopyName As String
        Dim dataset1 As DataSet = Nothing
        Dim currentPoleStr As String = ""
        Dim currentPole As ArcGirder
        Dim params(1) As Integer
        Dim poleLbz As Lbz
        i = 1
        ' Items are removed as they are handled, so i only advances past zero-size arcs that found
        ' no cached instance.
        While i <= arclastcol.Count
            currentPole = CType(arclastcol.Item(i), ArcGirder)

            poleLbz = currentPole.lbz
            currentPoleStr = poleLbz.width & "×" & poleLbz.higth
            params(0) = poleLbz.width
            params(1) = poleLbz.higth
            Getcpt_id_graphytype(cpt_id, graphytype, poleLbz.classname)

            If poleLbz.width = 0 Or poleLbz.higth = 0 Then
                If TempPole.Contains(poleLbz.name) Then
                    Dim col As Collection = TempPole.Item(poleLbz.name)
                    ins_id = CInt(col.Item(1))
                    DrawARC(currentPole, ins_id)
                    arclastcol.Remove(i)
                Else
                    i = i + 1
                End If
                Continue While
            End If

            If TempPole.Contains(poleLbz.name) Then
                Dim tmpCol As Collection = CType(TempPole.Item(poleLbz.name), Collection)
                For j As Integer = 1 To tmpCol.Count
                    ins_id = CInt(tmpCol.Item(j))
                    If (IsSameGirder(currentPole.lbz.width, currentPole.lbz.higth, ins_id, cpt_id, graphytype)) Then
                        DrawARC(currentPole, ins_id)
                        arclastcol.Remove(i)
                        ' Jumps to the end of the loop body without advancing i, because the
                        ' current arc was removed.
                        GoTo loop1
                    End If
                Next
                If (AddCptClass.IsRepeatItem(cpt_id, poleLbz.name, currentPoleStr)) Then
                    If (AddCptClass.IsCompletelySame(cpt_id, poleLbz.name, currentPoleStr, graphytype, params, pub_id)) Then
                        If Not IsInIns_cpt(pub_id, paperid, ins_id) Then
                            AddCptClass.AddInsCpt(ins_id, paperid, pub_id)
                        End If
                    Else
                        CopyName = DBOperationClass.GetCopyName(cpt_id, poleLbz.name)
                        AddCptClass.AddPubCpt(cpt_id, pub_id, CopyName, currentPoleStr, graphytype, params)
                        AddCptClass.AddInsCpt(ins_id, paperid, pub_id)
                    End If
                Else
                    CopyName = poleLbz.name
                    AddCptClass.AddPubCpt(cpt_id, pub_id, CopyName, currentPoleStr, graphytype, params)
                    AddCptClass.AddInsCpt(ins_id, paperid, pub_id)
                End If
                CType(TempPole.Item(poleLbz.name), Collection).Add(ins_id)
                DrawARC(currentPole, ins_id)
                arclastcol.Remove(i)

            Else
                If (AddCptClass.IsRepeatItem(cpt_id, poleLbz.name, currentPoleStr)) Then
                    If (AddCptClass.IsCompletelySame(cpt_id, poleLbz.name, currentPoleStr, graphytype, params, pub_id)) Then
                        If Not IsInIns_cpt(pub_id, paperid, ins_id) Then
                            AddCptClass.AddInsCpt(ins_id, paperid, pub_id)
                        End If
                    Else
                        CopyName = DBOperationClass.GetCopyName(cpt_id, poleLbz.name)
                        AddCptClass.AddPubCpt(cpt_id, pub_id, CopyName, currentPoleStr, graphytype, params)
                        AddCptClass.AddInsCpt(ins_id, paperid, pub_id)
                    End If
                Else
                    AddCptClass.AddPubCpt(cpt_id, pub_id, poleLbz.name, currentPoleStr, graphytype, params)
                    AddCptClass.AddInsCpt(ins_id, paperid, pub_id)
                End If
                If TempPole.Contains(poleLbz.name) Then
                    CType(TempPole.Item(poleLbz.name), Collection).Add(ins_id)
                Else
                    Dim ins_id_TempPole As New Collection()
                    ins_id_TempPole.Add(ins_id)
                    TempPole.Add(ins_id_TempPole, poleLbz.name)
                End If

                DrawARC(currentPole, ins_id)
                arclastcol.Remove(i)
            End If
loop1:
        End While

    End Sub

    ''' <summary>
    ''' Draws one arc girder on the four layers: the centre arc, a closed outline built from inner
    ''' and outer arcs joined by two end lines, and two text labels. Pen choice follows the same
    ''' rule as ApendGirder, using arcBeam.bn and the item's second parameter.
    ''' </summary>
    Private Sub DrawARC(ByVal arcBeam As ArcGirder, ByVal ins_id As Integer)
        Dim pencode, parValue, width As Integer
        Dim arcBlocks() As ArcBlock
        Dim Partvalue As Integer
        Dim linblock() As PolyLineBlock
        Dim arrgir() As Integer
        Dim grec As GraphyRec
        Dim leftpt() As PointDouble
        Dim rightpt() As PointDouble
        Dim ParamStr As String = ""
        arrgir = Nothing
        GetMapInfoById(DBOperationClass.GetPubId(ins_id), arrgir)
        ' Half of the first parameter; assigning the Double quotient to an Integer rounds half to
        ' even, so 300 gives 150 and 301 gives 150.
        width = arrgir(0) / 2
        Partvalue = 1
        parValue = ApendJCLParam(Partvalue, ParamStr, ParamStr, "")
        grec = New GraphyRec
        grec.fid = ProjFid.NextVal
        grec.type = ins_id
        grec.status = parValue
        grec.caption = DBOperationClass.GetNameByType(ins_id)
        pencode = DBOperationClass.GetLayPenCode(ins_id)

        ReDim linblock(1)
        leftpt = Nothing
        rightpt = Nothing

        ' The endpoints of the inner and outer arcs at radius minus and plus the half width give
        ' the corners of the outline.
        ComponentMath.GetArcTowPs(arcBeam.originpt, arcBeam.radius - width, arcBeam.startang, arcBeam.endAng, leftpt)
        ComponentMath.GetArcTowPs(arcBeam.originpt, arcBeam.radius + width, arcBeam.startang, arcBeam.endAng, rightpt)
        ' Each end line joins the inner and outer arc at the same end, closing the outline
        ' together with the two arcs.
        linblock(0) = LineObj(leftpt(0), rightpt(0))
        linblock(1) = LineObj(leftpt(1), rightpt(1))
        ReDim arcBlocks(1)
        arcBlocks(0) = ArcObj(arcBeam.originpt, arcBeam.radius - width, arcBeam.startang, arcBeam.endAng)
        arcBlocks(1) = ArcObj(arcBeam.originpt, arcBeam.radius + width, arcBeam.startang, arcBeam.endAng)

        If arcBeam.bn And arrgir(1) > 1 Then
            AddArc(RealJCLCNO, grec, CadObj, arcBeam.originpt, arcBeam.radius, arcBeam.startang, arcBeam.endAng, pencode)
            AddUnion(RealJCLCNO1, grec, CadObj, linblock, arcBlocks, pencode, pencode)
            AddArcFont(RealJCLFCNO, grec, CadObj, arcBeam.originpt, arcBeam.radius, arcBeam.startang, arcBeam.endAng, width, pencode)
            grec.caption = DBOperationClass.GetdescriptByType(ins_id)
            ' The description label sits at the half width plus FontSize from the centre arc,
            ' outside the width label placed at the half width.
            AddArcFont(RealJCLMSCNO, grec, CadObj, arcBeam.originpt, arcBeam.radius, arcBeam.startang, arcBeam.endAng, width + FontSize, pencode)
        ElseIf arrgir(1) = 1 Then
            AddArc(RealJCLCNO, grec, CadObj, arcBeam.originpt, arcBeam.radius, arcBeam.startang, arcBeam.endAng, Cad_Pencode)
            AddUnion(RealJCLCNO1, grec, CadObj, linblock, arcBlocks, Cad_Pencode, Cad_Pencode)
            AddArcFont(RealJCLFCNO, grec, CadObj, arcBeam.originpt, arcBeam.radius, arcBeam.startang, arcBeam.endAng, width, Cad_Pencode)
            grec.caption = DBOperationClass.GetdescriptByType(ins_id)
            AddArcFont(RealJCLMSCNO, grec, CadObj, arcBeam.originpt, arcBeam.radius, arcBeam.startang, arcBeam.endAng, width + FontSize, Cad_Pencode)
        Else
            AddArc(RealJCLCNO, grec, CadObj, arcBeam.originpt, arcBeam.radius, arcBeam.startang, arcBeam.endAng, pencode + 1)
            AddUnion(RealJCLCNO1, grec, CadObj, linblock, arcBlocks, pencode + 1, pencode + 1)
            AddArcFont(RealJCLFCNO, grec, CadObj, arcBeam.originpt, arcBeam.radius, arcBeam.startang, arcBeam.endAng, width, pencode + 1)
            grec.caption = DBOperationClass.GetdescriptByType(ins_id)
            AddArcFont(RealJCLMSCNO, grec, CadObj, arcBeam.originpt, arcBeam.radius, arcBeam.startang, arcBeam.endAng, width + FontSize, pencode + 1)

        End If

    End Sub
#Region "    "
    ''' <summary>
    ''' Finds an instance on the given paper that points at item pid; on success id receives the
    ''' first match. On no match or a failed query, id keeps its previous value.
    ''' </summary>
    Private Function IsInIns_cpt(ByVal pid As Integer, ByVal paperid As Integer, ByRef id As Integer) As Boolean
        Dim ParamStr As String
        Dim ds As DataSet
        ParamStr = "select id from ins_cpt_item where pid=? and pub_id =?"
        ds = Nothing
        g_db.SqlParameters.Clear()
        ' ins_cpt_item.pid holds the paper, so paperid is added first to match the first ? in the
        ' query.
        g_db.SqlParameters.Add(paperid)
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara(ParamStr, ds, "查询公共构件名称出错！") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        id = ds.Tables(0).Rows(0).Item(0)
        ds.Dispose()
        ds = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Returns the shortest of the four distances between the two lines' endpoints, regardless of
    ''' how each line is oriented.
    ''' </summary>
    Private Function GetTwoLineLength(ByVal line0 As GirderLineShape, ByVal line1 As GirderLineShape) As Double
        Dim len As Double
        Dim tmpLen As Double = 0
        tmpLen = ComponentMath.CalcDistance(line0.Pt1, line1.Pt1)
        len = ComponentMath.CalcDistance(line0.Pt1, line1.pt2)
        If len < tmpLen Then
            tmpLen = len
        End If
        len = ComponentMath.CalcDistance(line0.pt2, line1.Pt1)
        If len < tmpLen Then
            tmpLen = len
        End If
        len = ComponentMath.CalcDistance(line0.pt2, line1.pt2)
        If len < tmpLen Then
            tmpLen = len
        End If
        Return tmpLen
    End Function

    ''' <summary>
    ''' Looks up the class id by type name and the id of a graphy row under that class, taking the
    ''' first row. On failure the ByRef outputs keep whatever they held before, so in the girder
    ''' loops they carry over from the previous girder.
    ''' </summary>
    Private Function Getcpt_id_graphytype(ByRef cpt_id As Integer, ByRef graphytype As Integer, ByVal name As String) As Boolean
        Dim ParamStr As String
        Dim ds As DataSet = Nothing
        ParamStr = "select a.id,b.id  from pub_cpt_class a ,pub_cpt_graphy b where a.typename=? and a.id=b.pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        If g_db.QueryInterfacePara(ParamStr, ds, "查询构件类型出错") = False Then Return False
        If ds Is Nothing Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        cpt_id = ds.Tables(0).Rows(0).Item(0)
        graphytype = ds.Tables(0).Rows(0).Item(1)
        ds.Dispose()
        ds = Nothing
        Return True
    End Function
    ''' <summary>
    ''' True when any item under any class has this trimmed name and description; the class is not
    ''' restricted here.
    ''' </summary>
    Private Function IsRepeatItem(ByVal name As String, ByVal descript As String) As Boolean
        Dim ParamStr As String
        Dim ds As DataSet = Nothing
        ParamStr = "select * from pub_cpt_item a, pub_cpt_class b where a.name=? and a.descript=? and a.pid=b.id "
        Dim g_name As String = Trim(name)
        Dim g_descript As String = Trim(descript)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(g_name)
        g_db.SqlParameters.Add(g_descript)
        If g_db.QueryInterfacePara(ParamStr, ds, "查询公共构件名称出错！") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return True
    End Function
    ''' <summary>
    ''' Creates a component item under class cpt_id with the next table id and the next order id
    ''' within the class, then stores values as parameters numbered from 1 in array order. The
    ''' property insert runs only when values is non-empty, because of the early exits.
    ''' </summary>
    Private Sub AddPubCpt(ByVal cpt_id As Integer, ByRef pub_id As Integer, ByVal name As String, ByVal descript As String, ByVal graphytype As Integer, ByVal values() As Integer)
        Dim i, orderId As Integer
        pub_id = DBOperationClass.GetTableNextID("pub_cpt_item")
        orderId = DBOperationClass.GetNextPub_cpt_itemOrderid(cpt_id)
        DBOperationClass.Insertpub_cpt_item(cpt_id, pub_id, name, descript, graphytype, orderId)
        If values Is Nothing Then
            Exit Sub
        End If
        If values.Length = 0 Then Exit Sub
        i = 1
        For j As Integer = 0 To values.Length - 1
            DBOperationClass.Insertpub_cpt_item_param(pub_id, i, CStr(values(j)))
            i = i + 1
        Next
        AddCptClass.InsertPub_cpt_item_property(pub_id)
    End Sub

    ''' <summary>
    ''' Creates a new instance of item pub_id on the paper, with the next instance id and the next
    ''' order id within the paper, and returns its id through ins_id.
    ''' </summary>
    Private Sub AddInsCpt(ByRef ins_id As Integer, ByVal paperid As Integer, ByVal pub_id As Integer)
        Dim orderId As Integer
        ins_id = DBOperationClass.GetNextins_cpt_item()
        orderId = DBOperationClass.GetNextOrderid(paperid, "ins_cpt_item")
        DBOperationClass.InsertIns_cpt_item(ins_id, paperid, pub_id, orderId)
        AddCptClass.InsertIns_cpt_item_property(ins_id)
    End Sub

    ''' <summary>
    ''' id is set to the first item matching class, name, description and graphy type before the
    ''' parameters are compared, so it is already changed even when False is returned for a
    ''' parameter mismatch. Parameters are compared by position in id order; stored 300, 600 against
    ''' values {300, 600} is True, and a single stored row is False.
    ''' </summary>
    Private Function IsCompletelySame(ByVal pid As Integer, ByVal name As String, ByVal descript As String, ByVal Graphyid As Integer, ByVal values() As Integer, ByRef id As Integer) As Boolean
        Dim ParamStr As String
        Dim ds As DataSet = Nothing
        ParamStr = "select id from pub_cpt_item where pid=? and name=? and descript=? and graphytype=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(descript)
        g_db.SqlParameters.Add(Graphyid)
        If Not g_db.QueryInterfacePara(ParamStr, ds, "") Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        id = CInt(ds.Tables(0).Rows(0).Item("id"))
        ParamStr = "select value from pub_cpt_item_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        ' ds is reused for the parameter query; its result is not checked before the comparisons
        ' below.
        g_db.QueryInterfacePara(ParamStr, ds, "")

        If values Is Nothing OrElse values.Length = 0 Then
            If ds Is Nothing Then Return True
            If ds.Tables(0).Rows.Count = 0 Then Return True
        Else
            If ds Is Nothing Then Return False
            If ds.Tables(0).Rows.Count <> values.Length Then Return False
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If (CInt(ds.Tables(0).Rows(i).Item("value")) <> values(i)) Then Return False
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the item's parameter values in id order, or Nothing when the query fails or finds no
    ''' rows. The ByRef size parameter hides the class field of the same name, so the field is not
    ''' touched.
    ''' </summary>
    Public Sub GetMapInfoById(ByVal pubId As Integer, ByRef size() As Integer)
        size = Nothing
        Dim paramStr As String = Nothing
        Dim ds As DataSet = Nothing
        paramStr = "Select value from pub_cpt_item_param where pid =? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        If g_db.QueryInterfacePara(paramStr, ds, "查询公共图形参数表不成功！") = False Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ReDim size(ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            size(i) = CInt(ds.Tables(0).Rows(i).Item("value"))
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
#End Region
End Class
