' Runs the commands of a section-type form inside Revit's external event. Before the event is
' raised, the caller sets m_Command and the matching argument field. Execute picks the handler by
' name and always refreshes the property panel afterwards. Section types are FloorType elements
' whose "构件类型" property is "施工段", and they are ordered by their "顺序号" property. UpdateTypeGrid
' rebuilds the grid and m_TypeIdColl from that order, and the m_SelectTypeId/m_ChangeType
' selection drives drawing, copying and editing. Instances are made as foundation slabs from
' grid-line loops, or placed by Revit and then raised 100 mm through Idling/DocumentChanged
' handlers.
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraEditors.Controls
Imports RevitLibIxreVik
Imports RevitCXConversionLib
Imports SqlDbOperating
Imports ComFunc = ComponentFunctionLib.ComponentFunctionClass
Public Class SectionPro
    Implements IExternalEventHandler
    Public spf As SectionProJectFrm
    ''' <summary>
    ''' uidoc
    ''' </summary>
    Public m_app As UIApplication
    ''' <summary>
    ''' doc
    ''' </summary>
    Public m_doc As Document
    ''' <summary>
    ''' 顶棚类型id
    ''' </summary>
    Public m_TypeIdColl As Collection
    Public SPDlist As New List(Of SectionProjectData)
    ''' <summary>
    ''' 重命名使用
    ''' </summary>
    Public m_oldValue As String = ""
    ''' <summary>
    ''' Id of the type selected in the grid. Nothing means no selection, and the draw commands stop
    ''' with a message in that case. BtnCopy points it at the new copy.
    ''' </summary>
    Public m_SelectTypeId As ElementId
    ''' <summary>
    ''' Type that Pgc_CellValueChanged writes to. Every place that sets it from the grid sets it
    ''' equal to m_SelectTypeId.
    ''' </summary>
    Public m_ChangeType As ElementId
    ''' <summary>
    ''' When True, selecting a type also loads its properties into the property grid.
    ''' </summary>
    Public m_bShowProperty As Boolean = True
    ''' <summary>
    ''' While False, Dgv_CellValueChanged ignores every change. Refresh code clears it so that its
    ''' own cell writes are not treated as user renames.
    ''' </summary>
    Public m_bCellValueChangedMsg As Boolean = False '是否弹窗重名重命名失败提示
    ''' <summary>
    ''' Command name read by Execute. A name with no matching case runs nothing, but the property
    ''' refresh still happens.
    ''' </summary>
    Public m_Command As String = ""
    Public SelectionChangedValue As EventArgs
    ''' <summary>
    ''' Event arguments kept for the next Execute call, because the handlers run later inside
    ''' Revit's API context and not in the UI event itself.
    ''' </summary>
    Public Dgv_CellValueChangedValue As DataGridViewCellEventArgs
    Public Pgc_CellValueChangedValue As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs
    Public RepositoryItemButtonEdit2_ButtonClickValue As ButtonPressedEventArgs
    ''' <summary>
    ''' Armed by DocumentChangedForSomething and checked by IdlingHandler, so new instances are
    ''' adjusted only after placement has changed the document.
    ''' </summary>
    Public IdleFlag As Boolean = False
    ''' <summary>
    ''' The document is read again on each call, so commands always work on the document that is
    ''' active when the event runs. ReadOtherProperty runs after every command and returns at once
    ''' when no type is selected.
    ''' </summary>
    Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        m_doc = app.ActiveUIDocument.Document '文档对象
        m_app = app

        Select Case m_Command
            Case "BtnAdd"
                BtnAdd()
            Case "BtnDel"
                BtnDel()
            Case "BtnCopy"
                BtnCopy()
            Case "SelectionChanged"
                SelectionChanged()
            Case "BtnDraw"
                BtnDraw()
            Case "Dgv_CellValueChanged"
                Dgv_CellValueChanged(Dgv_CellValueChangedValue)
            Case "BtnSet"
                BtnSet()
            Case "Pgc_CellValueChanged"
                Pgc_CellValueChanged(Pgc_CellValueChangedValue)
            Case "RepositoryItemButtonEdit2_ButtonClick"
                RepositoryItemButtonEdit2_ButtonClick(RepositoryItemButtonEdit2_ButtonClickValue)
            Case "BtnUp"
                BtnUp()
            Case "BtnDown"
                BtnDown()
            Case "UpdateTypeGrid"
                UpdateTypeGrid()
            Case "BtnPickAxe"
                BtnPickAxe()
            Case "BtnSelectAxe"
                BtnSelectAxe()
        End Select
        ReadOtherProperty()

    End Sub
    ''' <summary>
    ''' 选轴线创建施工段
    ''' </summary>
    Sub BtnSelectAxe()
        ' Creates sections from curve loops chosen in SelectAxeFrm, which lists closed grid areas
        ' for the active plan view.
        If m_SelectTypeId Is Nothing Then
            MsgBox("请先选择一种类型再进行绘制", vbOKOnly, "提示")
            Exit Sub
        End If
        Dim SelectType As ElementType = m_doc.GetElement(m_SelectTypeId)
        '检查当前视图平面
        Dim checkViewPlan As Boolean
        checkViewPlan = ComFunc.CheckViewPlan(m_app, m_app.ActiveUIDocument.Document)
        If checkViewPlan = False Then
            Exit Sub
        End If

        Dim saf As New SelectAxeFrm
        saf.init(m_doc)

        If saf.ShowDialog() = DialogResult.OK Then
            Dim tran As Transaction
            ' One transaction covers all loops. Because it is committed in Finally, loops already
            ' built are kept even if a later loop throws.
            tran = New Transaction(m_doc, "NewCeiliing")
            tran.Start()
            Dim cat As Category = Category.GetCategory(m_doc, BuiltInCategory.OST_StructuralFoundation)
            ' Turning on structural-foundation visibility is best effort, and a failure is
            ' ignored.
            Try
                Dim activeView As Autodesk.Revit.DB.View = m_doc.ActiveView
                RevitVersionClass.SetVisibility(activeView, cat, True)
            Catch ex As Exception
            End Try
            Try
                Dim allEle As New List(Of Element)

                For Each curvearr As CurveArray In saf.list
                    Dim oldValue As Double = saf.m_oldValue
                    ' Each loop is first extended by saf.m_oldValue through GetExtendCurveArray.
                    curvearr = TransformGraphy.GetExtendCurveArray(curvearr, oldValue)
                    '扣减已存在施工段
                    Dim zsds As IList(Of Element)
                    ' Existing sections are fetched again for each loop, after any deletions made
                    ' for the previous loop.
                    zsds = GetRevitElementClass.GetElementByClassName(m_doc, "施工段")

                    If zsds IsNot Nothing AndAlso zsds.Count > 0 Then
                        Dim ints As New List(Of ElementId)

                        ' The loop is extruded 3000 units up and 3000 down. An existing section
                        ' counts as overlapping when its intersection with either extrusion holds
                        ' more than 90% of its first solid's volume. For example, a 10-unit solid
                        ' sharing 9.5 is marked, while one sharing 8 is not. A failed Boolean
                        ' operation leaves it unmarked.
                        Dim upSolid = GeometryClass.CreateSolidFormCurveArr(m_doc, curvearr, 3000, New XYZ(0, 0, 1))
                        Dim downSolid = GeometryClass.CreateSolidFormCurveArr(m_doc, curvearr, 3000, New XYZ(0, 0, -1))

                        For Each zsb In zsds
                            Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(m_doc, zsb)
                            If solids.Count > 0 Then
                                Dim booensol As Solid = Nothing
                                Try

                                    booensol = BooleanOperationsUtils.ExecuteBooleanOperation(solids(0), upSolid, BooleanOperationsType.Intersect)
                                Catch ex As Exception
                                End Try
                                If booensol IsNot Nothing AndAlso booensol.Volume > solids(0).Volume * 0.9 Then
                                    ints.Add(zsb.Id)
                                Else
                                    Try
                                        booensol = BooleanOperationsUtils.ExecuteBooleanOperation(solids(0), downSolid, BooleanOperationsType.Intersect)
                                    Catch ex As Exception
                                    End Try
                                    If booensol IsNot Nothing AndAlso booensol.Volume > solids(0).Volume * 0.9 Then
                                        ints.Add(zsb.Id)
                                    End If
                                End If
                            End If
                        Next

                        If ints.Count > 0 Then
                            ' The user confirms deletion once per loop, and all overlaps found for
                            ' that loop are deleted together.
                            Dim r = MsgBox("是否删除重叠施工段？", MsgBoxStyle.YesNo, "提示")
                            If r = vbYes Then
                                m_doc.Delete(ints)
                            End If
                        End If

                    End If

                    Dim newObj As Floor = Nothing
                    ' The slab is placed on the level of the active view with a normal of -Z,
                    ' unlike the +Z used by BtnPickAxe.
                    newObj = RevitVersionClass.NewFoundationSlab(m_doc, curvearr, CType(SelectType, FloorType), m_doc.ActiveView.GenLevel, False, New XYZ(0, 0, -1))

                    If newObj IsNot Nothing AndAlso newObj.IsValidObject Then
                        allEle.Add(newObj)
                    End If

                Next
            Catch ex As Exception
                ' An exception shows its message and stack and skips the remaining loops, but the
                ' transaction still commits what was made.
                MessageBox.Show(ex.Message.ToString + vbCrLf + ex.StackTrace.ToString)
            Finally
                tran.Commit()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 拾取轴线创建施工段
    ''' </summary>
    Sub BtnPickAxe()
        ' Lets the user pick grid lines, finds closed areas among them in a 2D CAD model, and
        ' builds one section per area.
        If m_SelectTypeId Is Nothing Then
            MsgBox("请先选择一种类型再进行绘制", vbOKOnly, "提示")
            Exit Sub
        End If
        Dim SelectType As ElementType = m_doc.GetElement(m_SelectTypeId)
        '检查当前视图平面
        Dim checkViewPlan As Boolean
        checkViewPlan = ComFunc.CheckViewPlan(m_app, m_app.ActiveUIDocument.Document)
        If checkViewPlan = False Then
            Exit Sub
        End If
        ' The elevation of the view's level sets the Z of every rebuilt boundary curve.
        Dim val As Level = m_doc.ActiveView.GenLevel


        Dim SelectionElem As IList(Of Reference) = Nothing
        Dim gridlist As New List(Of Curve)
        Dim CurveArrList As New List(Of CurveArray)

        Try
            ' Cancelling the pick throws an exception, which ends the command quietly.
            SelectionElem = m_app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New AxeSelectFilter, "选择轴线")
        Catch ex As Exception
            Exit Sub
        End Try
        For Each r As Reference In SelectionElem
            Dim ele As Element = m_doc.GetElement(r.ElementId)
            ' Only elements of exactly type Grid are kept, and curves of near-zero length (0.0001
            ' ft or less) are dropped.
            If ele.GetType() Is GetType(Grid) Then
                Dim nline As Grid = DirectCast(ele, Grid)
                Dim currentLine As Curve = nline.Curve
                If currentLine IsNot Nothing AndAlso currentLine.Length > 0.0001 Then
                    gridlist.Add(currentLine)
                End If
            End If
        Next
        '画图，并控制闭合范围
        Dim libmapurl As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\Data\Default\"

        ' Grid curves are converted from feet to millimetres (×304.8) and drawn into the block set
        ' of frame FNO. For example, X = 10 ft becomes 3048.
        Dim cadcore As New CadLib.CadCore
        Dim FNO As Integer = cadcore.GetRealFno(1, 99)
        Dim dataIO As New GraphicsMathLib.GraphicsBlockDataClass
        If gridlist IsNot Nothing AndAlso gridlist.Count <> 0 Then
            For Each baseCurve In gridlist
                If TypeOf baseCurve Is Arc Then


                    Dim arc As Arc = CType(baseCurve, Arc)
                    Dim center As New CadLib.PointDouble(arc.Center.X * 304.8, arc.Center.Y * 304.8)
                    Dim Radii As Double = arc.Radius * 304.8
                    Dim veclen As Double = 0
                    Dim angle As Double = 0
                    Dim angleValue As Double = Math.Abs(arc.GetEndParameter(0) - arc.GetEndParameter(1)) * 180 / Math.PI

                    ' TransAngle fills veclen and angle for the arc, and both go to
                    ' ConstructGraphy1 with the centre and radius.
                    TransformGraphy.TransAngle(arc, veclen, angle)

                    Dim ablock As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(center, Radii, veclen, angle)
                    dataIO.DrawObj(ablock, FNO)

                ElseIf TypeOf baseCurve Is Line Then
                    Dim line As Line = CType(baseCurve, Line)
                    Dim stp As New CadLib.PointDouble(line.GetEndPoint(0).X * 304.8, line.GetEndPoint(0).Y * 304.8)
                    Dim endp As New CadLib.PointDouble(line.GetEndPoint(1).X * 304.8, line.GetEndPoint(1).Y * 304.8)
                    Dim lineblock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(stp, endp)
                    dataIO.DrawObj(lineblock, FNO)
                End If
            Next
        End If

        ' GetMaxCloseArea returns in ClosePS one boundary per closed area found. If none is found,
        ' the user is told and no transaction starts.
        Dim cloLS As New GraphicsMathLib.CloseClassNew()
        Dim ClosePS() As Collection = Nothing

        Dim strmbr() As Collection = Nothing

        cloLS.SetData(dataIO.Tkeylist, dataIO.BlockInfoDic)
        cloLS.GetMaxCloseArea(ClosePS, strmbr)

        If ClosePS Is Nothing OrElse ClosePS.Count = 0 Then
            MsgBox("选择的轴号线未能组成闭合区间，请重新选择！", vbOKOnly, "提示")
            Exit Sub
        End If
        ' Each area's blocks are turned back into Revit curves, divided by 304.8 and lifted to the
        ' level elevation plus 100 mm (about 0.328 ft).
        For i As Integer = 0 To ClosePS.Count - 1
            Dim spolyLineBlock2 As New CadLib.UnionBlock()
            Dim spolylinedata As New CadLib.UnionBlock()
            cloLS.UnionPsToUnion(ClosePS(i), spolyLineBlock2)

            Dim cloudlinelist As New List(Of Curve)

            Dim curvearr1 As New CurveArray
            ' The block list of the union is indexed from 1, so the loop runs from 1 to Count.
            For j As Integer = 1 To spolyLineBlock2.data.Count
                Dim bl As CadLib.GraphicsBlock = spolyLineBlock2.data(j)

                Dim p1 As New CadLib.PointDouble()
                Dim p2 As New CadLib.PointDouble()
                If TypeOf bl Is CadLib.PolyLineBlock Then
                    bl.GetBegEndPoint(p1, p2)
                    Dim xyz1 = New XYZ(p1.X / 304.8, p1.Y / 304.8, val.Elevation + 100 / 304.8)
                    Dim xyz2 = New XYZ(p2.X / 304.8, p2.Y / 304.8, val.Elevation + 100 / 304.8)
                    curvearr1.Append(GeometryClass.CreateLine(xyz1, xyz2))
                ElseIf TypeOf bl Is CadLib.ArcBlock Then
                    Dim ab = CType(bl, CadLib.ArcBlock)
                    Dim Radii As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(ab.DblMbr) / 304.8
                    Dim center As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(ab.DblMbr)
                    ' Arcs whose sweep (EndAng - StartAng) is over 180 degrees get direction -1.
                    ' For example, 30 to 250 degrees is a 220-degree sweep, so dir is -1.
                    Dim dir As Integer = 1
                    If ab.EndAng - ab.StartAng > 180.0 Then
                        dir = -1
                    End If
                    bl.GetBegEndPoint(p1, p2)
                    Dim xyz1 = New XYZ(p1.X / 304.8, p1.Y / 304.8, val.Elevation + 100 / 304.8)
                    Dim xyz2 = New XYZ(p2.X / 304.8, p2.Y / 304.8, val.Elevation + 100 / 304.8)
                    curvearr1.Append(GeometryClass.CreateArc(New XYZ(center.X / 304.8, center.Y / 304.8, 0), Radii, xyz1, xyz2, dir))
                End If
            Next
            ' OrderLines puts the segments into loop order before the loop is stored.
            CurveArrList.Add(GeometryClass.OrderLines(curvearr1))
        Next

        ' All loops are built before the transaction starts. Each loop's failure is swallowed, so
        ' the other loops still create their slabs.
        Dim tran As Transaction
        tran = New Transaction(m_doc, "NewCeiliing")
        tran.Start()
        Dim cat As Category = Category.GetCategory(m_doc, BuiltInCategory.OST_StructuralFoundation)
        Try
            Dim activeView As Autodesk.Revit.DB.View = m_doc.ActiveView
            RevitVersionClass.SetVisibility(activeView, cat, True)
        Catch ex As Exception
        End Try
        Dim allEle As New List(Of Element)
        For Each curvearr1 As CurveArray In CurveArrList
            Try
                '扣减已存在施工段
                Dim zsds As IList(Of Element)
                zsds = GetRevitElementClass.GetElementByClassName(m_doc, "施工段")

                If zsds IsNot Nothing AndAlso zsds.Count > 0 Then
                    Dim ints As New List(Of ElementId)

                    Dim upSolid = GeometryClass.CreateSolidFormCurveArr(m_doc, curvearr1, 3000, New XYZ(0, 0, 1))
                    Dim downSolid = GeometryClass.CreateSolidFormCurveArr(m_doc, curvearr1, 3000, New XYZ(0, 0, -1))

                    For Each zsb In zsds
                        Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(m_doc, zsb)
                        If solids.Count > 0 Then
                            Dim booensol As Solid = Nothing
                            Try

                                booensol = BooleanOperationsUtils.ExecuteBooleanOperation(solids(0), upSolid, BooleanOperationsType.Intersect)
                            Catch ex As Exception
                            End Try
                            If booensol IsNot Nothing AndAlso booensol.Volume > solids(0).Volume * 0.9 Then
                                ints.Add(zsb.Id)
                            Else
                                Try
                                    booensol = BooleanOperationsUtils.ExecuteBooleanOperation(solids(0), downSolid, BooleanOperationsType.Intersect)
                                Catch ex As Exception
                                End Try
                                If booensol IsNot Nothing AndAlso booensol.Volume > solids(0).Volume * 0.9 Then
                                    ints.Add(zsb.Id)
                                End If
                            End If
                        End If
                    Next

                    If ints.Count > 0 Then
                        Dim r = MsgBox("是否删除重叠施工段？", MsgBoxStyle.YesNo, "提示")
                        If r = vbYes Then
                            m_doc.Delete(ints)
                        End If
                    End If

                End If

                Dim newObj As Floor = Nothing
                ' The slab normal here is +Z.
                newObj = RevitVersionClass.NewFoundationSlab(m_doc, curvearr1, CType(SelectType, FloorType), m_doc.ActiveView.GenLevel, False, XYZ.BasisZ)

                If newObj IsNot Nothing AndAlso newObj.IsValidObject Then
                    allEle.Add(newObj)
                End If

            Catch ex As Exception
            End Try
        Next
        tran.Commit()
    End Sub

    ''' <summary>
    ''' 获取顶棚类型
    ''' </summary>
    Public Sub UpdateTypeGrid()
        ' Rebuilds the type grid and m_TypeIdColl from GetZsType's order, renumbers "顺序号" and
        ' restores or defaults the selection.
        m_bCellValueChangedMsg = False
        spf.TypeGrid.Rows.Clear()
        ' m_TypeIdColl holds type ids keyed by type name. Contains tests the name key, so only the
        ' first type with a given name gets a row.
        m_TypeIdColl.Clear()
        Dim elements As List(Of Element) = Nothing

        elements = GetZsType()

        ' The transaction lets each type's order be rewritten to its position plus one, which
        ' closes gaps. For example, stored orders 2, 5, 9 become 1, 2, 3.
        Dim tran As New Transaction(m_doc, "sort")
        tran.Start()

        For i As Integer = 0 To elements.Count - 1
            If m_TypeIdColl.Contains(elements(i).Name) Then
                Continue For
            Else

                RevitDBOClass.SetPropertyValue(elements(i), "顺序号", (i + 1).ToString, m_doc)
                ' A skipped name leaves fewer rows than i, so the new row goes at the end.
                Dim row_i As Integer = spf.TypeGrid.Rows.Count
                spf.TypeGrid.Rows.Insert(row_i)
                spf.TypeGrid.Rows(row_i).Cells(0).Value = elements(i).Id.ToString
                spf.TypeGrid.Rows(row_i).Cells(1).Value = elements(i).Name
                m_TypeIdColl.Add(elements(i).Id, elements(i).Name)
            End If
        Next
        m_bCellValueChangedMsg = True
        tran.Commit()

        ' Reselects the previous type if its id is still in column 0. Return skips the default
        ' selection below.
        If m_SelectTypeId IsNot Nothing AndAlso spf.TypeGrid.Rows.Count <> 0 Then
            For i As Integer = 0 To spf.TypeGrid.Rows.Count - 1
                If m_SelectTypeId.IntegerValue = CType(spf.TypeGrid.Rows(i).Cells(0).Value, Integer) Then
                    spf.TypeGrid.ClearSelection()
                    spf.TypeGrid.Rows(i).Selected = True
                    m_ChangeType = m_SelectTypeId
                    Return
                End If
            Next
        End If
        ' With no selection (or id -1), the first row becomes selected. A non-empty id that is no
        ' longer in the grid stays as it is.
        If (m_SelectTypeId Is Nothing OrElse m_SelectTypeId.IntegerValue() = -1) AndAlso spf.TypeGrid.Rows.Count <> 0 Then
            m_SelectTypeId = New ElementId(CType(spf.TypeGrid.Rows(0).Cells(0).Value, Integer))
            spf.TypeGrid.ClearSelection()
            spf.TypeGrid.Rows(0).Selected = True
            m_ChangeType = m_SelectTypeId
            If m_bShowProperty Then
                ReadOtherProperty()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing when the document has no FloorType at all, and otherwise the section types
    ''' sorted by "顺序号".
    ''' </summary>
    Private Function GetZsType() As List(Of Element)
        Dim categoryFilterName As String = "施工段"

        Dim filteredElements As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FloorType)).ToElements()
        If filteredElements.Count = 0 Then
            Return Nothing
        End If

        '顺序号排序
        Dim names = filteredElements.Where(Function(element) categoryFilterName.Equals(RevitDBOClass.GetPropertyValue(element, "构件类型", m_doc))).Select(Function(element) element)
        Dim elements As New List(Of Element)
        ' Sorts by looking up the order numbers 1 to 100 as strings and stops once every type is
        ' placed. Types with an order such as "0", "101" or "05" are never returned, and types
        ' that share a number are all returned together.
        For i As Integer = 1 To 100
            If elements.Count = names.Count Then Exit For
            For Each name As Element In names
                If RevitDBOClass.GetPropertyValue(name, "顺序号", m_doc) = i.ToString Then
                    elements.Add(name)

                End If
            Next
        Next
        Return elements
    End Function
    ''' <summary>
    ''' Creates a new section type linked to all floor numbers and appends it to the end of the
    ''' order.
    ''' </summary>
    Private Sub BtnAdd()
        Dim levs As New List(Of Level)
        Dim flno = RevitDBOClass.Get_Revit_AllFloorNumber(m_doc)
        Dim flnolist As New List(Of String)
        If (flno IsNot Nothing AndAlso flno.Count > 0) Then
            levs = RevitFloorClass.GetFloorLevels(m_doc)
        End If

        If levs.Count > 0 Then
            For i As Integer = 0 To levs.Count - 1
                ' The last level in the list is skipped.
                If i = levs.Count - 1 Then Exit For
                Dim lev As Level = levs(i)
                Dim flname As String = RevitDBOClass.GetPropertyValue(lev, "楼层编号", m_doc)
                ' A floor number is kept only if it contains neither "层" nor "第", because only
                ' then does the stripped text equal the original. For example, "3" is kept and
                ' "第3层" is dropped.
                Dim f1 As String() = Split(flname, "层")

                Dim f2 = f1(0).Replace("第", "")
                If f2 = flname Then
                    flnolist.Add(flname)
                End If
            Next
        End If
        Dim floornum As String = ""
        ' Joins the kept numbers with commas, for example "1,2,3".
        For i As Integer = 0 To flnolist.Count - 1
            If i = flnolist.Count - 1 Then
                floornum = floornum + flnolist(i)
            Else
                floornum = floornum + flnolist(i) + ","
            End If
        Next

        Dim tran As New Transaction(m_doc, "NewType")
        tran.Start()
        ' The new type is named "施工段" and is given 1/304.8 ft, which is 1 mm.
        Dim ft As FloorType = GeometryClass.NewFoundationSlabType(m_doc, "施工段", 1 / 304.8, True)

        GeometryClass.SetSectionProMaterial(m_doc, ft, ft.Name)

        Dim ety = RevitDBOClass.GetEntity("施工段", m_doc, Nothing, "")
        RevitDBOClass.AddProperty(ft, ety)
        ' Order number count + 1 puts the new type last when UpdateTypeGrid sorts.
        RevitDBOClass.SetPropertyValue(ft, "顺序号", ((m_TypeIdColl.Count() + 1).ToString()), m_doc)
        RevitDBOClass.SetPropertyValue(ft, "楼层ID", floornum, m_doc)
        GeometryClass.GetSectionProMaterial(m_doc, ft, ft.Name)
        tran.Commit()
        UpdateTypeGrid()
        If m_bShowProperty Then
            ReadOtherProperty()
        End If

    End Sub
    Private Sub BtnDel()
        ' Acts only on the first selected row.
        If spf.TypeGrid.SelectedRows.Count = 0 Then Exit Sub
        Dim filteredElements = New FilteredElementCollector(m_doc).OfClass(GetType(Floor)).ToElements().Where(Function(element) element.Name = CStr(spf.TypeGrid.SelectedRows(0).Cells(1).Value))
        Dim list = filteredElements.Select(Function(element) element)
        Dim res As TaskDialogResult = TaskDialogResult.None
        If list IsNot Nothing AndAlso list.ToList.Count <> 0 Then
            ' If instances exist, choosing Yes deletes them and choosing No leaves everything. If
            ' there are none, res stays None and the type is deleted without asking.
            res = TaskDialog.Show("提示", "是否删除构件实例", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If res = TaskDialogResult.Yes Then
                For Each element As Element In list
                    If TypeOf element Is TextNote Then
                        If Not element.GroupId Is Nothing Then
                            GeometryClass.DeleteElement(m_doc, element.GroupId, False)
                        End If
                    Else
                        GeometryClass.DeleteElement(m_doc, element.Id, False)
                    End If
                Next
            End If
        End If
        If res = TaskDialogResult.No Then
            Exit Sub
        End If
        ' The type itself is deleted by the id in column 0.
        GeometryClass.DeleteElement(m_doc, CType(spf.TypeGrid.SelectedRows(0).Cells(0).Value, Integer), False)

        UpdateTypeGrid()
        spf.TypeGrid.ClearSelection()

        ' After the refresh, the selection is cleared if its id is gone, and the last row is
        ' highlighted.
        Dim b As Boolean = False
        For i As Integer = 0 To spf.TypeGrid.RowCount() - 1
            If m_SelectTypeId = Nothing Then
                Exit For
            End If
            If spf.TypeGrid.Rows(i).Cells(0).Value.ToString() = m_SelectTypeId.ToString() Then
                b = True
                Exit For
            End If
        Next
        If Not b Then
            m_SelectTypeId = Nothing
        End If
        If spf.TypeGrid.RowCount() <> 0 Then
            spf.TypeGrid.Rows(spf.TypeGrid.RowCount() - 1).Selected = True
        End If

    End Sub
    Private Sub BtnCopy()
        If spf.TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请选择一个构件类型", vbOKOnly, "提示")
            Exit Sub
        End If
        ' The source type is found through the id in column 0 of the selected row.
        Dim refFloorType As Element = m_doc.GetElement(New ElementId(CType(spf.TypeGrid.SelectedRows(0).Cells(0).Value, Integer)))
        If refFloorType Is Nothing Then
            MsgBox("所选类型存在异常", vbOKOnly, "提示")
            Exit Sub
        End If
        ' The new copy becomes the selected type.
        m_SelectTypeId = ComFunc.CopyZsType(m_doc, refFloorType)

        Dim tran As New Transaction(m_doc, "SetSort")
        tran.Start()
        Dim element As Element = m_doc.GetElement(m_SelectTypeId)
        Dim newfloorTyp As FloorType = element

        ' Every compound layer of the copy gets the material looked up under the copy's own name.
        Dim oldmaterial As Material = GeometryClass.GetSectionProMaterial(m_doc, newfloorTyp, newfloorTyp.Name)
        Dim StrS As CompoundStructure = newfloorTyp.GetCompoundStructure
        Dim layers As List(Of CompoundStructureLayer) = StrS.GetLayers
        For Each l As CompoundStructureLayer In layers
            l.MaterialId = oldmaterial.Id
        Next
        StrS.SetLayers(layers)
        newfloorTyp.SetCompoundStructure(StrS)

        ' The copy is ordered last.
        RevitDBOClass.SetPropertyValue(m_doc.GetElement(m_SelectTypeId), "顺序号", ((m_TypeIdColl.Count() + 1).ToString()), m_doc)
        tran.Commit()
        UpdateTypeGrid()
    End Sub
    Private Sub ReadOtherProperty()
        ' Loads the selected type's properties and material colour into the property grid.
        If m_SelectTypeId Is Nothing Then Exit Sub
        Dim tran As New Transaction(m_doc, "ReadOtherProperty")
        tran.Start()
        GetAllPro()

        ' The flag is cleared while the grid is filled and set again only after commit.
        m_bCellValueChangedMsg = False
        Dim seccon As New CeilingDataClass()
        seccon.BeiZhu = RevitDBOClass.GetPropertyValue(m_doc.GetElement(m_SelectTypeId), "备注", m_doc)
        seccon.LouCeng = RevitDBOClass.GetPropertyValue(m_doc.GetElement(m_SelectTypeId), "楼层ID", m_doc)
        seccon.Number = RevitDBOClass.GetPropertyValue(m_doc.GetElement(m_SelectTypeId), "顺序号", m_doc)
        seccon.SGDLX = RevitDBOClass.GetPropertyValue(m_doc.GetElement(m_SelectTypeId), "施工段类型", m_doc)
        Dim element As Element = m_doc.GetElement(m_SelectTypeId)
        Dim newfloorTyp As FloorType = element

        Dim oldmaterial As Material = GeometryClass.GetSectionProMaterial(m_doc, newfloorTyp, newfloorTyp.Name)
        Dim c As Autodesk.Revit.DB.Color = oldmaterial.Color
        ' The material's RGB values become the System.Drawing colour shown in the YangShi field.
        seccon.YangShi = System.Drawing.Color.FromArgb(CType(oldmaterial.Color.Red, Integer), CType(oldmaterial.Color.Green, Integer), CType(oldmaterial.Color.Blue, Integer))
        spf.PropertyGridControl1.SelectedObject = seccon
        spf.PropertyGridControl1.RefreshAllProperties()
        For Each row As DevExpress.XtraVerticalGrid.Rows.BaseRow In spf.PropertyGridControl1.Rows
            row.Appearance.BackColor = System.Drawing.Color.FromArgb(220, 220, 220)
            row.Height = 22
            For Each row2 As DevExpress.XtraVerticalGrid.Rows.BaseRow In row.ChildRows
                row2.Height = 22
            Next
        Next
        tran.Commit()
        m_bCellValueChangedMsg = True
    End Sub
    Private Sub GetAllPro()
        ' Reloads the combo items from the SectionName column of section_project_info and adds
        ' each distinct name once.
        spf.RepositoryItemCheckedComboBoxEdit1.Items.Clear()
        Dim sqlstr2 As String = "select * from section_project_info"
        Dim dataset2 As New DataSet()
        SqlPublicModule.g_db.QueryInterfacePara(sqlstr2, dataset2, Nothing)
        For Each dr2 As DataRow In dataset2.Tables(0).Rows

            Dim sectionName = dr2.Item("SectionName").ToString()
            If Not spf.RepositoryItemCheckedComboBoxEdit1.Items.Contains(sectionName) Then
                spf.RepositoryItemCheckedComboBoxEdit1.Items.Add(sectionName)
            End If
        Next
    End Sub
    Private Sub SelectionChanged()

        ' Exits when there is no usable selected row or id. Otherwise it selects the type for both
        ' drawing and editing.
        If spf.TypeGrid.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        If spf.TypeGrid.SelectedRows(0).Index = -1 Then Exit Sub
        If spf.TypeGrid.SelectedRows(0).Cells(0).Value Is Nothing Then Exit Sub

        m_SelectTypeId = New ElementId(CType(spf.TypeGrid.SelectedRows(0).Cells(0).Value, Integer))
        m_ChangeType = m_SelectTypeId
        If m_bShowProperty Then
            ReadOtherProperty()
        End If
    End Sub
    Public sectionElems As New List(Of Integer)
    Public specialtyTypes As New List(Of String)
    Private Sub BtnDraw()
        If m_SelectTypeId Is Nothing Then
            MsgBox("请先选择一种类型再进行绘制", vbOKOnly, "提示")
            Exit Sub
        End If

        ' Records the ids of the type's existing instances, so that IdlingHandler touches only
        ' instances placed afterwards.
        sectionElems.Clear()
        Dim eles As IList(Of Element) = GetRevitElementClass.GetElementByType(m_app.ActiveUIDocument.Document, m_app.ActiveUIDocument.Document.GetElement(m_SelectTypeId))
        If eles IsNot Nothing AndAlso eles.Count() <> 0 Then
            For Each r In eles
                sectionElems.Add(r.Id.IntegerValue)
            Next
        End If
        Dim selectElemType As ElementType = m_doc.GetElement(m_SelectTypeId)

        ' Revit starts placement of the type after this external event returns.
        m_app.ActiveUIDocument.PostRequestForElementTypePlacement(selectElemType)

        ' Handlers are removed before being added, so repeated clicks do not subscribe twice.
        IdleFlag = False
        RemoveHandler m_app.Idling, AddressOf IdlingHandler
        RemoveHandler m_app.Application.DocumentChanged, AddressOf DocumentChangedForSomething
        AddHandler m_app.Idling, AddressOf IdlingHandler
        AddHandler m_app.Application.DocumentChanged, AddressOf DocumentChangedForSomething
    End Sub
    Public Sub IdlingHandler(sender As Object, args As Autodesk.Revit.UI.Events.IdlingEventArgs)
        Dim uiapp = CType(sender, Autodesk.Revit.UI.UIApplication)

        ' Does nothing until a document change has armed the flag. It then sets a 100 mm height
        ' above level on each new section instance of the selected type and unsubscribes.
        If IdleFlag = False Then
            Return
        End If
        Dim eles As IList(Of Element) = GetRevitElementClass.GetElementByType(uiapp.ActiveUIDocument.Document, uiapp.ActiveUIDocument.Document.GetElement(m_SelectTypeId))
        If eles IsNot Nothing AndAlso eles.Count() <> 0 Then
            For idx As Integer = 0 To eles.Count - 1
                If RevitDBOClass.GetPropertyValue(eles(idx), "构件类型", m_doc) <> "施工段" Then
                    Continue For
                End If
                If sectionElems.Contains(eles(idx).Id.IntegerValue) Then
                    Continue For
                End If
                ' Each instance has its own transaction. A failed Set is swallowed, and the
                ' transaction is still committed.
                Dim trans = New Transaction(uiapp.ActiveUIDocument.Document, "SetHEIGHTABOVELEVEL")
                Try

                    trans.Start()
                    eles(idx).Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(100 / 304.8)
                Catch ex As Exception
                Finally
                    trans.Commit()
                End Try
            Next
        End If
        RemoveHandler uiapp.Idling, AddressOf IdlingHandler
    End Sub
    Public Sub DocumentChangedForSomething(sender As Object, e As Autodesk.Revit.DB.Events.DocumentChangedEventArgs)
        ' The first document change arms IdlingHandler, and this handler then unsubscribes.
        IdleFlag = True

        RemoveHandler m_app.Application.DocumentChanged, AddressOf DocumentChangedForSomething
    End Sub
    Private Sub Dgv_CellValueChanged(e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Handles renames typed into column 1. Column 0 holds the id, so edits there are ignored.
        If m_bCellValueChangedMsg = False Then Exit Sub
        If e.ColumnIndex = 0 Then Exit Sub
        Dim ceilingId As ElementId = New ElementId(CInt(spf.TypeGrid.Rows(e.RowIndex).Cells(0).Value))
        Dim ceiling As Element = m_doc.GetElement(ceilingId)
        Dim value As String = ""


        ' Static, so it survives between calls. Writing m_oldValue back after a duplicate name
        ' fires this handler again, and the flag makes that one call return.
        Static ignoreError As Boolean = False
        If e.ColumnIndex = 1 Then
            If ignoreError Then
                ignoreError = False
                Return
            End If
            '类型重命名
            value = spf.TypeGrid.Rows(e.RowIndex).Cells(1).Value
            ' Empty names, and names made only of spaces, are reset to m_oldValue.
            If value = Nothing OrElse Replace(value, " ", "") = "" Then
                MsgBox("重命名不得为空", vbOKOnly, "提示")
                spf.TypeGrid.Rows(e.RowIndex).Cells(1).Value = (m_oldValue)
                Return
            End If

            Dim alphaArray = {"\", ":", "{", "}", "[", "]", "|", ";", "<", ">", "?", "`", "~"}
            For Each a As String In alphaArray
                If value.Contains(a) Then
                    MsgBox("名称不能包含下列任一字符： \ : { } [ ] | ; < > ? ` ~ ", vbOKOnly, "提示")
                    spf.TypeGrid.Rows(e.RowIndex).Cells(1).Value = (m_oldValue)
                    Return
                End If
            Next
            Dim parameter As Parameter = Nothing

            parameter = ceiling.Parameter(BuiltInParameter.SYMBOL_NAME_PARAM)
            If Not parameter Is Nothing Then
                Dim transaction As New Transaction(m_doc, "Type ReName")
                transaction.Start()
                Try
                    ' The new name is rejected when another type in m_TypeIdColl already has it.
                    If value <> m_oldValue AndAlso m_TypeIdColl.Contains(value) Then
                        ignoreError = True
                        MsgBox("类型名重复", MsgBoxStyle.Critical)
                        spf.TypeGrid.Rows(e.RowIndex).Cells(1).Value = (m_oldValue)
                    Else
                        ' After the rename, the collection is rekeyed and the material found under
                        ' the new name is assigned to the type.
                        ceiling.Name = value
                        m_TypeIdColl.Remove(m_oldValue)
                        m_TypeIdColl.Add(ceiling.Id, ceiling.Name)
                        Dim newfloorTyp As FloorType = ceiling
                        Dim oldmaterial As Material = GeometryClass.GetSectionProMaterial(m_doc, newfloorTyp, newfloorTyp.Name)
                        newfloorTyp.Parameter(BuiltInParameter.FLOOR_ATTR_MATERIAL_PARAM).Set(oldmaterial.Id)
                    End If
                Catch ex As Exception
                    MsgBox("重命名出现异常", vbOKOnly, "提示")

                Finally
                    ' Committed in Finally, so changes made before an exception are kept.
                    transaction.Commit()
                End Try

            End If
        Else

        End If
    End Sub
    Private Sub BtnSet()
        ' The dialog is owned by Revit's main window. After it closes, the combo items are
        ' reloaded and each type's "施工段类型" list is pruned.
        Dim apf As New AscriptionProjectFrm()
        apf.types = specialtyTypes
        apf.ShowDialog(Control.FromHandle(Process.GetCurrentProcess().MainWindowHandle))
        GetAllPro()


        Dim elements As List(Of Element) = Nothing
        elements = GetZsType()

        Dim tran As New Transaction(m_doc, "sort")
        tran.Start()

        For i As Integer = 0 To elements.Count - 1
            Dim ceilingtypelx As String = RevitDBOClass.GetPropertyValue(elements(i), "施工段类型", m_doc)
            Dim newval As String = ""
            ' Entries are split on ", " and kept only if still offered. For example, "A, B, C"
            ' with B removed becomes "A, C".
            Dim lxs = Split(ceilingtypelx, ", ")

            Dim splx = New List(Of String)
            For Each lx In lxs
                If spf.RepositoryItemCheckedComboBoxEdit1.Items.Contains(lx) Then
                    splx.Add(lx)
                End If
            Next
            For j = 0 To splx.Count - 1
                If j = splx.Count - 1 Then
                    newval += splx(j)
                Else
                    newval = newval + splx(j) + ", "
                End If
            Next
            RevitDBOClass.SetPropertyValue(elements(i), "施工段类型", newval, m_doc)

        Next
        tran.Commit()
        ReadOtherProperty()
    End Sub
    Private Sub Pgc_CellValueChanged(e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs)
        ' Edits apply to m_ChangeType, the selected type.
        If m_ChangeType Is Nothing Then Exit Sub
        Dim tran As New Transaction(m_doc, "ChangeProperty")
        tran.Start()
        ' Maps the property-grid row names to type data: Color sets the material colour, and LX,
        ' LC, SX and BZ set the matching text properties.
        If e.Row.Name = "Color" Then
            Dim element As Element = m_doc.GetElement(m_ChangeType)
            Dim ft As FloorType = element
            Dim nmaterial As Material = GeometryClass.GetSectionProMaterial(m_doc, CType(m_doc.GetElement(m_ChangeType), FloorType), m_doc.GetElement(m_ChangeType).Name)
            Dim c As System.Drawing.Color = e.Value
            ' The RGB bytes of the System.Drawing colour are copied into a Revit Color.
            nmaterial.Color = New Autodesk.Revit.DB.Color(CByte(c.R), CByte(c.G), CByte(c.B))
            ft.Parameter(BuiltInParameter.FLOOR_ATTR_MATERIAL_PARAM).Set(nmaterial.Id)
        ElseIf e.Row.Name = "LX" Then
            RevitDBOClass.SetPropertyValue(m_doc.GetElement(m_ChangeType), "施工段类型", e.Value.ToString(), m_doc)
        ElseIf e.Row.Name = "LC" Then
            RevitDBOClass.SetPropertyValue(m_doc.GetElement(m_ChangeType), "楼层ID", e.Value.ToString, m_doc)
        ElseIf e.Row.Name = "SX" Then
            RevitDBOClass.SetPropertyValue(m_doc.GetElement(m_ChangeType), "顺序号", e.Value.ToString, m_doc)
        ElseIf e.Row.Name = "BZ" Then
            RevitDBOClass.SetPropertyValue(m_doc.GetElement(m_ChangeType), "备注", e.Value.ToString, m_doc)
        End If
        tran.Commit()
    End Sub
    Private Sub RepositoryItemButtonEdit2_ButtonClick(e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim levs As New List(Of Level)
        Dim flno = RevitDBOClass.Get_Revit_AllFloorNumber(m_doc)
        Dim flnolist As New List(Of String)
        ' With no floor setup, the prompt decides whether to continue. Returning False ends the
        ' command.
        If flno Is Nothing OrElse flno.Count = 0 Then
            If Not NewUserControlProjectGongJinag.PromptWindow.FloorTips(m_doc, "未进行楼层设置，请先进行楼层设置。") Then
                Exit Sub
            End If
            levs = RevitFloorClass.GetFloorLevels(m_doc)

        Else
            levs = RevitFloorClass.GetFloorLevels(m_doc)
        End If

        Dim sc As New SelectLevelForm()
        sc.Init(levs, m_doc)
        Dim r As DialogResult = sc.ShowDialog()
        If r = DialogResult.OK Then
            For Each lev In levs
                Dim flname As String = RevitDBOClass.GetPropertyValue(lev, "楼层编号", m_doc)
                ' Each checked item is stripped of "第" and of everything from "层" onward, then
                ' compared with the level's floor number. For example, "第3层" matches "3".
                For i = 0 To sc.FloorList.CheckedItems.Count - 1
                    Dim f1 As String() = Split(sc.FloorList.CheckedItems(i).ToString(), "层")
                    Dim f2 = f1(0).Replace("第", "")
                    If f2 = flname Then
                        flnolist.Add(flname)
                    End If
                Next

            Next
            Dim floornum As String = ""
            For i As Integer = 0 To flnolist.Count - 1
                If i = flnolist.Count - 1 Then
                    floornum = floornum + flnolist(i)
                Else
                    floornum = floornum + flnolist(i) + ","
                End If
            Next
            ' The comma-joined numbers are written into the LC row of the property grid.
            spf.PropertyGridControl1.Rows("LC").Properties.Value = floornum
        ElseIf r = DialogResult.Cancel Then
        End If
    End Sub
    Private Sub BtnUp()
        ' Swaps order numbers with the row above. A selected row at index 2 (order 3) gets order
        ' 2, and the row above gets order 3.
        If spf.TypeGrid.SelectedRows(0).Index = 0 Then Exit Sub
        Dim tran As New Transaction(m_doc, "SetSort")
        tran.Start()
        RevitDBOClass.SetPropertyValue(m_doc.GetElement(m_SelectTypeId), "顺序号", (spf.TypeGrid.SelectedRows(0).Index).ToString(), m_doc)
        Dim i As Integer = spf.TypeGrid.Rows(spf.TypeGrid.SelectedRows(0).Index - 1).Cells(0).Value.ToString()
        RevitDBOClass.SetPropertyValue(m_doc.GetElement(New ElementId(i)), "顺序号", (spf.TypeGrid.SelectedRows(0).Index + 1).ToString(), m_doc)
        tran.Commit()
        UpdateTypeGrid()
    End Sub
    Private Sub BtnDown()
        ' Swaps order numbers with the row below. A selected row at index 1 (order 2) gets order
        ' 3, and the row below gets order 2.
        If spf.TypeGrid.SelectedRows(0).Index = spf.TypeGrid.RowCount() - 1 Then Exit Sub
        Dim tran As New Transaction(m_doc, "SetSort")
        tran.Start()
        RevitDBOClass.SetPropertyValue(m_doc.GetElement(m_SelectTypeId), "顺序号", (spf.TypeGrid.SelectedRows(0).Index + 2).ToString(), m_doc)
        Dim i As Integer = spf.TypeGrid.Rows(spf.TypeGrid.SelectedRows(0).Index + 1).Cells(0).Value.ToString()
        RevitDBOClass.SetPropertyValue(m_doc.GetElement(New ElementId(i)), "顺序号", (spf.TypeGrid.SelectedRows(0).Index + 1).ToString(), m_doc)
        tran.Commit()
        UpdateTypeGrid()
    End Sub
    ''' <summary>
    ''' Name that Revit uses for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName

        Return "sp"
    End Function
End Class
