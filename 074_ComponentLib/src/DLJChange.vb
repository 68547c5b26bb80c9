' Converts pile outlines into independent pile-cap components. ChanglePole walks the named
' outlines, and the unnamed ones when asked, and sorts each into a rectangle or some other shape.
' For each outline it either reuses a public component whose stored geometry matches or creates a
' new public component, graphy definition and instance row for the current paper, then places it
' through ApendDJCT. Rectangles are stored as width, length and hd. Other shapes are stored as
' signed references to value tables of offsets from an insert point, which IsSameDefin and
' IsSameGraphy rebuild and compare under rotation and translation. Each query here clears the
' shared g_db parameter list and refills it in placeholder order, and TempPole carries
' name-to-instance lists between calls on one object.
Imports CadLib
Imports Func

''' <summary>
''' An instance keeps TempPole between calls, so outlines converted later through the same instance
''' can reuse instances it placed earlier; paperid must be set before Init runs.
''' </summary>
Public Class DLJChange
    Inherits DJCTClass

    ''' <summary>
    ''' Paper id used to resolve layer numbers in Init and passed as the paper of every ins_cpt_item
    ''' row this class looks up through IsInIns_cpt or adds through AddInsCpt.
    ''' </summary>
    Public paperid As Integer
    ''' <summary>
    ''' Maps a component name string to a Collection of instance ids placed for that name during
    ''' this object's lifetime; drawJuXPole and DrawOtherPole read it first to reuse a placement and
    ''' append to it after creating one, while the unnamed paths never touch it.
    ''' </summary>
    Dim TempPole As New Collection ''临时保存已经介绍的桩


    ''' <summary>
    ''' Stored as the third parameter of every rectangular item created here, after width and
    ''' length; Add_pub_Graphy also appends it as the last value of each custom graphy definition.
    ''' </summary>
    Public hd As Integer = 1 ''默认的加腋厚度

    ''' <summary>
    ''' Prepended to the names generated for unnamed components in drawNoNameJuXPole and
    ''' DrawNonameOtherPole; with the empty default the generated name is used unchanged.
    ''' </summary>
    Public beforename As String = ""  '名称前缀


    ''' <summary>
    ''' Must run before ChanglePole: it resolves RealCTCNO, which IsHaveSamePole searches for
    ''' overlapping caps, and calls InitLayer for the '独立承台' and '临时图层' layers of this paper.
    ''' </summary>
    Public Overrides Sub Init()
        Me.RealCTCNO = GetRealCNO(paperid, CTCNO)
        Me.RealCTFCNO = GetRealCNO(paperid, CTFCNO)
        InitLayer("独立承台", paperid)
        InitLayer("临时图层", paperid)
    End Sub


    ''' <summary>
    ''' 转成独立承台方法
    ''' </summary>
    ''' <param name="polescol">基础图层中的多边形坐标信息</param>
    ''' <param name="noNamePolecol">提取无名称构件的集合</param>
    Public Sub ChanglePole(ByVal polescol As Collection, ByVal noNamePolecol As Collection, ByVal isNeed As Boolean)
        ' Named outlines are converted before unnamed ones; when isNeed is False, noNamePolecol is
        ' not read at all.
        Drawpole(polescol)
        If isNeed Then
            DrawNoNamePole(noNamePolecol)
        End If
    End Sub

    ''' <summary>
    ''' 转换有名称的构件
    ''' </summary>
    ''' <param name="polescol">有名称的构件集合</param>
    Private Sub Drawpole(ByVal polescol As Collection)
        ' Each item is sorted by the type of its zlineObj: polylines and unions made only of
        ' polylines can become rectangles, ellipses and mixed unions always take the generic path,
        ' and any other graphic type is ignored.
        Dim poleItem As pole
        Dim lineobj As GraphicsBlock
        Dim ps() As PointDouble = Nothing

        If polescol.Count = 0 Then Exit Sub
        ' Collection indices are 1-based, so the loop runs from 1 to Count.
        For j As Integer = 1 To polescol.Count
            poleItem = polescol(j)
            lineobj = poleItem.zlineObj
            If TypeOf lineobj Is PolyLineBlock Then
                ps = CType(lineobj, PolyLineBlock).ps
                ' Open outlines, whose first and last points differ, are skipped; only closed
                ' polylines become caps.
                If ComponentMath.IsSamePoint(ps(0), ps(ps.Length - 1)) = False Then
                    Continue For
                End If

                ' A closed outline with fewer than four stored points, e.g. a three-point
                ' back-and-forth, is dropped here without any call.
                If ps.Length >= 4 AndAlso _
                    ComponentMath.IsSamePoint(ps(0), ps(ps.Length - 1)) Then
                    Select Case ps.Length
                        Case 5 '' 说明是矩形
                            If ComponentMath.IsParallel(ps(0), ps(1), ps(2), ps(3)) And _
                         ComponentMath.IsParallel(ps(0), ps(3), ps(1), ps(2)) And ComponentMath.IsLineChLine(ps(0), ps(1), ps(1), ps(2)) Then
                                ' A five-point outline that fails the IsParallel and
                                ' IsLineChLine checks goes to DrawOtherPole, as other point
                                ' counts do.
                                drawJuXPole(polescol(j), ps)
                            Else
                                DrawOtherPole(polescol(j))
                            End If


                        ' Any other point count, e.g. a closed hexagon stored as seven points, is
                        ' handed to the generic path.
                        Case Else
                            DrawOtherPole(polescol(j))
                    End Select
                End If
            ElseIf TypeOf lineobj Is EllipseBlock Then
                ' An ellipse is never a rectangle candidate, so it goes straight to the generic
                ' path, where Add_pub_Graphy stores it as a single radius.
                DrawOtherPole(polescol(j))
            ElseIf TypeOf lineobj Is UnionBlock Then
                ''''''判断是否有非直线组成的
                Dim ok As Boolean = False
                ' Any member that is not a PolyLineBlock, such as an arc, sends the whole union to
                ' the generic path, because the point ordering and rectangle test below work on
                ' straight members.
                For i As Integer = 1 To CType(lineobj, UnionBlock).data.Count
                    If Not TypeOf CType(lineobj, UnionBlock).data(i) Is PolyLineBlock Then
                        ok = True
                        Exit For
                    End If
                Next
                If ok = True Then
                    DrawOtherPole(polescol(j))
                    Continue For
                End If


                ' GetUnionOrderPS chains the member segments into one ordered point list in ps;
                ' when ps comes back as Nothing the union is skipped.
                ComponentMath.GetUnionOrderPS(CType(lineobj, UnionBlock), ps)  ''获得有序的点

                If ps Is Nothing Then Continue For
                ' Same rectangle test as for a plain polyline, applied to the ordered points: five
                ' points, both pairs of opposite sides parallel, and IsLineChLine true for the
                ' first two edges.
                If ps.Length = 5 And ComponentMath.IsParallel(ps(0), ps(1), ps(2), ps(3)) And _
                  ComponentMath.IsParallel(ps(0), ps(3), ps(1), ps(2)) And ComponentMath.IsLineChLine(ps(0), ps(1), ps(1), ps(2)) Then
                    drawJuXPole(polescol(j), ps)
                Else
                    DrawOtherPole(polescol(j))
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' 画矩形桩的桩
    ''' </summary>
    Private Sub drawJuXPole(ByVal dl As pole, ByVal ps() As PointDouble)
        ' Places one rectangular cap. It resolves the class and its '矩形' graphy and skips outlines
        ' that overlap an existing cap. It then reuses a placement already made for the same name
        ' in this run, or reuses a matching public component, or creates a public component and an
        ' instance row, and finally places the cap at the rectangle's centre.
        Dim angle As Double
        Dim ins_id As Integer
        Dim descript As String = ""
        Dim pullname As String
        Dim graphyid As Integer
        Dim InsertPt As PointDouble
        Dim Pole_ins_id As Integer
        Dim CptNewID As Integer
        Dim idsValues() As Integer

        ' Both lookups must succeed; without the '独立基础(桩承台)' class or its '矩形' graphy nothing is
        ' created or placed.
        If Not Getpub_cpt_class_id("独立基础(桩承台)", ins_id) Then  ''独立基础(桩承台)的id
            Exit Sub
        End If
        If Not GetgraphyType(ins_id, graphyid, "矩形") Then
            Exit Sub
        End If
        ' An outline that overlaps any object already found on the RealCTCNO layer is skipped
        ' without creating anything.
        If IsHaveSamePole(dl.zlineObj) Then
            Exit Sub
        End If

        ' Width is the first edge and length the second, each rounded by CInt (1200.5 rounds to
        ' 1200). For corners (0,0), (1200,0), (1200,800), (0,800), (0,0) and the default hd,
        ' idsValues becomes {1200, 800, 1}.
        Dim WidthValue As Integer = CInt(ComponentMath.CalcDistance(ps(0), ps(1)))
        Dim LengTh As Integer = CInt(ComponentMath.CalcDistance(ps(1), ps(2)))
        ReDim idsValues(2)
        idsValues(0) = WidthValue
        idsValues(1) = LengTh
        idsValues(2) = hd

        ' When this name was already placed in this run, each recorded instance is tried in turn;
        ' the first whose stored width and length match in either order supplies the angle, and
        ' the cap is placed with that instance without writing anything new.
        If TempPole.Contains(dl.zBzStr.str) Then
            Dim TempNewPolecol As Collection
            TempNewPolecol = TempPole(dl.zBzStr.str)  ''''查询该构件是否已经添加
            Dim i As Integer
            For i = 1 To TempNewPolecol.Count
                Pole_ins_id = TempNewPolecol(i)
                ' The midpoint of the diagonal ps(0) to ps(2) is the rectangle's centre; for the
                ' example above it is (600, 400).
                InsertPt = New PointDouble((ps(0).X + ps(2).X) / 2, (ps(0).Y + ps(2).Y) / 2)
                If GetangleByins_id(ps, Pole_ins_id, ins_id, graphyid, angle) Then
                    ApendDJCT(InsertPt, angle, ps, Pole_ins_id, -1)
                    Exit Sub
                End If
            Next

        End If

        ' With descript empty, IsRepeatItem asks whether any public item of any class already has
        ' this trimmed name and an empty description.
        If IsRepeatItem(dl.zBzStr.str, descript) Then  '名称 描述是否相同
            ' A match needs the same class, name, empty description and rectangle graphy plus
            ' equal parameters; on success CptNewID holds the existing item's id.
            If (IsCompletelySame(ins_id, dl.zBzStr.str, descript, graphyid, idsValues, CptNewID)) Then  '相同返回构件ID
                ' Sets angle from whichever edge matches the stored width; if neither order
                ' matches, angle keeps its initial value 0.
                GetJuxinAng(CptNewID, ps, angle, idsValues)
                ' The public item is reused; an instance row for this paper is added only when
                ' IsInIns_cpt finds none, otherwise Pole_ins_id receives the existing row's id.
                If Not IsInIns_cpt(CptNewID, paperid, Pole_ins_id) Then
                    AddCptClass.AddInsCpt(Pole_ins_id, paperid, CptNewID)
                End If
            Else

                ' The name is taken but the stored definition differs, so a name from
                ' GetCADCopyName is used for a new public item under this class.
                pullname = DBOperationClass.GetCADCopyName(ins_id, dl.zBzStr.str)
                AddCptClass.AddPubCpt(ins_id, CptNewID, pullname, descript, graphyid, idsValues)
                AddCptClass.AddInsCpt(Pole_ins_id, paperid, CptNewID)
                ' A new item stores width first, so its orientation is the direction of the first
                ' edge, ps(0) to ps(1).
                angle = ComponentMath.GetLineAngle(ps(0), ps(1))
            End If
        Else

            AddCptClass.AddPubCpt(ins_id, CptNewID, dl.zBzStr.str, descript, graphyid, idsValues)
            AddCptClass.AddInsCpt(Pole_ins_id, paperid, CptNewID)

            angle = ComponentMath.GetLineAngle(ps(0), ps(1))

        End If

        ' The Contains check matters because Collection.Add throws when the key already exists;
        ' Collection keys also compare without regard to letter case, so names differing only in
        ' case share one list.
        If TempPole.Contains(dl.zBzStr.str) Then '''是否已经添加，添加到临时表
            CType(TempPole(dl.zBzStr.str), Collection).Add(Pole_ins_id)
        Else
            Dim AddContain As Collection
            AddContain = New Collection
            AddContain.Add(Pole_ins_id)
            TempPole.Add(AddContain, dl.zBzStr.str)
        End If
        ' Recomputed here because the earlier assignment only happens on the TempPole path.
        InsertPt = New PointDouble((ps(0).X + ps(2).X) / 2, (ps(0).Y + ps(2).Y) / 2)
        ApendDJCT(InsertPt, angle, ps, Pole_ins_id, -1)

    End Sub


    ''' <summary>
    ''' 其他集合图形
    ''' </summary>
    ''' <param name="dl">桩集合</param>
    Private Sub DrawOtherPole(ByVal dl As pole)
        ' Places a non-rectangular cap. It first tries an instance already placed for the same
        ' name in this run, then the existing public item with this name and the '自定义截面'
        ' description, each matched by IsSameDefin under rotation and translation. Failing both,
        ' it writes a new graphy definition, a public item and an instance, and places the cap
        ' unrotated at the definition's anchor.
        Dim angle As Double = 0
        Dim classid As Integer   ''''记录构件类型
        Dim LibName As String = "自定义截面"


        Dim descript As String = ""
        Dim CPTName As String
        Dim ds As DataSet
        Dim lineobj As GraphicsBlock
        Dim CptNewID As Integer
        Dim GraphyType As Integer
        Dim InsertPt As PointDouble
        Dim Pole_ins_id As Integer
        Dim OtherValuses() As Integer = Nothing
        Dim newName As String
        Dim ps() As PointDouble = Nothing
        lineobj = dl.zlineObj

        ' Only the class id is needed here; the graphy is either found through an existing item or
        ' created by Add_pub_Graphy.
        If Not Getpub_cpt_class_id("独立基础(桩承台)", classid) Then  ''独立基础(桩承台)的id
            Exit Sub

        End If
        If IsHaveSamePole(lineobj) Then
            Exit Sub
        End If

        ' For each instance placed under this name, its public item's graphy is looked up, and
        ' IsSameDefin rebuilds that graphy and tests it against this outline, returning the
        ' rotation in angle and the placement point in InsertPt.
        If TempPole.Contains(dl.zBzStr.str) Then
            Dim TempNewPolecol As Collection
            TempNewPolecol = TempPole(dl.zBzStr.str)  ''''查询该构件是否已经添加
            For i As Integer = 1 To TempNewPolecol.Count
                Pole_ins_id = TempNewPolecol(i)
                GetgraphyType(Pole_ins_id, GraphyType)
                If IsSameDefin(lineobj, GraphyType, angle, InsertPt) Then   ''是相同
                    ApendDJCT(InsertPt, angle, lineobj, Pole_ins_id, -1)
                    Exit Sub

                End If
            Next

        End If

        ''''''''获得出图号码对应的图号
        If IsRepeatItem(dl.zBzStr.str, LibName) Then

            ' Takes the first public item in this class with this name and the '自定义截面'
            ' description, with its graphy, and reuses it only if the geometry matches.
            If Get_put_cpt_item_grapytype(classid, dl.zBzStr.str, LibName, CptNewID, GraphyType) Then
                If IsSameDefin(lineobj, GraphyType, angle, InsertPt) Then
                    If Not IsInIns_cpt(CptNewID, paperid, Pole_ins_id) Then
                        AddCptClass.AddInsCpt(Pole_ins_id, paperid, CptNewID)

                    End If
                    ApendDJCT(InsertPt, angle, lineobj, Pole_ins_id, -1)
                    Exit Sub

                End If

            End If
            ' Reached when the name exists but no stored geometry fits this outline, so the new
            ' item gets a name from GetCADCopyName instead.
            newName = DBOperationClass.GetCADCopyName(classid, dl.zBzStr.str)
        Else
            newName = dl.zBzStr.str

        End If
        ' Writes a new graphy definition for this outline, returning its id in GraphyType and, in
        ' InsertPt, the anchor that all stored offsets are measured from.
        Add_pub_Graphy(lineobj, InsertPt, GraphyType, classid)

        ''''''add pub_cpt_item  id为下个构件的id,
        ds = Nothing
        ' Reads back the values just written, in id order, so the new public item carries the same
        ' numbers as its graphy definition, with the hd value last.
        CPTName = "select value from pub_cpt_graphy_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(GraphyType)
        If Not g_db.QueryInterfacePara(CPTName, ds, "得名称构件id出错！") Then
            Exit Sub
        End If
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count <> 0 Then


            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If OtherValuses Is Nothing Then
                    ReDim OtherValuses(0)
                Else
                    ' ReDim Preserve to the old Length raises the upper bound by one, growing the
                    ' array one slot per row.
                    ReDim Preserve OtherValuses(OtherValuses.Length)
                End If
                OtherValuses(OtherValuses.Length - 1) = ds.Tables(0).Rows(i)("value")
            Next
        End If
        ' The '自定义截面' text is stored as the description, which is what the IsRepeatItem and
        ' Get_put_cpt_item_grapytype lookups above search for on later outlines.
        AddCptClass.AddPubCpt(classid, CptNewID, newName, LibName, GraphyType, OtherValuses)


        AddCptClass.AddInsCpt(Pole_ins_id, paperid, CptNewID)  ''''添加到Ins_item
        ' Records the new instance under this name so later outlines with the same name try it
        ' first.
        If TempPole.Contains(dl.zBzStr.str) Then
            CType(TempPole(dl.zBzStr.str), Collection).Add(Pole_ins_id)
        Else
            Dim AddContain As Collection
            AddContain = New Collection
            AddContain.Add(Pole_ins_id)
            TempPole.Add(AddContain, dl.zBzStr.str)
        End If


        ' Angle 0 because the offsets were just recorded in the outline's own orientation relative
        ' to InsertPt.
        ApendDJCT(InsertPt, 0, lineobj, Pole_ins_id, -1)

    End Sub
    ''' <summary>
    ''' 添加独立承台钢筋图形对应的参数表
    ''' </summary>
    Private Function Add_pub_Graphy(ByVal obj As Cadlib.GraphicsBlock, ByRef insertpt As Cadlib.PointDouble, ByRef mapid As Integer, ByVal classid As Integer) As Boolean
        ' Creates a graphy definition from a drawn outline: a pub_cpt_graphy row, then
        ' pub_cpt_graphy_param values and pub_cpt_ZDYgraphy_param shape rows whose coordinates are
        ' signed references to those values, all relative to the anchor from GetZpt. Row kinds
        ' written here are 0 for arcs, 1 for lines, 2 for the trailing hd value and 3 for a
        ' circle. The param array is shared by every SaveLine and SaveArc call for this outline,
        ' so equal offsets reuse one value id.
        Dim mbr As New MBRVar
        Dim mbrPt As PointDouble
        Dim linestr As LineShape
        Dim arcStr As ArcShape
        Dim longi As Integer
        Dim pename As String
        Dim i As Integer
        LayerObjectClass.GetMbrValue(obj, mbr)
        mbrPt.X = (mbr.XMax + mbr.XMin) / 2
        mbrPt.Y = (mbr.YMax + mbr.YMin) / 2

        ' GetZpt fails only for a union with no members; the function then returns False before
        ' any row is written.
        If Not GetZpt(obj, insertpt) Then
            Return False
        End If
        ' The new map id also names the definition, as '导入独立基础' followed by the id.
        mapid = ZDYAreaClass.GetZDYGraphyNextId()
        pename = "导入独立基础" & mapid
        DBOperationClass.Insertpub_cpt_graphy(classid, mapid, pename)
        Dim param() As ZDYPapram = Nothing
        ' For unions only PolyLineBlock and ArcBlock members are stored, and each polyline member
        ' contributes just its first two points as one segment.
        If TypeOf obj Is UnionBlock Then
            For i = 1 To CType(obj, UnionBlock).data.Count

                If TypeOf CType(obj, UnionBlock).data(i) Is PolyLineBlock Then

                    linestr.Pt1 = CType(CType(obj, UnionBlock).data(i), PolyLineBlock).ps(0)
                    linestr.pt2 = CType(CType(obj, UnionBlock).data(i), PolyLineBlock).ps(1)

                    SaveLine(linestr, param, mapid, insertpt)
                ElseIf TypeOf CType(obj, UnionBlock).data(i) Is ArcBlock Then
                    ' The arc's centre and radius come from its bounding box.
                    arcStr.OriginPt = ComponentMath.GetOriginPtByMbr(CType(CType(obj, UnionBlock).data(i), ArcBlock).DblMbr)
                    arcStr.Radius = ComponentMath.GetRadiusByMbr(CType(CType(obj, UnionBlock).data(i), ArcBlock).DblMbr)
                    ' Angles are mirrored and swapped: StartAng 30 and EndAng 120 become
                    ' StartAngle 240 and EndAngle 330. IsSameDefin applies the same 360-minus
                    ' conversion when rebuilding arcs.
                    arcStr.StartAngle = 360 - CType(CType(obj, UnionBlock).data(i), ArcBlock).EndAng
                    arcStr.EndAngle = 360 - CType(CType(obj, UnionBlock).data(i), ArcBlock).StartAng
                    SaveArc(arcStr, param, mapid, insertpt)


                End If
            Next
        ElseIf TypeOf obj Is PolyLineBlock Then

            ' Each consecutive pair of vertices becomes one line row; a closed five-point
            ' rectangle gives four rows.
            For i = 0 To CType(obj, PolyLineBlock).ps.Length - 2

                linestr.Pt1 = CType(obj, PolyLineBlock).ps(i)
                linestr.pt2 = CType(obj, PolyLineBlock).ps(i + 1)

                SaveLine(linestr, param, mapid, insertpt)

            Next
        ElseIf TypeOf obj Is EllipseBlock Then
            ' A circle is stored as its bounding-box radius only, with no insert-point offsets.
            SaveElipse(ComponentMath.GetRadiusByMbr(obj.DblMbr), param, mapid)
        End If
        ' hd is appended under the next free id and referenced by a type 2 row with x1 and y1 both
        ' set to that id; IsSameDefin skips type 2 rows, so hd plays no part in shape matching.
        longi = GetNextIdbyPid(mapid)
        DBOperationClass.Insertpub_cpt_graphy_param(mapid, longi, hd)
        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 2, longi, longi, 0, 0, 0, 0)
        Return True

    End Function
    ''' <summary>
    ''' 获得自定义的插入点
    ''' </summary>
    Private Function GetZpt(ByVal obj As GraphicsBlock, ByRef zpt As PointDouble) As Boolean
        Dim line1 As PointDouble
        Dim line2 As PointDouble
        If TypeOf obj Is PolyLineBlock Then
            zpt = CType(obj, PolyLineBlock).ps(0)
        ElseIf TypeOf obj Is UnionBlock Then
            If CType(obj, UnionBlock).data.Count = 0 Then
                Return False
            End If
            If TypeOf CType(obj, UnionBlock).data(1) Is PolyLineBlock Then
                zpt = CType(CType(obj, UnionBlock).data(1), PolyLineBlock).ps(0)
            ElseIf TypeOf CType(obj, UnionBlock).data(1) Is ArcBlock Then
                CType(CType(obj, UnionBlock).data(1), ArcBlock).GetBegEndPoint(line2, line1)
                zpt = line2
            End If
        ElseIf TypeOf obj Is EllipseBlock Then
            zpt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        End If
        Return True

    End Function

    ''' <summary>
    ''' 保存圆弧
    ''' </summary>
    Private Sub SaveArc(ByVal arcObj As ArcShape, ByRef param() As ZDYPapram, ByVal mapid As Integer, ByVal insertPt As PointDouble)
        ' Stores an arc as three sampled points (start, middle and end), each as signed value ids
        ' relative to insertPt, in one type 0 row.
        Dim R As Double
        Dim X1 As Integer = 0
        Dim Y1 As Integer = 0
        Dim X2 As Integer = 0
        Dim Y2 As Integer = 0
        Dim X3 As Integer = 0
        Dim Y3 As Integer = 0
        Dim dblVal As Single
        Dim ptFrom As PointDouble
        Dim ptMid As PointDouble
        Dim ptTo As PointDouble
        Dim Cpt As PointDouble
        Dim K1, K2 As Double
        ptFrom = ComponentMath.GetExtendPt(arcObj.OriginPt, arcObj.StartAngle, arcObj.Radius)
        ' The middle angle adds 360 when the sweep wraps past zero: start 300 and end 60 give (300
        ' + 60 + 360) / 2 = 360, i.e. 0 degrees, halfway along the 120-degree sweep.
        ptMid = ComponentMath.GetExtendPt(arcObj.OriginPt, (arcObj.StartAngle + arcObj.EndAngle + If(arcObj.StartAngle > arcObj.EndAngle, 360, 0)) / 2, arcObj.Radius)
        ptTo = ComponentMath.GetExtendPt(arcObj.OriginPt, arcObj.EndAngle, arcObj.Radius)
        ' When the fifth output of ThreeEnsureCircle, K1, is at most 0.1, the points are stored as
        ' a plain line row from the start point to the end point instead.
        ComponentMath.ThreeEnsureCircle(ptFrom, ptMid, ptTo, Cpt, K1, K2, R)
        If K1 <= 0.1 Then
            Dim linestr As LineShape
            linestr.Pt1 = ptFrom
            linestr.pt2 = ptTo
            SaveLine(linestr, param, mapid, insertPt)
            Exit Sub
        End If
        ' Each offset is held as Single and turned into a value id by GetValueId, and the id is
        ' negated when the offset is negative; an offset of -800 whose magnitude has id 2 is
        ' stored as -2.
        dblVal = ptFrom.X - insertPt.X
        GetValueId(dblVal, param, X1, mapid, 1)
        If dblVal < 0 Then
            X1 = -X1
        End If
        dblVal = ptFrom.Y - insertPt.Y
        GetValueId(dblVal, param, Y1, mapid, 0)
        If dblVal < 0 Then
            Y1 = -Y1
        End If
        dblVal = ptMid.X - insertPt.X
        GetValueId(dblVal, param, X2, mapid, 1)
        If dblVal < 0 Then
            X2 = -X2
        End If
        dblVal = ptMid.Y - insertPt.Y
        GetValueId(dblVal, param, Y2, mapid, 0)
        If dblVal < 0 Then
            Y2 = -Y2
        End If
        dblVal = ptTo.X - insertPt.X
        GetValueId(dblVal, param, X3, mapid, 1)
        If dblVal < 0 Then
            X3 = -X3
        End If
        dblVal = ptTo.Y - insertPt.Y
        GetValueId(dblVal, param, Y3, mapid, 0)
        If dblVal < 0 Then
            Y3 = -Y3
        End If

        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 0, X1, Y1, X2, Y2, X3, Y3)

    End Sub
    Private Sub SaveLine(ByVal LineObj As LineShape, ByRef param() As ZDYPapram, ByVal mapid As Integer, ByVal insertPt As PointDouble)
        ' Stores one segment as a type 1 row with four signed value ids for its end points
        ' relative to insertPt, writing x3 and y3 as 0. With insertPt (0,0) and an empty table,
        ' edge (0,0)-(1200,0) gets id 1 for 1200 and zero ids elsewhere, giving row (1, 0, 0, 1,
        ' 0). The next edge, (1200,0)-(1200,800), reuses id 1 and adds id 2 for 800, giving row
        ' (1, 1, 0, 1, 2).
        Dim X1 As Integer = 0
        Dim Y1 As Integer = 0
        Dim X2 As Integer = 0
        Dim Y2 As Integer = 0
        Dim Dval As Single
        Dval = LineObj.Pt1.X - insertPt.X
        GetValueId(Dval, param, X1, mapid, 1)
        If Dval < 0 Then
            X1 = -X1
        End If
        Dval = LineObj.Pt1.Y - insertPt.Y
        GetValueId(Dval, param, Y1, mapid, 0)

        If Dval < 0 Then
            Y1 = -Y1
        End If
        Dval = LineObj.pt2.X - insertPt.X
        GetValueId(Dval, param, X2, mapid, 1)
        If Dval < 0 Then
            X2 = -X2
        End If
        Dval = LineObj.pt2.Y - insertPt.Y

        GetValueId(Dval, param, Y2, mapid, 0)
        If Dval < 0 Then
            Y2 = -Y2
        End If

        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 1, X1, Y1, X2, Y2, 0, 0)

    End Sub
    Private Sub GetValueId(ByVal value As Single, ByRef param() As ZDYPapram, ByRef id As Integer, ByVal mapid As Integer, ByVal isx As Integer)
        ' Offsets within 0.1 of zero map to id 0, which IsSameDefin reads back as a zero
        ' coordinate. Otherwise the magnitude is looked up among values already saved for this
        ' outline on the same axis (isx 1 for X, 0 for Y) within 0.1, so 800 as an X offset and
        ' 800 as a Y offset get separate ids.
        If Math.Abs(value - 0) > 0.1 Then
            value = Math.Abs(value)
            If Not IsSameValue(param, value, isx, id) Then
                ' A miss takes the current maximum id for mapid plus one, records the value in
                ' param for later reuse and writes it to the table.
                id = GetNextIdbyPid(mapid)
                If param Is Nothing Then
                    ReDim param(0)
                Else
                    ReDim Preserve param(param.Length)
                End If
                Dim newZdyParam As ZDYPapram
                newZdyParam.Id = id
                newZdyParam.IsX = isx
                newZdyParam.Value = value
                param(param.Length - 1) = newZdyParam
                DBOperationClass.Insertpub_cpt_graphy_param(mapid, id, value)
            End If
        Else
            id = 0
        End If

    End Sub
    Private Sub SaveElipse(ByVal radius As Double, ByRef param() As ZDYPapram, ByVal mapid As Integer)

        ' The radius takes the fixed id 1 and one type 3 row points at it, so no earlier values
        ' may exist for this mapid; Add_pub_Graphy calls this right after creating the definition,
        ' and hd then takes id 2. IsSameDefin reads the circle radius back from id 1.
        Dim id As Integer
        id = 1
        DBOperationClass.Insertpub_cpt_graphy_param(mapid, id, radius)
        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(mapid, 3, id, 0, 0, 0, 0, 0)
    End Sub
    Private Function IsSameValue(ByVal Param() As ZDYPapram, ByVal value As Single, ByVal IsX As Integer, ByRef id As Integer) As Boolean
        ' Linear scan that returns the first saved value on the same axis within 0.1 of value; an
        ' empty or Nothing array gives False.
        If Param Is Nothing Then Return False
        If Param.Length = 0 Then Return False
        For i As Integer = 0 To Param.Length - 1
            If IsX = Param(i).IsX AndAlso Math.Abs(value - Param(i).Value) < 0.1 Then
                id = Param(i).Id
                Return True
            End If
        Next
        Return False
    End Function

    Private Function GetNextIdbyPid(ByVal pid As Integer) As Integer
        ' Returns max(id) + 1 for this pid, 1 when the pid has no rows yet because MAX yields
        ' NULL, and 0 if the query fails.
        Dim cpt2name As String = " select max(id) from pub_cpt_graphy_param where pid=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        Dim ds As DataSet = Nothing

        If Not g_db.QueryInterfacePara(cpt2name, ds, "") Then
            Return 0
        End If
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
    Private Function IsInIns_cpt(ByVal pid As Integer, ByVal paperid As Integer, ByRef id As Integer) As Boolean

        ' Looks up the instance row for a public item on a paper; parameters are added in
        ' placeholder order, so paperid binds to pid and the pid argument binds to pub_id. On a
        ' hit the first row's id goes to id.
        Dim cptname As String = "select id from ins_cpt_item where pid=? and pub_id =?"
        Dim ds As DataSet

        ds = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperid)
        g_db.SqlParameters.Add(pid)

        If Not g_db.QueryInterfacePara(cptname, ds, "查询公共构件名称出错！") Then
            Return False

        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        id = CInt(ds.Tables(0).Rows(0)(0))

        ds.Dispose()
        ds = Nothing
        Return True

    End Function
    Private Function GetNextIns_cpt_item_id() As Integer
        Dim ds As DataSet
        Dim nextid As Integer

        ' Next free ins_cpt_item id as the maximum plus one; 1 when the table is empty or the
        ' query fails.
        Dim cptname As String = "select max(id) from ins_cpt_item"
        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(cptname, ds, "查询公共构件名称出错！") Then
            Return 1

        End If
        If ds Is Nothing OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        nextid = CInt(ds.Tables(0).Rows(0)(0)) + 1
        ds.Dispose()
        ds = Nothing
        Return nextid

    End Function


    Private Function GetNextPub_cpt_item_id() As Integer
        Dim ds As DataSet
        Dim nextid As Integer

        ' Next free pub_cpt_item id as the maximum plus one; 1 when the table is empty or the
        ' query fails.
        Dim cptname As String = "select max(id) from pub_cpt_item"
        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(cptname, ds, "查询公共构件名称出错！") Then
            Return 1

        End If
        If ds Is Nothing OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        nextid = CInt(ds.Tables(0).Rows(0)(0)) + 1
        ds.Dispose()
        ds = Nothing
        Return nextid

    End Function
    Private Function Getpub_cpt_class_id(ByVal cptName As String, ByRef id As Integer) As Boolean

        Dim ds As DataSet

        ' Resolves a component class id from its type name; returns False when the query fails or
        ' the value is NULL.
        Dim cptstr As String = "select id from pub_cpt_class where typename=?  "
        ds = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptName)
        If Not g_db.QueryInterfacePara(cptstr, ds, "查询公共构件名称出错！") Then
            Return False

        End If
        If ds Is Nothing OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return False
        End If
        id = CInt(ds.Tables(0).Rows(0)(0))
        ds.Dispose()
        ds = Nothing
        Return True
    End Function

    Private Function getpub_cpt_item_graphytype(ByVal id As Integer, ByRef graphytype As Integer) As Boolean
        Dim ds As DataSet
        ' Reads the graphytype of one public item; returns False when the item is not found.
        Dim cptstr As String = "select  graphytype from pub_cpt_item where id=? "
        ds = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(cptstr, ds, "查询公共构件出错") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        graphytype = CInt(ds.Tables(0).Rows(0)(0))
        ds.Dispose()
        ds = Nothing
        Return True

    End Function

    Private Function IsRepeatItem(ByVal name As String, ByVal descript As String) As Boolean

        Dim ds As DataSet = Nothing
        Dim cptstr As String
        Dim cptname As String
        Dim cptDescript As String

        ' True when any public item, in any class, has this name and description after both are
        ' trimmed; the join to pub_cpt_class only requires that the item's class row exists.
        cptstr = "select * from pub_cpt_item a, pub_cpt_class b where a.name=? and a.descript=? and a.pid=b.id "
        cptname = Trim(name)
        cptDescript = Trim(descript)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptname)
        g_db.SqlParameters.Add(cptDescript)
        If Not g_db.QueryInterfacePara(cptstr, ds, "查询公共构件名称出错！") Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        Return True
    End Function


    ''''''''是否完全一样
    Private Function IsCompletelySame(ByVal pid As Integer, ByVal name As String, ByVal descript As String, ByVal Graphyid As Integer, ByVal values() As Integer, ByRef id As Integer) As Boolean
        Dim ds As DataSet = Nothing
        ' Finds the first public item matching class, name, description and graphy, and returns
        ' its id in id even when the parameter check below then fails.
        Dim cptstr As String = "select id from pub_cpt_item where pid=? and name=? and descript=? and graphytype=? "

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(descript)
        g_db.SqlParameters.Add(Graphyid)
        If Not g_db.QueryInterfacePara(cptstr, ds, "") Then
            Return False
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        id = CInt(ds.Tables(0).Rows(0)("id"))

        ' The second query reuses ds, loading the item's stored values in id order for comparison
        ' with values.
        cptstr = "select value from pub_cpt_item_param where pid=? order by id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(cptstr, ds, "")
        ' With no input values the item counts as the same, whatever parameters it stores.
        If values Is Nothing OrElse values.Length = 0 Then  ''''没有输入值
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                Return True
            End If

        Else
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count <> values.Length Then
                Return False
            End If

            ' The loop stops one row short of the end, so for a width, length, hd triple only
            ' width and length are compared.
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 2
                If CInt(ds.Tables(0).Rows(i)("value")) <> values(i) Then   '判断值是否相同
                    Return False
                End If
            Next
        End If
        Return True
    End Function
    Private Function GetangleByins_id(ByVal ps() As Cadlib.PointDouble, ByVal ins_id As Integer, ByVal cpt_id As Integer, ByVal graphyid As Integer, ByRef angle As Double) As Boolean
        ''''获得当前的角度 
        If ps Is Nothing OrElse ps.Length <> 5 Then
            Return False
        End If
        ' Tests whether an instance already placed holds a rectangle of these dimensions: it loads
        ' the values of its public item, restricted to the given class and graphy, and accepts
        ' exactly three rows whose first two equal width and length in either order.
        Dim ds As DataSet
        Dim cptstr As String
        Dim idsValues(2) As Integer
        idsValues(0) = CInt(ComponentMath.CalcDistance(ps(0), ps(1)))
        idsValues(1) = CInt(ComponentMath.CalcDistance(ps(1), ps(2)))
        ' The third expected value is fixed at 1 and only counts toward the three-row check; it is
        ' never compared.
        idsValues(2) = 1
        ds = Nothing
        cptstr = "select value from ins_cpt_item a,pub_cpt_item_param b ,pub_cpt_item c where a.pub_id= b.pid and a.id=? and a.pub_id=c.id and c.pid=? and c.graphytype=?  order by b.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ins_id)
        g_db.SqlParameters.Add(cpt_id)
        g_db.SqlParameters.Add(graphyid)

        If Not g_db.QueryInterfacePara(cptstr, ds, "查询公共构件名称出错！") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If


        If ds.Tables(0).Rows.Count <> idsValues.Length Then
            Return False
        End If
        ''''判断值是否匹配
        If idsValues.Length = 3 Then
            If ds.Tables(0).Rows.Count = 3 Then

                ' Same order as the drawing means width lies along the first edge, so the angle is
                ' that of ps(0) to ps(1). If neither order matches, the function falls off its end
                ' and returns False.
                If CInt(ds.Tables(0).Rows(0)("value")) = idsValues(0) And CInt(ds.Tables(0).Rows(1)("value")) = idsValues(1) Then
                    angle = ComponentMath.GetLineAngle(ps(0), ps(1))
                    Return True
                ElseIf CInt(ds.Tables(0).Rows(0)("value")) = idsValues(1) And CInt(ds.Tables(0).Rows(1)("value")) = idsValues(0) Then
                    ' Swapped order means the stored width lies along the second edge, so the
                    ' angle is taken from ps(1) to ps(2); e.g. stored {1200, 800, 1} and a drawn
                    ' first edge of 800 lead here.
                    angle = ComponentMath.GetLineAngle(ps(1), ps(2))
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If


    End Function
    Private Function GetJuxinAng(ByVal pid As Integer, ByVal ps() As Cadlib.PointDouble, ByRef angle As Double, ByVal values() As Integer) As Boolean
        Dim ds As DataSet = Nothing
        Dim cptstr As String
        ' Same dimension test as GetangleByins_id, but for a public item id directly and against
        ' the caller's values; the row count must equal values.Length, and only a three-value
        ' array is accepted.
        cptstr = "select value from pub_cpt_item_param a where a.pid=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If Not g_db.QueryInterfacePara(cptstr, ds, "查询公共构件名称出错！") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        If ds.Tables(0).Rows.Count <> values.Length Then
            Return False
        End If
        ''''判断值是否匹配
        If values.Length = 3 Then
            If ds.Tables(0).Rows.Count = 3 Then

                If CInt(ds.Tables(0).Rows(0)("value")) = values(0) And CInt(ds.Tables(0).Rows(1)("value")) = values(1) Then
                    angle = ComponentMath.GetLineAngle(ps(0), ps(1))
                    Return True
                ElseIf CInt(ds.Tables(0).Rows(0)("value")) = values(1) And CInt(ds.Tables(0).Rows(1)("value")) = values(0) Then
                    angle = ComponentMath.GetLineAngle(ps(1), ps(2))
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function
    ''''''''''''''当前插入列表中获取是矩形的轴向量否与当前值相同
    Private Function IsSameValues(ByVal radius As Integer, ByVal ins_id As Integer, ByVal cpt_id As Integer, ByVal graphyid As Integer) As Boolean
        Dim ds As DataSet = Nothing
        Dim cptstr As String

        ''''插入是否个数相同

        cptstr = "select value from ins_cpt_item a,pub_cpt_item_param b , pub_cpt_item c where a.pub_id= b.pid and a.id=? and a.pub_id=c.id and c.pid =? and c.graphytype=? "
        ' True when the instance's public item, within the given class and graphy, has exactly one
        ' value and that value is within 1 of radius.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ins_id)
        g_db.SqlParameters.Add(cpt_id)
        g_db.SqlParameters.Add(graphyid)
        If Not g_db.QueryInterfacePara(cptstr, ds, "查询公共构件名称出错！") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count <> 1 Then
            Return False
        End If
        If Math.Abs(CInt(ds.Tables(0).Rows(0)("value")) - radius) > 1 Then
            Return False
        End If
        Return True
    End Function
    Private Function IsSameDefin(ByVal obj As GraphicsBlock, ByVal graphytype As Integer, ByRef angle As Double, ByRef insertpt As PointDouble) As Boolean
        Dim ds As DataSet
        Dim cptstr As String
        Dim isline As Integer
        Dim LineCol As New Collection
        Dim tempX1 As Integer
        Dim tempY1 As Integer
        Dim tempX2 As Integer
        Dim tempY2 As Integer
        Dim tempX3 As Integer
        Dim tempY3 As Integer
        Dim temp_linestr As PolyLineBlock()   ''''线
        Dim temp_arcStr As ArcBlock()
        Dim temp_Unionobj As UnionBlock
        ds = Nothing
        ' Rebuilds a stored graphy from its value and shape rows and compares it with obj. A
        ' signed id in a shape row becomes a coordinate: 0 gives 0, a positive id gives that
        ' value, and a negative id gives the value negated. With value 1 = 1200 and value 2 = 800,
        ' line row (1, 1, 0, 1, 2) becomes the segment (1200, 0)-(1200, 800).
        cptstr = "select id,value from pub_cpt_graphy_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphytype)
        If Not g_db.QueryInterfacePara(cptstr, ds, "得名称构件id出错！") Then

            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' Values are converted to Single and keyed by their id as text, which is how the shape
            ' rows below refer to them.
            LineCol.Add(CSng(ds.Tables(0).Rows(i)(1)), ds.Tables(0).Rows(i)(0))
        Next


        ' The second query reuses ds, so the values must already be copied into LineCol.
        cptstr = "select pid,isline,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphytype)
        If Not g_db.QueryInterfacePara(cptstr, ds, "得名称构件id出错！") Then

            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Dim tempvalue As Single

        If TypeOf obj Is EllipseBlock Then  ''''判断是否圆做的

            tempvalue = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' A circle definition matches through its type 3 row, whose radius sits under
            ' parameter id 1. Radii within 1 unit count as equal, and a circle always matches
            ' at angle 0.
            For Each row As DataRow In ds.Tables(0).Rows
                If CInt(row("isline")) = 3 Then  '''是圆
                    Dim tempX As Single = LineCol(CStr(1))
                    If Math.Abs(tempvalue - tempX) < 1 Then
                        angle = 0
                        Return True
                    End If
                End If
            Next

            Return False
        End If
        If ds.Tables(0).Rows.Count = 1 Then  '''是当前只有一段，则不是闭合的，则返回false
            Return False
        End If
        temp_linestr = Nothing
        temp_arcStr = Nothing
        ' Type 1 rows become two-point PolyLineBlock segments and type 0 rows become arcs; type 2
        ' rows (the hd value) and type 3 rows add nothing here.
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            isline = CInt(ds.Tables(0).Rows(i)("isline"))
            If isline = 1 Then  ''是线
                If temp_linestr Is Nothing Then
                    ReDim temp_linestr(0)
                Else
                    ReDim Preserve temp_linestr(temp_linestr.Length)
                End If
                temp_linestr(temp_linestr.Length - 1) = New PolyLineBlock
                Dim Line1(1) As PointDouble
                tempX1 = CInt(ds.Tables(0).Rows(i)("x1"))
                tempY1 = CInt(ds.Tables(0).Rows(i)("y1"))

                If tempX1 = 0 Then
                    Line1(0).X = 0
                ElseIf tempX1 > 0 Then
                    Line1(0).X = LineCol(CStr(Math.Abs(tempX1)))
                Else
                    Line1(0).X = CDbl(LineCol(CStr(Math.Abs(tempX1)))) * -1
                End If

                If tempY1 = 0 Then
                    Line1(0).Y = 0
                ElseIf tempY1 > 0 Then
                    Line1(0).Y = LineCol(CStr(Math.Abs(tempY1)))
                Else
                    Line1(0).Y = CDbl(LineCol(CStr(Math.Abs(tempY1)))) * -1
                End If


                tempX2 = CInt(ds.Tables(0).Rows(i)("x2"))
                tempY2 = CInt(ds.Tables(0).Rows(i)("y2"))

                If tempX2 = 0 Then
                    Line1(1).X = 0
                ElseIf tempX2 > 0 Then
                    Line1(1).X = LineCol(CStr(Math.Abs(tempX2)))
                Else
                    Line1(1).X = CDbl(LineCol(CStr(Math.Abs(tempX2)))) * -1

                End If

                If tempY2 = 0 Then
                    Line1(1).Y = 0
                ElseIf tempY2 > 0 Then
                    Line1(1).Y = LineCol(CStr(Math.Abs(tempY2)))
                Else
                    Line1(1).Y = CDbl(LineCol(CStr(Math.Abs(tempY2)))) * -1
                End If
                temp_linestr(temp_linestr.Length - 1).ps = Line1

            ElseIf isline = 0 Then  ''是弧线
                If temp_arcStr Is Nothing Then
                    ReDim temp_arcStr(0)
                Else
                    ReDim Preserve temp_arcStr(temp_arcStr.Length)
                End If
                temp_arcStr(temp_arcStr.Length - 1) = New ArcBlock

                Dim Line1(2) As PointDouble
                tempX1 = CInt(ds.Tables(0).Rows(i)("x1"))
                tempY1 = CInt(ds.Tables(0).Rows(i)("y1"))
                If tempX1 = 0 Then
                    Line1(0).X = 0
                ElseIf tempX1 > 0 Then
                    Line1(0).X = LineCol(CStr(Math.Abs(tempX1)))
                Else
                    Line1(0).X = CDbl(LineCol(CStr(Math.Abs(tempX1)))) * -1
                End If

                If tempY1 = 0 Then
                    Line1(0).Y = 0
                ElseIf tempY1 > 0 Then
                    Line1(0).Y = LineCol(CStr(Math.Abs(tempY1)))
                Else
                    Line1(0).Y = CDbl(LineCol(CStr(Math.Abs(tempY1)))) * -1
                End If
                tempX2 = CInt(ds.Tables(0).Rows(i)("x2"))
                tempY2 = CInt(ds.Tables(0).Rows(i)("y2"))

                If tempX2 = 0 Then
                    Line1(1).X = 0
                ElseIf tempX2 > 0 Then
                    Line1(1).X = LineCol(CStr(Math.Abs(tempX2)))
                Else
                    Line1(1).X = CDbl(LineCol(CStr(Math.Abs(tempX2)))) * -1
                End If
                If tempY2 = 0 Then
                    Line1(1).Y = 0
                ElseIf tempY2 > 0 Then
                    Line1(1).Y = LineCol(CStr(Math.Abs(tempY2)))
                Else
                    Line1(1).Y = CDbl(LineCol(CStr(Math.Abs(tempY2)))) * -1
                End If
                tempX3 = CInt(ds.Tables(0).Rows(i)("x3"))
                tempY3 = CInt(ds.Tables(0).Rows(i)("y3"))

                If tempX3 = 0 Then
                    Line1(2).X = 0
                ElseIf tempX3 > 0 Then
                    Line1(2).X = LineCol(CStr(Math.Abs(tempX3)))
                Else
                    Line1(2).X = CDbl(LineCol(CStr(Math.Abs(tempX3)))) * -1
                End If
                If tempY3 = 0 Then
                    Line1(2).Y = 0
                ElseIf tempY3 > 0 Then
                    Line1(2).Y = LineCol(CStr(Math.Abs(tempY3)))
                Else
                    Line1(2).Y = CDbl(LineCol(CStr(Math.Abs(tempY3)))) * -1
                End If
                Dim stAngle As Double, endAngle As Double, tmround As PointDouble, R As Double
                ' The three stored points give the circle; its outputs land in the slots named
                ' tmround, R, endAngle and stAngle, and the arc is rebuilt with the same 360-minus
                ' angles and a square bounding box of side 2R around the centre.
                ComponentMath.ThreeEnsureCircle(Line1(0), Line1(1), Line1(2), tmround, R, endAngle, stAngle)

                temp_arcStr(temp_arcStr.Length - 1).StartAng = 360 - stAngle
                temp_arcStr(temp_arcStr.Length - 1).EndAng = 360 - endAngle

                temp_arcStr(temp_arcStr.Length - 1).DblMbr.XMin = tmround.X - R
                temp_arcStr(temp_arcStr.Length - 1).DblMbr.YMin = tmround.Y - R
                temp_arcStr(temp_arcStr.Length - 1).DblMbr.XMax = tmround.X + R
                temp_arcStr(temp_arcStr.Length - 1).DblMbr.YMax = tmround.Y + R

            End If


        Next

        ' All lines are added before all arcs, so member order can differ from the drawing;
        ' IsSameGraphy therefore counts member kinds and orders points itself rather than pairing
        ' members one by one.
        temp_Unionobj = New UnionBlock
        If temp_linestr IsNot Nothing Then
            For i As Integer = 0 To temp_linestr.Length - 1
                temp_Unionobj.data.Add(temp_linestr(i))
            Next
        End If
        If temp_arcStr IsNot Nothing Then
            For i As Integer = 0 To temp_arcStr.Length - 1
                temp_Unionobj.data.Add(temp_arcStr(i))
            Next
        End If

        ' A polyline is first split into segments so it has the same form as the rebuilt union;
        ' any other graphic type returns False.
        If TypeOf obj Is PolyLineBlock Then
            Dim temp_Unionobj1 As UnionBlock = New UnionBlock
            PoleToUnion(CType(obj, PolyLineBlock), temp_Unionobj1)
            Return IsSameGraphy(temp_Unionobj1, temp_Unionobj, angle, insertpt)
        ElseIf TypeOf obj Is UnionBlock Then
            Return IsSameGraphy(CType(obj, UnionBlock), temp_Unionobj, angle, insertpt)
        End If
        Return False

    End Function
    Private Sub PoleToUnion(ByVal lineobj As PolyLineBlock, ByRef unionObj As UnionBlock)
        ' Each consecutive vertex pair becomes a two-point PolyLineBlock in a fresh union; a
        ' closed five-point outline yields four members, matching four stored line rows.
        unionObj = New UnionBlock

        For i As Integer = 0 To lineobj.ps.Length - 2
            Dim tempLine As New PolyLineBlock
            Dim temp(1) As PointDouble
            temp(0) = lineobj.ps(i)
            temp(1) = lineobj.ps(i + 1)
            tempLine.ps = temp
            unionObj.data.Add(tempLine)

        Next

    End Sub
    ''''''''''点获获得角度
    Private Function IsSameGraphy(ByVal obj As UnionBlock, ByVal obj1 As UnionBlock, ByRef angle As Double, ByRef insertpt As PointDouble) As Boolean

        ' Decides whether stored outline obj1 is the drawn outline obj after some rotation and
        ' translation; both must have the same number of members and the same split of
        ' PolyLineBlock and other members.
        If obj.data.Count <> obj1.data.Count Then
            Return False
        End If
        ''''' 获得点的顺序排列
        Dim lineCount As Integer = 0
        Dim arcCount As Integer = 0
        Dim lineCount2 As Integer = 0
        Dim arcCount2 As Integer = 0
        ' Members other than PolyLineBlock are counted together in the arc tally.
        For i As Integer = 1 To obj.data.Count
            If TypeOf obj.data(i) Is PolyLineBlock Then
                lineCount += 1
            Else
                arcCount += 1
            End If
        Next

        For i As Integer = 1 To obj1.data.Count
            If TypeOf obj1.data(i) Is PolyLineBlock Then
                lineCount2 += 1
            Else
                arcCount2 += 1
            End If
        Next
        If lineCount <> lineCount2 Or arcCount <> arcCount2 Then
            Return False
        End If

        Dim tempps() As PointDouble = Nothing
        Dim tempps2() As PointDouble = Nothing
        ' Both outlines become ordered vertex lists, which must have at least two points and equal
        ' length.
        ComponentMath.GetUnionOrderPS(obj, tempps)

        ComponentMath.GetUnionOrderPS(obj1, tempps2)
        If tempps Is Nothing OrElse tempps.Length < 2 Then Return False
        If tempps2 Is Nothing OrElse tempps2.Length < 2 Then Return False
        If tempps.Length <> tempps2.Length Then
            Return False
        End If

        ' When GetPtsDirect reports False the list is reversed in place, so both outlines are
        ' walked in the same winding before edges are compared.
        If MathClass.GetPtsDirect(tempps) = False Then
            For i As Integer = 0 To tempps.Length \ 2 - 1
                Dim tempPointMid As PointDouble
                tempPointMid = tempps(i)
                tempps(i) = tempps(tempps.Length - 1 - i)
                tempps(tempps.Length - 1 - i) = tempPointMid
            Next
        End If
        If MathClass.GetPtsDirect(tempps2) = False Then
            For i As Integer = 0 To tempps2.Length \ 2 - 1
                Dim tempPointMid As PointDouble
                tempPointMid = tempps2(i)
                tempps2(i) = tempps2(tempps2.Length - 1 - i)
                tempps2(tempps2.Length - 1 - i) = tempPointMid
            Next
        End If

        Dim pointCOl() As PointDouble = Nothing
        ' A repeated closing point is dropped so each list holds distinct vertices and edges wrap
        ' around with Mod.
        If ComponentMath.IsSamePoint(tempps(0), tempps(tempps.Length - 1)) Then
            pointCOl = tempps
            ReDim tempps(pointCOl.Length - 2)
            For i As Integer = 0 To pointCOl.Length - 2
                tempps(i) = pointCOl(i)
            Next
        End If

        If ComponentMath.IsSamePoint(tempps2(0), tempps2(tempps2.Length - 1)) Then
            pointCOl = tempps2
            ReDim tempps2(pointCOl.Length - 2)
            For i As Integer = 0 To pointCOl.Length - 2
                tempps2(i) = pointCOl(i)
            Next
        End If

        ' Lengths are compared again because dropping the closing point may shorten only one of
        ' the lists.
        If tempps.Length <> tempps2.Length Then
            Return False
        End If
        Dim lineAngle, tempLength, tempLength1 As Double
        ' The drawn outline's first edge, vertex 0 to vertex 1, is the reference; each stored edge
        ' of about the same length is tried as its counterpart.
        tempLength = ComponentMath.CalcDistance(tempps(1), tempps(0))
        lineAngle = ComponentMath.GetLineAngle(tempps(1), tempps(0))
        Dim index, index2 As Integer
        index = 0
        index2 = 0
        For i As Integer = 0 To tempps2.Length - 1

            index = (i + 1) Mod tempps2.Length
            tempLength1 = ComponentMath.CalcDistance(tempps2(i), tempps2(index))
            ' Lengths within 2 units count as equal.
            If Math.Abs(tempLength1 - tempLength) < 2 Then
                Dim lineAngle1, JiaAngle As Double
                Dim isSame As Boolean
                Dim startIndex As Integer
                startIndex = index
                isSame = True
                lineAngle1 = ComponentMath.GetLineAngle(tempps2(index), tempps2(i))
                ' The rotation is the difference of the two edge angles, moved into 0 to 360; a
                ' drawn angle of 10 and a stored angle of 350 give -340 + 360 = 20.
                JiaAngle = lineAngle - lineAngle1
                If JiaAngle < 0 Then
                    JiaAngle += 360
                End If
                Dim tempPointObj As PointDouble
                tempPointObj = tempps2(i)
                ' Rotating the stored vertex about the origin, where the stored offsets are
                ' anchored, and subtracting it from drawn vertex 0 gives the translation: where
                ' the stored anchor lands in the drawing.
                ComponentMath.RotatePoint(tempPointObj, JiaAngle, New PointDouble(0, 0))
                insertpt.X = tempps(0).X - tempPointObj.X
                insertpt.Y = tempps(0).Y - tempPointObj.Y
                ' Drawn edge j is compared with stored edge i + j, wrapping with Mod; each such
                ' edge must match in length within 2 and differ in angle by the same rotation
                ' within 1 degree.
                For j As Integer = 1 To tempps.Length - 2


                    tempLength = ComponentMath.CalcDistance(tempps(j), tempps(j + 1))
                    lineAngle = ComponentMath.GetLineAngle(tempps(j + 1), tempps(j))
                    index = (startIndex + j - 1) Mod tempps.Length
                    index2 = (index + 1) Mod tempps.Length
                    tempLength1 = ComponentMath.CalcDistance(tempps2(index), tempps2(index2))
                    lineAngle1 = ComponentMath.GetLineAngle(tempps2(index2), tempps2(index))
                    If Math.Abs(tempLength1 - tempLength) < 2 Then
                        If IssameAng(JiaAngle, lineAngle - lineAngle1) = False Then ''角度相差一度之内
                            isSame = False
                            ' On a mismatch the reference length and angle are reset to the first
                            ' drawn edge, because the walk overwrote them, so the next candidate
                            ' start edge is tested from the same baseline.
                            tempLength = ComponentMath.CalcDistance(tempps(1), tempps(0))
                            lineAngle = ComponentMath.GetLineAngle(tempps(1), tempps(0))
                            Exit For
                        End If
                    Else
                        isSame = False
                        tempLength = ComponentMath.CalcDistance(tempps(1), tempps(0))
                        lineAngle = ComponentMath.GetLineAngle(tempps(1), tempps(0))
                        Exit For
                    End If
                Next
                If isSame Then

                    ' angle and insertpt hold the rotation and translation of the first start edge
                    ' whose walk matched.
                    angle = JiaAngle
                    Return True
                End If

            End If
        Next
        Return False

    End Function
    Private Function IssameAng(ByVal ang As Double, ByVal ang1 As Double) As Boolean
        ' Angles are equal within 1 degree modulo 360, with a negative input first raised by 360;
        ' 359.5 and 0.2 differ by 359.3, and 360 - 359.3 = 0.7 is below 1, so they match.
        If ang < 0 Then
            ang += 360
        End If
        If ang1 < 0 Then
            ang1 += 360
        End If
        If Math.Abs(ang - ang1) Mod 360 < 1 OrElse Math.Abs(360 - Math.Abs(ang - ang1) Mod 360) < 1 Then
            Return True
        End If
        Return False
    End Function
    Private Function GetgraphyType(ByVal ins_id As Integer, ByRef graphytype As Integer) As Boolean
        Dim ds As DataSet = Nothing
        Dim cptstr As String
        ' Finds the graphy of the public item behind one instance, through ins_cpt_item.pub_id.
        cptstr = "select graphytype from ins_cpt_item a ,pub_cpt_item b  where a.pub_id=b.id and a.id=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ins_id)
        If Not g_db.QueryInterfacePara(cptstr, ds, "查询公共构件出错") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        graphytype = CInt(ds.Tables(0).Rows(0)(0))
        Return True
    End Function
    Private Sub Insert_pub_cpt_item(ByVal pid As Integer, ByVal id As Integer, ByVal name As String, ByVal descript As String, ByVal graphytype As Integer, ByVal orderid As Integer)
        Dim cptName As String
        ' Binds pid, id, name, descript, graphytype and orderid in that order and runs the insert
        ' through ExecSQLPara.
        cptName = "insert into pub_cpt_item values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(descript)
        g_db.SqlParameters.Add(graphytype)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(cptName, True, "插入公共构件表出错", CommandType.Text)
    End Sub


    Private Function Get_put_cpt_item_grapytype(ByVal cptid As Integer, ByVal name As String, ByVal descript As String, ByRef id As Integer, ByRef graphytype As Integer) As Boolean
        Dim ds As DataSet
        ' Returns the first public item in a class with the given name and description, together
        ' with its graphy.
        Dim Cptstr As String = "select id,graphytype from pub_cpt_item where pid=? and name=? and descript =?"
        ds = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(descript)
        If Not g_db.QueryInterfacePara(Cptstr, ds, "查询公共构件表出错！") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        id = CInt(ds.Tables(0).Rows(0)("id"))
        graphytype = CInt(ds.Tables(0).Rows(0)("graphytype"))

        Return True

    End Function

    ''''''''获得对应的图号的ID

    Private Function GetgraphyType(ByVal cptid As Integer, ByRef graphytype As Integer, ByVal name As String) As Boolean
        Dim ds As DataSet
        ' Returns the id of the named graphy, such as '矩形', under a class; name is bound first to
        ' match the placeholder order.
        Dim Cptstr As String = "select id from pub_cpt_graphy where name=? and pid =?"
        ds = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(cptid)
        If Not g_db.QueryInterfacePara(Cptstr, ds, "查询公共构件表出错！") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        graphytype = CInt(ds.Tables(0).Rows(0)("id"))
        Return True
    End Function


    Private Sub GetInsertPt_Angle(ByVal ps() As Cadlib.PointDouble, ByVal mapid As Integer, ByRef InsertPt As PointDouble, ByRef Angle As Double)
        '''''矩形桩插入点求法

        Dim lineCol As Collection
        Dim cptstr As String
        Dim ds As DataSet
        Dim islines As Boolean
        Dim bpt() As PointDouble
        Dim nearlenght As Double
        Dim nearlenght2 As Double
        Dim Angle2 As Double
        Dim Angle1 As Double
        Dim Angle4 As Double
        Dim XDXF As Double
        Dim Index1, Index2 As Integer
        Dim ps1() As PointDouble
        ' Works out where, and at what rotation, a stored outline sits on the drawn polygon ps:
        ' stored values go into lineCol keyed by id, shape rows are turned back into segment
        ' endpoints, and the drawn vertex whose neighbouring edges match the first two stored edge
        ' directions becomes the reference.
        lineCol = New Collection
        cptstr = "select  id,value from pub_cpt_graphy_param where pid= ? oreder by id  "
        ds = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(mapid)
        If Not g_db.QueryInterfacePara(cptstr, ds, "得名称构件id出错！") Then
            Exit Sub
        End If
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                lineCol.Add(ds.Tables(0).Rows(i)(1), ds.Tables(0).Rows(i)(0))
            Next
            Dim x As Integer
            cptstr = "select * from pub_cpt_ZDYgraphy_param where pid=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(mapid)
            If Not g_db.QueryInterfacePara(cptstr, ds, "得名称构件id出错！") Then
                Exit Sub
            End If
            If ds IsNot Nothing Then
                If ds.Tables(0).Rows.Count = 0 Then
                    Exit Sub
                End If

                bpt = Nothing
                islines = True
                ' Each shape row adds two points to bpt: its start (x1, y1) and its end, which is
                ' (x2, y2) for a line row and (x3, y3) for any other row, so bpt holds segment
                ' endpoints in pairs.
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    If bpt Is Nothing Then
                        ReDim bpt(1)
                    Else
                        ReDim Preserve bpt(bpt.Length + 1)
                    End If
                    x = ds.Tables(0).Rows(i)(2)
                    Dim y As Integer = ds.Tables(0).Rows(i)(3)
                    If x > 0 Then
                        bpt(bpt.Length - 2).X = lineCol(CStr(Math.Abs(x)))
                    Else
                        bpt(bpt.Length - 2).X = CDbl(lineCol(CStr(Math.Abs(x)))) * -1
                    End If
                    If y > 0 Then
                        bpt(bpt.Length - 2).Y = lineCol(CStr(Math.Abs(y)))
                    Else
                        bpt(bpt.Length - 2).Y = CDbl(lineCol(CStr(Math.Abs(y)))) * -1
                    End If

                    If CInt(ds.Tables(0).Rows(i)(1)) = 1 Then
                        x = ds.Tables(0).Rows(i)(4)
                        y = ds.Tables(0).Rows(i)(5)
                    Else

                        x = ds.Tables(0).Rows(i)(6)
                        y = ds.Tables(0).Rows(i)(7)
                    End If
                    If x > 0 Then
                        bpt(bpt.Length - 1).X = lineCol(CStr(Math.Abs(x)))
                    Else
                        bpt(bpt.Length - 1).X = CDbl(lineCol(CStr(Math.Abs(x)))) * -1
                    End If
                    If y > 0 Then
                        bpt(bpt.Length - 1).Y = lineCol(CStr(Math.Abs(y)))
                    Else
                        bpt(bpt.Length - 1).Y = CDbl(lineCol(CStr(Math.Abs(y)))) * -1
                    End If
                Next


                ReDim ps1(CInt(bpt.Length / 2) + 1)
                Index2 = 0
                ' Manhattan distances from each end of the first segment to the nearer end of the
                ' second segment decide where the chain starts: the end farther from the second
                ' segment becomes ps1(0).
                nearlenght = Math.Min(Math.Abs(bpt(0).X - bpt(2).X) + Math.Abs(bpt(0).Y - bpt(2).Y), Math.Abs(bpt(0).X - bpt(3).X) + Math.Abs(bpt(0).Y - bpt(3).Y))
                nearlenght2 = Math.Min(Math.Abs(bpt(1).X - bpt(2).X) + Math.Abs(bpt(1).Y - bpt(2).Y), Math.Abs(bpt(1).X - bpt(3).X) + Math.Abs(bpt(1).Y - bpt(3).Y))
                If (nearlenght < nearlenght2) Then

                    Index2 = 1
                Else
                    Index2 = 0
                End If
                ps1(0) = bpt(Index2)
                Index1 = 0
                For i As Integer = 0 To ps1.Length - 1
                    If Math.Abs(bpt(Index1).X - ps1(ps1.Length - 1).X) + Math.Abs(bpt(Index1).Y - ps1(ps1.Length - 1).Y) <= Math.Abs(bpt(Index1 + 1).X - ps1(ps1.Length - 1).X) + Math.Abs(bpt(Index1 + 1).Y - ps1(ps1.Length - 1).Y) Then
                        ps1(i) = bpt(Index1 + 1)
                    Else
                        ps1(i) = bpt(Index1)
                    End If
                    Index1 = Index1 + 2
                Next

                Angle2 = ComponentMath.GetLineAngle(ps1(0), ps1(1))
                Angle1 = ComponentMath.GetLineAngle(ps1(2), ps1(1))
                Index2 = 0
                ' Scans the drawn vertices for one whose incoming and outgoing edge angles match
                ' the two stored edge angles in either order; Index2 stays 0 if none match.
                For i As Integer = 0 To ps.Length - 1
                    If i = 0 Then
                        Angle4 = ComponentMath.GetLineAngle(ps(ps.Length - 1), ps(i))
                    Else
                        Angle4 = ComponentMath.GetLineAngle(ps(i - 1), ps1(i))
                    End If
                    If i = ps.Length - 1 Then
                        XDXF = ComponentMath.GetLineAngle(ps(0), ps1(i))
                    Else
                        XDXF = ComponentMath.GetLineAngle(ps(i + 1), ps1(i))
                    End If
                    If (ComponentMath.IsSameAngle(Angle2, Angle4) And ComponentMath.IsSameAngle(Angle1, XDXF)) OrElse ((ComponentMath.IsSameAngle(Angle2, XDXF) And ComponentMath.IsSameAngle(Angle1, Angle4))) Then
                        Index2 = i
                        Exit For
                    End If

                Next
                ' The insert point is that vertex moved back by stored vertex ps1(1), and the
                ' angle is the difference between their directions.
                InsertPt.X = ps(Index2).X - ps1(1).X
                InsertPt.Y = ps(Index2).Y - ps1(1).Y
                Angle = ComponentMath.GetLineAngle(ps(Index2), InsertPt) - ComponentMath.GetLineAngle(ps1(1), New PointDouble(0, 0))
            End If
        End If
    End Sub
    Private Function IsHaveSamePole(ByVal obj As GraphicsBlock) As Boolean
        Dim ids() As Integer = Nothing
        Dim mbr As New MBRVar
        Dim tempmbr As New MBRVar
        Dim i As Integer
        Dim ins_obj As GraphicsBlock
        ' Collects objects on the RealCTCNO layer within obj's bounding box and tests each with
        ' OverlayClass.IsOverGraphy; the first overlap returns True, and an empty search returns
        ' False.
        LayerObjectClass.GetMbrValue(obj, mbr)
        CadObj.GetLayerObj(Me.RealCTCNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
        If ids Is Nothing OrElse ids.Length = 0 Then
            Return False

        End If
        For i = 0 To ids.Length - 1
            ins_obj = CadObj.GetObjValue(RealCTCNO, ids(i))
            If OverlayClass.IsOverGraphy(obj, ins_obj) Then
                Return True

            End If

        Next
        Return False
    End Function
    Private Sub DrawNoNamePole(ByVal col As Collection)

        Dim poleItem As Zb
        Dim lineobj As GraphicsBlock
        Dim ps() As PointDouble = Nothing
        ' Same sorting as Drawpole, for items of type Zb, but only the graphic is passed on,
        ' because unnamed components get generated names and are matched by geometry alone.
        For j As Integer = 1 To col.Count
            poleItem = col(j)
            lineobj = poleItem.zlineObj


            If TypeOf lineobj Is PolyLineBlock Then

                ps = CType(lineobj, PolyLineBlock).ps
                If ComponentMath.IsSamePoint(ps(0), ps(ps.Length - 1)) = False Then
                    Continue For
                End If

                If ps.Length >= 4 AndAlso _
                    ComponentMath.IsSamePoint(ps(0), ps(ps.Length - 1)) Then
                    Select Case ps.Length
                        Case 5 '' 说明是矩形
                            If ComponentMath.IsParallel(ps(0), ps(1), ps(2), ps(3)) And _
                         ComponentMath.IsParallel(ps(0), ps(3), ps(1), ps(2)) And ComponentMath.IsLineChLine(ps(0), ps(1), ps(1), ps(2)) Then
                                drawNoNameJuXPole(poleItem.zlineObj, ps)
                            Else
                                DrawNonameOtherPole(poleItem.zlineObj)
                            End If

                        Case Else
                            DrawNonameOtherPole(poleItem.zlineObj)
                    End Select
                End If

            ElseIf TypeOf lineobj Is EllipseBlock Then
                DrawNonameOtherPole(poleItem.zlineObj)
            ElseIf TypeOf lineobj Is UnionBlock Then
                Dim ok As Boolean = False
                For i As Integer = 1 To CType(lineobj, UnionBlock).data.Count
                    If Not TypeOf CType(lineobj, UnionBlock).data(i) Is PolyLineBlock Then
                        ok = True
                        Exit For
                    End If
                Next
                If ok = True Then
                    DrawNonameOtherPole(poleItem.zlineObj)
                    Continue For
                End If

                ComponentMath.GetUnionOrderPS(CType(lineobj, UnionBlock), ps)  ''获得有序的点
                If ps Is Nothing Then Continue For

                If ps.Length = 5 And ComponentMath.IsParallel(ps(0), ps(1), ps(2), ps(3)) And _
                  ComponentMath.IsParallel(ps(0), ps(3), ps(1), ps(2)) And ComponentMath.IsLineChLine(ps(0), ps(1), ps(1), ps(2)) Then
                    drawNoNameJuXPole(poleItem.zlineObj, ps)
                Else
                    DrawNonameOtherPole(poleItem.zlineObj)
                End If


            End If
        Next
    End Sub


    Private Sub drawNoNameJuXPole(ByVal lineobj As GraphicsBlock, ByVal ps() As PointDouble)
        If lineobj Is Nothing Then Exit Sub
        Dim angle As Double
        Dim ins_id As Integer
        Dim CPTName As String = ""
        Dim descript As String = ""
        Dim graphyid As Integer
        Dim CptNewID, Pole_ins_id As Integer
        Dim InsertPt As PointDouble
        Dim idsValues(2) As Integer
        ' Dimensions are measured as in drawJuXPole; the implicit conversion to Integer rounds the
        ' same way CInt does.
        Dim WidthValue As Integer = ComponentMath.CalcDistance(ps(0), ps(1))
        Dim LengTh As Integer = ComponentMath.CalcDistance(ps(1), ps(2))
        idsValues(0) = WidthValue
        idsValues(1) = LengTh
        idsValues(2) = hd
        angle = 0


        If Not Getpub_cpt_class_id("独立基础(桩承台)", ins_id) Then  ''独立基础(桩承台)的id
            Exit Sub
        End If

        If Not GetgraphyType(ins_id, graphyid, "矩形") Then
            Exit Sub
        End If
        If IsHaveSamePole(lineobj) Then
            Exit Sub
        End If


        ' Any rectangular item of this class with identical width, length and hd is reused
        ' whatever its name; its angle comes from GetJuxinAng, or stays 0 when neither edge order
        ' matches.
        If IsNoNamePoleSameValues(graphyid, idsValues, ins_id, CptNewID) Then  '是相同
            GetJuxinAng(CptNewID, ps, angle, idsValues)
            If Not IsInIns_cpt(CptNewID, paperid, Pole_ins_id) Then
                AddCptClass.AddInsCpt(Pole_ins_id, paperid, CptNewID)
            End If
        Else

            ' New names come from GetCopyName with the class prefix, with beforename put in front;
            ' the description stays empty.
            Dim pre As String = GetClassPre(ins_id)
            CPTName = DBOperationClass.GetCopyName(ins_id, pre)
            CPTName = beforename & CPTName
            AddCptClass.AddPubCpt(ins_id, CptNewID, CPTName, descript, graphyid, idsValues)

            AddCptClass.AddInsCpt(Pole_ins_id, paperid, CptNewID)

            angle = ComponentMath.GetLineAngle(ps(0), ps(1))

        End If
        ' Placed at the rectangle's centre; unlike the named path, the placement is not recorded
        ' in TempPole, and an extra False argument goes to ApendDJCT.
        InsertPt = New Cadlib.PointDouble((ps(0).X + ps(2).X) / 2, (ps(0).Y + ps(2).Y) / 2)
        ApendDJCT(InsertPt, angle, ps, Pole_ins_id, -1, False)
    End Sub
    ''' <summary>
    ''' 获得类型的前缀
    ''' </summary>
    Private Function GetClassPre(ByVal id As Integer) As String
        Dim ds As DataSet = Nothing
        ' Returns the class's prename text, or an empty string when the query fails.
        Dim cptstr As String = "select  prename from pub_cpt_class where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(cptstr, ds, "查询构件类型表不成功！") Then
            Return ""
        End If
        Return ds.Tables(0).Rows(0)("prename")

    End Function
    Private Function IsNoNamePoleSameValues(ByVal graphytype As Integer, ByVal values() As Integer, ByVal cpt_id As Integer, ByRef pub_id As Integer) As Boolean
        Dim ds As DataSet = Nothing
        Dim ds1 As DataSet = Nothing
        Dim cptstr As String

        Dim id As Integer

        ' Scans each item of the class with this graphy and returns the first whose stored values,
        ' in id order, equal values element by element with the same count.
        cptstr = "select id  from pub_cpt_item where pid=? and graphytype =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cpt_id)

        g_db.SqlParameters.Add(graphytype)
        g_db.QueryInterfacePara(cptstr, ds, "查询公共构件出错")
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            id = CInt(ds.Tables(0).Rows(i)("id"))
            cptstr = "select value from pub_cpt_item_param where pid=? order by id"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(id)
            g_db.QueryInterfacePara(cptstr, ds1, "")
            ' An empty values array matches nothing, since this branch never returns True.
            If values Is Nothing OrElse values.Length = 0 Then  ''''没有输入值
                If ds1 IsNot Nothing AndAlso ds1.Tables(0).Rows.Count = 0 Then
                    '''是相同的
                End If

            Else
                If ds1 IsNot Nothing AndAlso ds1.Tables(0).Rows.Count = values.Length Then
                    Dim sameValues As Boolean = True
                    For j As Integer = 0 To ds1.Tables(0).Rows.Count - 1
                        If CInt(ds1.Tables(0).Rows(j)("value")) <> values(j) Then   '判断值是否相同
                            sameValues = False
                            Exit For
                        End If
                    Next
                    If sameValues Then
                        pub_id = id
                        ds.Dispose()
                        ds = Nothing
                        ds1.Dispose()
                        ds = Nothing
                        Return True
                    End If
                End If
            End If

        Next
        ds.Dispose()
        ds = Nothing
        ds1.Dispose()
        ds = Nothing
        Return False
    End Function

    Private Sub DrawNonameOtherPole(ByVal graphyobj As GraphicsBlock)
        If graphyobj Is Nothing Then Exit Sub
        Dim angle As Double
        Dim classid As Integer   ''''记录构件类型
        Dim LibName As String = "自定义截面"
        Dim ds As DataSet
        Dim descript As String = ""
        Dim newName As String
        Dim CPTName As String
        Dim CptNewID As Integer
        Dim GraphyType As Integer
        Dim InsertPt As PointDouble
        Dim Pole_ins_id As Integer
        Dim OtherValuses() As Integer = Nothing
        Dim ps() As PointDouble = Nothing

        ' Generic path for unnamed outlines: it reuses any custom item of the class whose stored
        ' geometry matches. Otherwise it creates a definition, public item and instance under a
        ' generated name, as DrawOtherPole does after its name checks.
        If Not Getpub_cpt_class_id("独立基础(桩承台)", classid) Then  ''独立基础(桩承台)的id
            Exit Sub

        End If
        If IsHaveSamePole(graphyobj) Then
            Exit Sub
        End If
        ' On a match IsNoNameDefinePoleSameValues returns the item id plus the rotation and insert
        ' point found by IsSameDefin, and only the instance row is added when missing.
        If IsNoNameDefinePoleSameValues(graphyobj, classid, CptNewID, InsertPt, angle) Then  '自定义截面
            If Not IsInIns_cpt(CptNewID, paperid, Pole_ins_id) Then
                AddCptClass.AddInsCpt(Pole_ins_id, paperid, CptNewID)
            End If
            ApendDJCT(InsertPt, angle, graphyobj, Pole_ins_id, -1, False)
            Exit Sub
        End If
        Dim pre As String = GetClassPre(classid)
        newName = DBOperationClass.GetCopyName(classid, pre)
        newName = beforename & newName
        ' Add_pub_Graphy supplies GraphyType and InsertPt for the steps below.
        Call Add_pub_Graphy(graphyobj, InsertPt, GraphyType, classid)

        ''''''add pub_cpt_item  id为下个构件的id,
        ds = Nothing
        CPTName = "select value from pub_cpt_graphy_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(GraphyType)
        If Not g_db.QueryInterfacePara(CPTName, ds, "得名称构件id出错！") Then
            Exit Sub
        End If
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count <> 0 Then


            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If OtherValuses Is Nothing Then
                    ReDim OtherValuses(0)
                Else
                    ReDim Preserve OtherValuses(OtherValuses.Length)
                End If
                OtherValuses(OtherValuses.Length - 1) = ds.Tables(0).Rows(i)("value")
            Next
        End If
        Call AddCptClass.AddPubCpt(classid, CptNewID, newName, LibName, GraphyType, OtherValuses)
        AddCptClass.AddInsCpt(Pole_ins_id, paperid, CptNewID) ''''添加到Ins_item


        ' Angle 0 because the new definition was recorded in the outline's own orientation
        ' relative to InsertPt.
        ApendDJCT(InsertPt, 0, graphyobj, Pole_ins_id, -1, False)

    End Sub

    ''''''''当前graphy的类型上不是无名称的桩，查找是否已经有相同的图号和附加信息
    Private Function IsNoNameDefinePoleSameValues(ByVal obj As GraphicsBlock, ByVal cpt_id As Integer, ByRef pub_id As Integer, ByRef insertpt As PointDouble, ByRef angle As Double) As Boolean
        Dim ds As DataSet = Nothing
        Dim cptstr As String
        Dim graphytype As Integer
        ' Candidates are the class's items whose graphytype is at least 1000; each is tested with
        ' IsSameDefin, and the first match wins, leaving its id in pub_id along with the angle and
        ' insert point.
        cptstr = "select id,graphytype from pub_cpt_item where pid=? and graphytype >=1000 "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cpt_id)
        g_db.QueryInterfacePara(cptstr, ds, "查询公共构件出错")
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            graphytype = CInt(ds.Tables(0).Rows(i)(1))
            If IsSameDefin(obj, graphytype, angle, insertpt) Then
                pub_id = CInt(ds.Tables(0).Rows(i)(0))
                ds.Dispose()
                ds = Nothing
                Return True

            End If

        Next
        ds.Dispose()
        ds = Nothing
        Return False
    End Function
End Class
