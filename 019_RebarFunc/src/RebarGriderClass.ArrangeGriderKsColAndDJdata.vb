' Builds the ordered list of beam spans for a continuous run of Revit beams around a host beam,
' then attaches reinforcement text read from element properties. GetArrangeGriderKsCol gathers
' related beams and groups consecutive ones that share supports. It keeps only the host's group,
' resolves left and right supports, and folds spans that lack their own support into a neighbour
' through GetZhGriderKS. GetGirderKSCol then sums span lengths, GirderSort aligns curve directions
' and GriderSupportNothing fills support gaps. GetGirderFKModels pairs each resulting entry with a
' model, and AddDJdata fills it from "梁段顶加强筋" entries whose beams cross the span. Several of these
' methods read doc rather than a document parameter, so doc must hold the beams being processed.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.DB.Architecture

Imports CadLib
Imports Func.PubModule
Imports System.Math
Imports Autodesk.Revit
Imports RevitLib
Imports GraphicsMathLib
Imports RevitGeometryLib


Partial Public Class RebarGriderClass


    '按类型配筋
    Private Shared Sub GetArrangeGriderKsCol(ByVal m_doc As Document, ByVal host As Element, ByVal eleidList As List(Of ElementId), ByVal ListAllLevels As List(Of Element), ByRef rftemplist As List(Of ElementId), ByRef reColObj As Microsoft.VisualBasic.Collection)
        ' An empty "钢筋归类" value ends the method before reColObj is replaced, so the caller's
        ' collection is left as it was.
        Dim rebarCategory = RevitDBOClass.GetPropertyValue(host, "钢筋归类", m_doc)
        If rebarCategory.Equals("") Then Return
        Dim dic_Solid As New Dictionary(Of String, GraphicsBlock)
        Dim pro_value As New List(Of String)
        Dim girderids As ElementId() = Nothing
        ' Duplicates are removed first, so the first remaining id is the seed that GetKDGirderIds
        ' starts from.
        eleidList = eleidList.Distinct.ToList
        If eleidList.Count = 0 Then
            Return
        End If
        Dim floorLevels = RevitFloorClass.GetFloorLevels(m_doc, ListAllLevels)
        ' GetKDGirderIds fills girderids and may add ids to rftemplist; if it leaves girderids as
        ' Nothing, nothing is arranged.
        GetKDGirderIds(m_doc, eleidList.Item(0), eleidList, girderids, rftemplist)

        If girderids Is Nothing Then Return

        '获取所有符合条件的梁面标高
        Dim DIC2_All_ZZ As New Microsoft.VisualBasic.Collection
        reColObj = New Microsoft.VisualBasic.Collection

        ' The surface data for all girders is gathered once into DIC2_All_ZZ, pro_value and
        ' dic_Solid, and the per-girder loop below reuses it.
        GetGirderZz(m_doc, girderids.ToList, DIC2_All_ZZ, pro_value, dic_Solid)
        ' The floor and Pudid are taken from the first girder only and then apply to every girder
        ' in the run.
        Dim floor As Element = RevitFloorClass.GetElemFloorLevel(m_doc, doc.GetElement(girderids(0)), floorLevels)
        '梁是否需要均分
        Dim isNewEvenrebar As Boolean = True
        Dim Pudid As Integer = RebarEngine.SqlRebarData.GetPudid(doc.GetElement(girderids(0)).GetTypeId.ToString, floor.Id.IntegerValue)

        ''01族需要根据建模条件设置
        If rebarCategory = "纵筋搭接" OrElse rebarCategory = "桩基承台梁" Then
            ' For "桩基承台梁" the category is replaced by the sub-type name before the lookup, so the
            ' "纵筋搭接" test further down sees the replaced value.
            If rebarCategory = "桩基承台梁" Then
                rebarCategory = RebarDbClass.GetTypeNameBeamSub(rebarCategory, floor.Id.IntegerValue, doc.GetElement(girderids(0)))
            End If
            ' Only the exact value "否" turns even splitting off; any other value, including an
            ' empty one, keeps isNewEvenrebar True.
            Dim t As String = GetCalcPropertyValue(rebarCategory, Pudid, girderids(0).ToString)
            ''纵筋搭接是否均分，由建模条件属性“均分”参数控制，参数值“否”表示不均分，其他值表示均分
            If t = "否" Then
                isNewEvenrebar = False
            End If
        End If
        '是否均分
        Dim GangJinJF As String = ""
        ' GangJinJF stays empty unless the category is "纵筋搭接" and the returned set holds the
        ' "是否均分" key.
        If rebarCategory = "纵筋搭接" Then
            Dim listtmpsz As Collection = RebarEngine.RebarDbUtility.GetCalcSetPro(rebarCategory, Pudid, girderids(0).IntegerValue, RebarEngine.EPropertyType.ModelDB).ToCollection
            If listtmpsz.Contains("是否均分") Then
                GangJinJF = listtmpsz("是否均分").ToString
            End If
        End If
        Dim listGrider As New Microsoft.VisualBasic.Collection
        Dim listGriderEven As New Microsoft.VisualBasic.Collection
        Dim dic_GID_Order_Num As New Dictionary(Of Integer, List(Of ElementId))
        Dim dic_GID_DicMinorZZ As New Dictionary(Of ElementId, Microsoft.VisualBasic.Collection)
        Dim tmpCoutOrder As Integer = 0
        Dim girderKeySort As New List(Of ElementId)
        '设置梁的新的顺序以保证排钢筋时能够正常排布
        For LoopGirdCout As Integer = 0 To girderids.Length - 1
            Dim girderEle As Element = m_doc.GetElement(girderids(LoopGirdCout))
            Dim dic3_ZZTmp As Microsoft.VisualBasic.Collection = Nothing
            Dim CurveGirdeDs As New List(Of ElementId)

            '根据加强筋获取当前梁的偏板边长信息
            Call GetGirderBeamsType(m_doc, girderEle, dic3_ZZTmp, DIC2_All_ZZ, girderids, pro_value, isNewEvenrebar, dic_Solid, floorLevels, GangJinJF, CurveGirdeDs)
            rftemplist.AddRange(CurveGirdeDs)

            ' The key list holds the girder itself, the elements on the left and right of each of
            ' its entries, and any girder of this run that GetGirderBeamsType reported in
            ' CurveGirdeDs.
            Dim GriderToGirderSameKey As New List(Of ElementId)
            GriderToGirderSameKey.Add(girderids(LoopGirdCout))
            For tmp As Integer = 1 To dic3_ZZTmp.Count
                Dim ntmp As NewGriderInfo = dic3_ZZTmp(tmp)
                If Not ntmp.leftObj Is Nothing Then GriderToGirderSameKey.Add(ntmp.leftObj.element.Id)
                If Not ntmp.rightObj Is Nothing Then GriderToGirderSameKey.Add(ntmp.rightObj.element.Id)
            Next
            For k As Integer = 0 To girderids.Length - 1
                If CurveGirdeDs.Contains(girderids(k)) Then GriderToGirderSameKey.Add(girderids(k))
            Next
            Dim IsfindSameGroup As Boolean = False
            If LoopGirdCout = 0 Then
                IsfindSameGroup = True
                girderKeySort.AddRange(GriderToGirderSameKey)
            Else
                ' Keys are compared only with the ids gathered for the current group, so a girder
                ' that matches an earlier, closed group still opens a new one.
                For k As Integer = 0 To GriderToGirderSameKey.Count - 1
                    If girderKeySort.Contains(GriderToGirderSameKey(k)) Then
                        girderKeySort.AddRange(GriderToGirderSameKey)
                        IsfindSameGroup = True
                        Exit For
                    End If
                Next
            End If
            ' No shared id was found, so the group number advances and girderKeySort restarts from
            ' this girder's keys alone.
            If IsfindSameGroup = False Then
                tmpCoutOrder += 1
                girderKeySort.Clear()
                girderKeySort.AddRange(GriderToGirderSameKey)
            End If
            If Not dic_GID_Order_Num.ContainsKey(tmpCoutOrder) Then dic_GID_Order_Num.Add(tmpCoutOrder, New List(Of ElementId))
            dic_GID_Order_Num(tmpCoutOrder).Add(girderids(LoopGirdCout))
            dic_GID_DicMinorZZ.Add(girderids(LoopGirdCout), dic3_ZZTmp)
        Next
        ' Only the first group that contains the host is used; girders in the other groups are
        ' dropped from this arrangement.
        For Each pr In dic_GID_Order_Num
            If pr.Value.Contains(host.Id) Then
                For Each p In pr.Value
                    If dic_GID_DicMinorZZ.ContainsKey(p) Then
                        Dim tempdic3_17442 As Microsoft.VisualBasic.Collection = dic_GID_DicMinorZZ(p)
                        ' Girders with no entries are skipped in both lists, so listGrider and
                        ' listGriderEven stay aligned position by position.
                        If Not tempdic3_17442 Is Nothing And tempdic3_17442.Count > 0 Then
                            listGrider.Add(tempdic3_17442)
                            Dim newGriderOrder As New NewGriderInfo
                            newGriderOrder.ObjelementSet(m_doc.GetElement(p))
                            ' Each placeholder takes its line from the girder's first entry, and
                            ' this line is what the direction steps below work on.
                            newGriderOrder.Obj.lineObj = CType(tempdic3_17442(1), NewGriderInfo).Obj.lineObj
                            listGriderEven.Add(newGriderOrder)
                        End If
                    End If
                Next
                Exit For
            End If
        Next

        '获取每根梁左右方向值
        RebarPublicClass.GetMidLineCurve(listGriderEven)
        GetGirderLeftRightDirectionByOrder(1, listGriderEven)
        JudgeLeftRightObj(listGriderEven, listGrider, reColObj)

        Dim tmpCol As New Microsoft.VisualBasic.Collection
        ' Spans without their own right support are folded into the preceding entry, and the
        ' merged list is built in tmpCol.
        GetZhGriderKS(reColObj, tmpCol, m_doc)

        ' Each entry in tmpCol receives its total length and the right support taken over from its
        ' folded spans.
        GetGirderKSCol(tmpCol)
        reColObj = tmpCol
        '不用设置梁的左右有，直接获取左右梁进行建模
        GetEveryGirderData(m_doc, m_doc.Application, reColObj)
        GirderSort(reColObj)
        GriderSupportNothing(reColObj)


    End Sub

    ''' <summary>
    ''' 对梁进行左右端排序（Kd梁单独用函数获取、故而只排序普通梁）
    ''' </summary>
    ''' <param name="reColObj"></param>
    ''' <remarks></remarks>
    Public Shared Sub GirderSort(ByRef reColObj As Microsoft.VisualBasic.Collection)
        ' Each main entry is followed by its folded spans, so curves are compared in the same
        ' order in which they run along the beam.
        Dim listGirders As New List(Of NewGriderInfo)
        For Each [cobj] As NewGriderInfo In reColObj
            '先添加主梁信息
            listGirders.Add([cobj])
            '如果主梁包含次梁信息则将次梁信息也加入集合中
            If [cobj].ObjCol.Count > 0 Then
                For Each pcobj As NewGriderInfo In [cobj].ObjCol
                    listGirders.Add(pcobj)
                Next
            End If
        Next
        For i = 0 To listGirders.Count - 2
            Dim securveI = listGirders(i).GirderCurve
            Dim securveII = listGirders(i + 1).GirderCurve
            '判断第一个和第二个是否反向
            Dim mind1 As Double = securveI.GetEndPoint(1).DistanceTo(securveII.GetEndPoint(0))
            Dim mind2 As Double = securveI.GetEndPoint(1).DistanceTo(securveII.GetEndPoint(1))
            If mind1 > mind2 Then '反向
                listGirders(i + 1).GirderCurve = listGirders(i + 1).GirderCurve.CreateReversed
            End If
            '判断最后两个是否有在之前反向的
            Dim mind3 As Double = securveII.GetEndPoint(0).DistanceTo(securveI.GetEndPoint(0))
            Dim mind4 As Double = securveII.GetEndPoint(0).DistanceTo(securveI.GetEndPoint(1))
            If mind3 < mind4 Then '反向
                listGirders(i).GirderCurve = listGirders(i).GirderCurve.CreateReversed
            End If
        Next
    End Sub

    ''' <summary>
    ''' 归左处理，设置梁的左右支座依序
    ''' </summary>
    ''' <param name="reColObj"></param>
    ''' <remarks></remarks>
    Public Shared Sub GriderSupportNothing(ByRef reColObj As Microsoft.VisualBasic.Collection)
        ' Adjacent pairs are visited with 1-based indexes up to Count-1, so a collection of zero
        ' or one entry is left unchanged.
        For i As Integer = 1 To reColObj.Count - 1
            Dim ng_before As NewGriderInfo = reColObj(i)
            Dim ng_next As NewGriderInfo = reColObj(i + 1)
            ' A missing support is copied from the neighbour only when the neighbour has one; when
            ' both sides are set, or both are missing, the pair is left alone.
            If ng_before.rightObj IsNot Nothing AndAlso ng_next.leftObj Is Nothing Then
                ng_next.leftObjSet(ng_before.rightObj)
            End If
            If ng_before.rightObj Is Nothing AndAlso ng_next.leftObj IsNot Nothing Then
                ng_before.rightObjSet(ng_next.leftObj)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each entry's total length is its own line length plus the lengths of its folded spans, and
    ''' the last folded span supplies the right support.
    ''' </summary>
    Public Shared Function GetGirderKSCol(ByVal col As Collection) As Collection
        Dim newcol As New Collection()
        For i As Integer = 1 To col.Count
            Dim g As NewGriderInfo = col(i)
            g.ObjLength = g.Obj.lineObj.CalcLen()
            '处理联梁
            If g.ObjCol IsNot Nothing AndAlso g.ObjCol.Count > 0 Then
                For j As Integer = 1 To g.ObjCol.Count
                    Dim con As NewGriderInfo = g.ObjCol(j)
                    g.ObjLength += con.Obj.lineObj.CalcLen()
                    ' rightObjUnion values are joined with ";". For example, "" then "a" then "b"
                    ' gives "a;b", and lengths of 3000, 2000 and 1500 give 6500.
                    g.rightObjUnion = IIf(g.rightObjUnion.Equals(""), con.rightObjUnion, g.rightObjUnion & ";" & con.rightObjUnion)
                    g.rightObj = con.rightObj
                Next
            End If
            newcol.Add(g)
        Next
        Return newcol
    End Function
    ''' <summary>
    ''' An entry with no right support takes in the following entries that lack a left support, or
    ''' that share its left support, and stops at the first entry with both supports. For example,
    ''' [1 (no right), 2 (no left), 3 (both set)] becomes [1 with 2 in ObjCol, 3].
    ''' </summary>
    Private Shared Sub GetZhGriderKS(ByVal reColObj As Microsoft.VisualBasic.Collection, ByRef col As Collection, ByVal m_doc As Document)
        '从左往右 判断是否处理完了
        Dim ngi As New NewGriderInfo
        Dim ngi1 As New NewGriderInfo
        For i As Integer = 1 To reColObj.Count
            ngi = reColObj(i)
            If ngi.rightObj Is Nothing And i < reColObj.Count Then
                For ii As Integer = i + 1 To reColObj.Count
                    ngi1 = reColObj(ii)
                    If Not ngi1.leftObj Is Nothing AndAlso Not ngi1.rightObj Is Nothing Then Exit For
                    If ngi1.leftObj Is Nothing Then '第一次取 判断是否是悬挑主梁，是悬挑主梁 则退出
                        ngi.ObjCol.Add(ngi1)
                        ' Setting the loop variable to ii means the outer loop resumes after the
                        ' absorbed entry, so that entry is not added to col a second time.
                        i = ii
                    Else '判断中间的梁是否是双主梁
                        If Not ngi1.leftObj Is Nothing AndAlso Not ngi.leftObj Is Nothing AndAlso ngi1.leftObj.element.Id = ngi.leftObj.element.Id Then
                            ' A beam sharing this beam's left support is absorbed, and i is
                            ' advanced.
                            ngi.ObjCol.Add(ngi1)
                            i = ii
                        Else
                            Exit For
                        End If
                    End If
                Next
                ' The entry is added after its scan, so the spans it took in stay only inside its
                ' ObjCol.
                col.Add(ngi)
            Else
                col.Add(ngi)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Models are built from the first entry's element and isEdit, and each entry is then paired
    ''' with one model by position.
    ''' </summary>
    Public Shared Function GetGirderFKModels(ByVal reobj As Microsoft.VisualBasic.Collection, ByVal RfeleIdList As List(Of ElementId), ByVal isEdit As Integer) As ArrayList
        Dim GFKList As ArrayList = GirderFKModelClass.GetGriderKsAdd(reobj, CType(reobj(1), NewGriderInfo).Obj.element, isEdit)
        Dim wggzz As List(Of String)

        '根据搜索到需要排钢筋的梁获取所有加强筋

        wggzz = getdjxx(doc, RfeleIdList)

        '按照梁左右段方向排序后的固定配筋次序

        ''根据梁的方向获取加强筋的排序顺序
        Dim dmValue As String = RevitDBOClass.GetPropertyValue(CType(reobj(1), NewGriderInfo).Obj.element, "梁方向", doc)
        Dim isOder As Boolean = True
        ' For "纵向梁" the pairing is reversed. With 3 entries, entry 1 takes model index 2, entry 2
        ' takes index 1 and entry 3 takes index 0; otherwise entry i takes index i-1.
        If dmValue = "纵向梁" Then
            isOder = False
        End If
        If Not isOder Then
            For i As Integer = 1 To reobj.Count
                Dim GFK As DataStructureLib.GirderFKModel = GFKList(reobj.Count - i)
                AddDJdata(reobj(i), wggzz, GFK)
            Next
        Else
            For i As Integer = 1 To reobj.Count
                Dim GFK As DataStructureLib.GirderFKModel = GFKList(i - 1)
                AddDJdata(reobj(i), wggzz, GFK)
            Next
        End If
        Return GFKList
    End Function
    ''' <summary>
    ''' Builds the semicolon-separated text lists for one span from the djxx entries whose beams
    ''' cross the span's centre line, then writes them into GFK.
    ''' </summary>
    Private Shared Sub AddDJdata(ByVal ngi As NewGriderInfo, ByVal djxx As List(Of String), ByRef GFK As DataStructureLib.GirderFKModel)

        Dim girderEle As Element = ngi.Obj.element

        ' A Nothing list leaves GFK untouched, and UpdateFkData is not called.
        If djxx Is Nothing Then Return
        Dim gztc As Double = 0
        Dim gztcc As Double = 0
        Dim X2 As Double = 0
        ' Only gztc is read from the host height here; gztcc is overwritten for each crossing beam
        ' further down.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(doc, girderEle, gztc, gztcc, Nothing)
        Dim sx = RevitDBOClass.GetPropertyValue(girderEle, "梁方向", doc)
        Dim contxt As String = ""
        Dim additionhoop As String = "" '附加箍筋
        Dim hangsteel As String = "" '吊筋
        Dim Secondwidth As String = "" '第二道筋加密宽度
        Dim minorSolid As CadLib.GraphicsBlock = ngi.Obj.lineObj
        ' When the line length already equals ObjLength, the span has no folded parts and its line
        ' is used as it is.
        If minorSolid.CalcLen = ngi.ObjLength Then

        ElseIf TypeOf minorSolid Is PolyLineBlock Then
            Dim pr As New PointDouble
            Dim [on] As New PointDouble
            minorSolid.GetBegEndPoint(pr, [on])
            Dim asLeft As New PointDouble
            Dim asRight As New PointDouble
            RebarGeometry.GetLocationLeftAndRight(pr, [on], asLeft, asRight)
            ' The right end is moved outward by the folded length, so the rebuilt straight line
            ' covers the whole merged span.
            asRight = GraphicsMathLib.ComponentMath.GetExtendPt(asLeft, asRight, ngi.ObjLength - minorSolid.CalcLen)
            minorSolid = LayerObjectClass.ConstructGraphy(asLeft, asRight)
        ElseIf TypeOf minorSolid Is ArcBlock Then
            '需要判断是正方向的弧还是负方向的弧
            Dim PtLoc = ComponentMath.GetOriginPtByMbr(minorSolid.DblMbr)
            Dim Radius = ComponentMath.GetRadiusByMbr(minorSolid.DblMbr)
            ' Angles are mirrored through 360; for example, StartAng 30 and EndAng 90 become 270
            ' to 330.
            Dim ssang = 360 - CType(minorSolid, CadLib.ArcBlock).EndAng
            Dim esang = 360 - CType(minorSolid, CadLib.ArcBlock).StartAng
            ' The extra length is turned into degrees by dividing it by 2·iPI·Radius and
            ' multiplying by 360.
            Dim sweepangle = (ngi.ObjLength - minorSolid.CalcLen) / (ComponentMath.iPI * Radius * 2) * 360

            ' Adding 360 makes the range increase; the sweep is then taken off the start angle, so
            ' a sweep of 20 turns 270..330 into 250..330.
            If ssang > esang Then
                esang += 360
            End If
            ssang = ssang - sweepangle
            minorSolid = LayerObjectClass.ConstructGraphy(PtLoc, Radius, ssang, esang)
        End If

        Dim list_midgir2_object_id As New List(Of Integer)
        '主梁中线
        Dim secur = GetCurveLineOrArc_Obj(minorSolid, 0)
        For i As Integer = 0 To djxx.Count - 1
            ' Empty items, such as those left by a trailing ";", are skipped.
            If String.IsNullOrEmpty(djxx(i)) Then Continue For
            Dim sz = Split(djxx(i), ";")
            Dim Mid2_object_id As String
            ' A two-part item gives the element id first and a group id second; any other item
            ' gives the element id in part 1 and its texts in parts 2 and 3.
            If sz.Length = 2 Then
                Mid2_object_id = sz(0)
            Else
                Mid2_object_id = sz(1)
            End If
            If Mid2_object_id = "" Then Continue For
            Dim Mid2_Element = doc.GetElement(New ElementId(CInt(Mid2_object_id)))
            If Mid2_Element Is Nothing Then Continue For

            ' gztcc and X2 now come from the crossing beam. X2 sets how far both curves are
            ' extended, and gztcc feeds Secondwidth.
            ElevationLib.MemoryProperDataClass.GetGriderHeight(doc, Mid2_Element, gztcc, X2, Nothing)
            Dim midgir2_minorSolid = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, doc.Application, Mid2_Element)
            Dim locationlineStartPoint_minor2 As New PointDouble, locationlineEndPoint_minor2 As New PointDouble
            midgir2_minorSolid.GetBegEndPoint(locationlineStartPoint_minor2, locationlineEndPoint_minor2)

            ' Points are divided by Fit, the same scale GetCurveLineOrArc_Obj uses for lines.
            Dim locationStartPoint_minor2 As New XYZ(locationlineStartPoint_minor2.X / ComponentMath.Fit, locationlineStartPoint_minor2.Y / ComponentMath.Fit, 0)
            Dim locationEndPoint_minor2 As New XYZ(locationlineEndPoint_minor2.X / ComponentMath.Fit, locationlineEndPoint_minor2.Y / ComponentMath.Fit, 0)
            Dim locationline_minor2 = Line.CreateBound(locationStartPoint_minor2, locationEndPoint_minor2)

            Dim seccur As Curve = GeometryOperation.ExtendCurve(secur, X2 / ComponentMath.Fit, 2, -9999)
            locationline_minor2 = GeometryOperation.ExtendCurve(locationline_minor2, X2 / ComponentMath.Fit, 2, -9999)

            Dim intersum = New IntersectionResultArray

            seccur.Intersect(locationline_minor2, intersum)

            ' Text is collected only when Intersect leaves a result array.
            If Not intersum Is Nothing Then

                If sz.Length = 2 Then
                    Dim Elem As Element = doc.GetElement(New ElementId(CInt(sz(1))))
                    ' Only a group element supplies the text; any other element for that id skips
                    ' this item.
                    If TypeOf Elem Is Group = False Then Continue For
                    Dim groutp As Group = CType(Elem, Group)

                    If groutp Is Nothing Then Continue For
                    Dim GroupList As List(Of ElementId) = groutp.GetMemberIds.ToList
                    If GroupList.Count = 0 Then Continue For

                    Dim Text_Name As String = ""
                    ' When a group holds several text notes, the text of the last one found is
                    ' used.
                    For Each elid In GroupList
                        Dim Elem_Text = doc.GetElement(elid)
                        If Elem_Text.GetType.ToString.Contains("TextNote") Then
                            Dim TextNoteobj As TextNote = doc.GetElement(elid)
                            Text_Name = TextNoteobj.Text
                        End If
                    Next
                    ' The text before the first "-" goes to contxt and the trimmed text after it
                    ' goes to hangsteel.
                    Dim szname = Split(Text_Name, "-")
                    contxt &= szname(0) & ";"
                    hangsteel &= szname(1).Trim & ";"
                    ' Text is appended for every matching item, but each crossing element adds to
                    ' Secondwidth only once.
                    If list_midgir2_object_id.Contains(Mid2_object_id) Then
                        Continue For
                    End If
                    list_midgir2_object_id.Add(Mid2_object_id)

                Else
                    contxt &= sz(2) & ";"
                    hangsteel &= sz(3).Trim & ";"
                    If list_midgir2_object_id.Contains(Mid2_object_id) Then
                        Continue For
                    End If
                    list_midgir2_object_id.Add(Mid2_object_id)
                End If

                ' The crossing beam's gztcc is rounded to 2 decimals before it is added.
                Secondwidth &= Math.Round(gztcc, 2) & ";"
            End If
        Next
        ' Additionhoop receives the hangsteel list and Hangsteel receives the contxt list;
        ' trailing ";" is removed before UpdateFkData stores the model.
        GFK.Additionhoop = hangsteel.TrimEnd(";")
        GFK.Hangsteel = contxt.TrimEnd(";")
        GFK.Secondwidth = Secondwidth.TrimEnd(";")
        GirderFKModelClass.UpdateFkData(GFK)
    End Sub
    ''' <summary>
    ''' An arc becomes a three-point Revit arc through its ends and middle point, with coordinates
    ''' converted by Unit.CovertToYC; any other block becomes a line whose points are divided by
    ''' Fit. Both are placed at the given height.
    ''' </summary>
    Private Shared Function GetCurveLineOrArc_Obj(ByVal obj As CadLib.GraphicsBlock, ByVal height As Double) As Curve
        Dim curve1 As Curve = Nothing
        If TypeOf obj Is ArcBlock Then
            Dim mid_pt As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj)

            Dim p1 As New PointDouble
            Dim p2 As New PointDouble
            obj.GetBegEndPoint(p1, p2)
            Dim XYZ_S = New XYZ(Unit.CovertToYC(p1.X), Unit.CovertToYC(p1.Y), height)
            Dim XYZ_E = New XYZ(Unit.CovertToYC(p2.X), Unit.CovertToYC(p2.Y), height)
            Dim xyz_L = New XYZ(Unit.CovertToYC(mid_pt.X), Unit.CovertToYC(mid_pt.Y), height)
            curve1 = Arc.Create(XYZ_S, XYZ_E, xyz_L)

        Else

            Dim p1 As New PointDouble
            Dim p2 As New PointDouble
            obj.GetBegEndPoint(p1, p2)
            Dim XYZ_S = New XYZ(p1.X / ComponentMath.Fit, p1.Y / ComponentMath.Fit, height)
            Dim XYZ_E = New XYZ(p2.X / ComponentMath.Fit, p2.Y / ComponentMath.Fit, height)

            curve1 = CreateDetailElement.CreateLine(XYZ_S, XYZ_E)
        End If
        Return curve1
    End Function

    ''' <summary>
    ''' Each element's "梁段顶加强筋" value is split on ";", and the pooled items are de-duplicated, so an
    ''' item shared by several beams appears once.
    ''' </summary>
    Private Shared Function getdjxx(ByVal doc As Document, ByVal eleids As List(Of ElementId)) As List(Of String)
        Dim djxxeleids As New List(Of ElementId)
        Dim eles As New List(Of Element)
        For Each e As ElementId In eleids
            eles.Add(doc.GetElement(e))
        Next
        Dim mdjxx As New List(Of String)
        For Each e As Element In eles
            Dim djval As String = RevitDBOClass.GetPropertyValue(e, "梁段顶加强筋", doc)
            ' Elements with an empty value add nothing.
            If Not djval = "" Then
                mdjxx.AddRange(Split(djval, ";").ToList)
            End If
        Next
        Return mdjxx.Distinct.ToList
    End Function

    ''' <summary>
    ''' Each host's entries from getGirderBeamsTypeDj are appended in host order, so reColObj keeps
    ''' the order of hostList.
    ''' </summary>
    Public Shared Sub GetKDGirdersDj(ByVal doc As Document, ByVal app As Application, ByVal hostList As List(Of Element), ByVal eleIdList As List(Of ElementId), ByRef reColObj As Microsoft.VisualBasic.Collection)
        ' When hostList is Nothing, reColObj keeps whatever the caller passed in.
        If hostList Is Nothing Then Return
        reColObj = New Microsoft.VisualBasic.Collection

        For j As Integer = 0 To hostList.Count - 1
            Dim host = hostList(j)
            Dim Dic_1 As Microsoft.VisualBasic.Collection = Nothing

            '根据加强筋获取当前梁的偏板边长信息
            Call getGirderBeamsTypeDj(doc, app, host, Dic_1, eleIdList)

            ' A host for which getGirderBeamsTypeDj leaves Dic_1 as Nothing adds no entries.
            If Not Dic_1 Is Nothing Then
                For i As Integer = 1 To Dic_1.Count
                    reColObj.Add(Dic_1(i))
                Next
            End If

        Next

    End Sub
End Class
