' Manages a list of Revit floor types tagged as "施工段" and draws slabs of those types from grid
' lines or from placement. The dialog stores a command name and any event arguments on this
' handler and then raises it as an external event. Execute runs the matching action inside the
' Revit API context and then refreshes the property panel. The type grid, the Collection of names,
' and the "顺序号" parameter on each type are kept in step by UpdateTypeGrid, which every reordering
' action calls after its own transaction commits.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.Generic
Imports Autodesk.Revit.DB.Architecture
Imports DevExpress.XtraTreeList
Imports System.Math
Imports System.Data
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.DB.Events
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports RevitCXConversionLib


Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraEditors.Controls




''' <summary>
''' External event handler that holds the dialog, document and selection state. Everything the
''' dialog needs to run in the API context is passed through these public fields.
''' </summary>
Public Class SectionPro
    Implements IExternalEventHandler

    ''' <summary>
    ''' Dialog whose TypeGrid (column 0 holds the id, column 1 the name) and PropertyGridControl1
    ''' are read and filled by the methods below.
    ''' </summary>
    Public spf As SectionProJectFrm
    Public m_app As UIApplication
    Public doc As Document
    ''' <summary>
    ''' Keyed by type name, with the ElementId as the item. Contains(name) is therefore the
    ''' duplicate-name test used by UpdateTypeGrid and the rename path.
    ''' </summary>
    Public m_TypeIdColl As Collection '用于在DGV中标识类型变更的全局变量
    Public SPDlist As New List(Of SectionProjectData)
    ''' <summary>
    ''' Name a type had before a grid edit; the rename path writes it back into the cell to undo a
    ''' rejected name.
    ''' </summary>
    Public m_oldValue As String = ""
    ''' <summary>
    ''' Type that drawing, reordering and the property panel act on. When Nothing, the draw actions
    ''' refuse to run and ReadOtherProperty does nothing.
    ''' </summary>
    Public m_SelectTypeId As Autodesk.Revit.DB.ElementId '选中的类型ID
    ''' <summary>
    ''' Type whose parameters Pgc_CellValueChanged writes. It is set together with m_SelectTypeId
    ''' whenever a grid row is selected.
    ''' </summary>
    Public m_ChangeType As Autodesk.Revit.DB.ElementId   '更新属性改变的类型ID
    Public m_bShowProperty As Boolean = True '阻止其他属性改变窗体上事件触发
    ''' <summary>
    ''' False while rows or cells are filled from code, so Dgv_CellValueChanged ignores those writes
    ''' and handles only user edits.
    ''' </summary>
    Public m_bCellValueChangedMsg As Boolean = False '阻止DGV单元格变更事件触发
    ''' <summary>
    ''' Name of the action Execute should run. It must be set, along with the matching ...Value
    ''' argument field, before the external event is raised.
    ''' </summary>
    Public m_Command As String = ""
    Public SelectionChangedValue As EventArgs '声明一个EventArgs对象
    Public Dgv_CellValueChangedValue As System.Windows.Forms.DataGridViewCellEventArgs
    Public Pgc_CellValueChangedValue As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs
    Public RepositoryItemButtonEdit2_ButtonClickValue As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs
    ''' <summary>
    ''' Each command name maps to one private action. ReadOtherProperty runs after every command,
    ''' including an unknown one, so the property panel always reflects the current m_SelectTypeId.
    ''' </summary>
    Public Sub Execute(ByVal app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute


        doc = app.ActiveUIDocument.Document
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
    ''' 此处通过拾取轴线生成模板（老方法，暂时不会用到）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BtnSelectAxe()
        ' Both drawing paths need a selected type, because its FloorType becomes the type of the
        ' new foundation slabs.
        If m_SelectTypeId Is Nothing Then
            MsgBox("请先选择一种类型再进行绘制", , "提示")
            Exit Sub
        End If
        Dim yemianlunkuotype = CType(doc.GetElement(m_SelectTypeId), ElementType)
        ' Stops unless the helper accepts the active view. The slabs are placed on the level of
        ' doc.ActiveView.
        If Not Decorate.CheckViewPlan(m_app, m_app.ActiveUIDocument.Document) Then
            Exit Sub
        End If
        Dim selectaxefrm = New SelectAxeFrm()
        selectaxefrm.init(doc)
        If selectaxefrm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim ts = New Transaction(doc, "NewCeiliing")
            ts.Start()
            Dim cagagory = Category.GetCategory(doc, BuiltInCategory.OST_StructuralFoundation)
            Try
                Dim v As View = doc.ActiveView
                ' Makes the structural foundation category visible so the new slabs can be seen. A
                ' failure here is ignored so that creation can still go ahead.
                Call RevitVersionClass.SetVisibility(v, cagagory, True)
            Catch ex As Exception
            End Try
            Dim floorlist = New List(Of Element)()
            For Each curvearray In selectaxefrm.list
                ' Each boundary from the dialog is first extended by the offset typed in the
                ' dialog and then used for both the overlap test and the new slab.
                Dim voime As Double = CDbl(selectaxefrm.m_oldValue)
                curvearray = TransformGraphy.GetExtendCurveArray(curvearray, voime)  '建立施工段应用到拾取轴页面
                '删除重叠施工段
                Dim zhishis = GetRevitElementClass.GetElementByClassName(doc, "施工段")
                If zhishis IsNot Nothing AndAlso zhishis.Count > 0 Then
                    Dim ids = New List(Of ElementId)()
                    ' The boundary is extruded 3000 up and 3000 down so existing "施工段" elements
                    ' above or below the outline can be tested separately against each prism.
                    Dim sn = GeometryClass.CreateSolidFormCurveArr(doc, curvearray, 3000, New XYZ(0, 0, 1))
                    Dim xn = GeometryClass.CreateSolidFormCurveArr(doc, curvearray, 3000, New XYZ(0, 0, -1))
                    For Each s In zhishis
                        Dim ss = GeometryClass.GetSolidFromInstance(doc, s)
                        If ss.Count > 0 Then
                            Dim sol As Solid = Nothing
                            Try
                                sol = BooleanOperationsUtils.ExecuteBooleanOperation(ss(0), sn, BooleanOperationsType.Intersect)
                            Catch ex As Exception
                            End Try
                            ' An existing element counts as overlapping when more than 90% of its
                            ' first solid lies inside the up prism, or failing that the down
                            ' prism. For example, a solid of volume 10 whose intersection is 9.5
                            ' is flagged; one at 8 is not. A failed boolean operation leaves sol
                            ' Nothing, so the element is not flagged.
                            If sol IsNot Nothing AndAlso sol.Volume > ss(0).Volume * 0.9 Then
                                ids.Add(s.Id)
                            Else
                                Try
                                    sol = BooleanOperationsUtils.ExecuteBooleanOperation(ss(0), xn, BooleanOperationsType.Intersect)
                                Catch ex As Exception
                                End Try
                                If sol IsNot Nothing AndAlso sol.Volume > ss(0).Volume * 0.9 Then
                                    ids.Add(s.Id)
                                End If
                            End If
                        End If
                    Next
                    If ids.Count > 0 Then
                        ' The user is asked about each boundary separately. Overlapping elements
                        ' are deleted only after a Yes, and the new slab is created either way.
                        Dim res = MsgBox("是否删除重叠施工段？", MsgBoxStyle.YesNo, "提示")
                        If res = MsgBoxResult.Yes Then
                            doc.Delete(ids)
                        End If
                    End If
                End If
                ' The slab is created with normal -Z, while BtnPickAxe uses +Z.
                Dim floorpl = RevitVersionClass.NewFoundationSlab(doc, curvearray, CType(yemianlunkuotype, FloorType), doc.ActiveView.GenLevel, False, New XYZ(0, 0, -1))
                If Not floorpl Is Nothing AndAlso floorpl.IsValidObject Then
                    floorlist.Add(floorpl)
                End If
            Next
            ts.Commit()

        End If

    End Sub

    ''' <summary>
    ''' 此处拾取轴线绘制实体(此函数在建立施工段上应用)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BtnPickAxe()
        If m_SelectTypeId Is Nothing Then
            MsgBox("请先选择一种类型再进行绘制", , "提示")
            Exit Sub
        End If
        Dim yemianlunkuotype = CType(doc.GetElement(m_SelectTypeId), ElementType)
        If Not Decorate.CheckViewPlan(m_app, m_app.ActiveUIDocument.Document) Then
            Exit Sub
        End If
        Dim elevelval = doc.ActiveView.GenLevel
        '拾取轴线
        Dim pickaxes As IList(Of Reference) = Nothing
        Dim glist = New List(Of Curve)()
        Dim cvals = New List(Of CurveArray)()
        Try
            ' PickObjects throws when the user cancels the pick, and that ends the command without
            ' changes.
            pickaxes = m_app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New AxeSelectFilter(), "选择轴线")
        Catch ex As Exception
            Return
        End Try
        For Each h In pickaxes
            Dim element01 = doc.GetElement(h.ElementId)
            ' Only elements that are exactly of type Grid contribute curves. Zero-length or
            ' missing grid curves are dropped because they cannot form an edge.
            If element01.GetType() = GetType(Grid) Then
                Dim gr = CType(element01, Grid)
                Dim vc = gr.Curve   '如果轴号为圆弧，检查一下轴号的长度是多少
                If Not vc Is Nothing AndAlso vc.Length > 0.0001 Then
                    glist.Add(vc)
                End If
            End If
        Next
        ' CadDir is built here but is not read by the rest of this method.
        Dim CadDir = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\Data\Default\"
        Dim cadcore As CadLib.CadCore = New CadLib.CadCore()
        Dim fno As Integer = cadcore.GetRealFno(1, 99)
        Dim gh As GraphicsMathLib.GraphicsBlockDataClass = New GraphicsMathLib.GraphicsBlockDataClass()
        If Not glist Is Nothing AndAlso Not glist.Count = 0 Then
            For Each c In glist
                If TypeOf c Is Arc Then
                    Dim a As Arc = CType(c, Arc)
                    ' Revit lengths are in feet. Multiplying by 304.8 gives millimetres in the 2D
                    ' drawing the CAD library works on. For example, an arc centre at X = 10 ft
                    ' becomes 3048.
                    Dim r1 As CadLib.PointDouble = New CadLib.PointDouble(a.Center.X * 304.8, a.Center.Y * 304.8)
                    ' r5 is the swept angle in degrees. For example, parameters 0 and π/2 give 90.
                    Dim r2 = a.Radius * 304.8, r3 As Double = 0, r4 As Double = 0, r5 = Abs(a.GetEndParameter(0) - a.GetEndParameter(1)) * 180 / Math.PI
                    RevitCXConversionLib.TransformGraphy.TransAngle(a, r3, r4)
                    Dim abc = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(r1, r2, r3, r4)

                    gh.DrawObj(abc, 0)
                ElseIf TypeOf c Is Line Then
                    Dim a As Line = CType(c, Line)
                    Dim r1 As CadLib.PointDouble = New CadLib.PointDouble(a.GetEndPoint(0).X * 304.8, a.GetEndPoint(0).Y * 304.8)
                    Dim r2 As CadLib.PointDouble = New CadLib.PointDouble(a.GetEndPoint(1).X * 304.8, a.GetEndPoint(1).Y * 304.8)
                    ' A line becomes a two-point polyline between its endpoints in millimetres. Z
                    ' is discarded, so all grids are treated as lying in one plane.
                    Dim poly00 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(r1, r2)
                    gh.DrawObj(poly00, 0)
                End If
            Next
        End If
        Dim Hb As New GraphicsMathLib.CloseClassNew
        Dim closeArr(), looparr() As Collection
        Hb.SetData(gh.Tkeylist, gh.BlockInfoDic)    '获取cad中的线段、多义线、圆弧
        ' Finds the closed regions bounded by the drawn grid segments. If none is found, the user
        ' must pick again and nothing is created.
        Hb.GetMaxCloseArea(closeArr, looparr)     '获取最大的封闭区域
        If closeArr Is Nothing OrElse closeArr.Count = 0 Then
            MsgBox("选择的轴号线未能组成闭合区间，请重新选择！", , "提示")
            Exit Sub
        End If
        For i As Integer = 0 To closeArr.Count - 1 Step 1
            Dim DblMbr As CadLib.UnionBlock = New CadLib.UnionBlock()
            Dim DblMbr1 As CadLib.UnionBlock = New CadLib.UnionBlock()
            ' Converts one closed region into its chain of polyline and arc blocks. DblMbr.data is
            ' a 1-based collection, so the loop below runs from 1 to Count.
            Hb.UnionPsToUnion(closeArr(i), DblMbr)
            Dim clist1 = New List(Of Curve)()
            Dim cnewcurvearray As CurveArray = New CurveArray()
            For j As Integer = 1 To DblMbr.data.Count
                Dim abc01 As CadLib.GraphicsBlock = CType(DblMbr.data(j), CadLib.GraphicsBlock)

                Dim rd1 = New CadLib.PointDouble()
                Dim rd2 = New CadLib.PointDouble()   '获取线段的起终点
                If TypeOf abc01 Is CadLib.PolyLineBlock Then
                    abc01.GetBegEndPoint(rd1, rd2)
                    ' Points are converted back from millimetres to feet and raised to the level
                    ' elevation plus 0.32808398950131235 ft, which is 100 mm. This matches the
                    ' height offset set on slabs placed through BtnDraw.
                    Dim r1 As New XYZ(rd1.X / 304.8, rd1.Y / 304.8, elevelval.Elevation + 0.32808398950131235)
                    Dim r2 As New XYZ(rd2.X / 304.8, rd2.Y / 304.8, elevelval.Elevation + 0.32808398950131235)   '建立z较高的创建面
                    Dim lin = GeometryClass.CreateLine(r1, r2)
                    cnewcurvearray.Append(lin)
                ElseIf TypeOf abc01 Is CadLib.ArcBlock Then
                    Dim ac As CadLib.ArcBlock = CType(abc01, CadLib.ArcBlock)
                    Dim radi = GraphicsMathLib.ComponentMath.GetRadiusByMbr(ac.DblMbr) / 304.8
                    Dim startp = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(ac.DblMbr)
                    Dim clockoranticlock = 1
                    ' A sweep of more than 180 degrees between the start and end angles switches
                    ' the direction flag to -1 for CreateArc. For example, 10° to 250° gives -1,
                    ' and 10° to 100° gives 1. The arc centre is given Z = 0 while its endpoints
                    ' are at the raised height.
                    If ac.EndAng - ac.StartAng > 180 Then
                        clockoranticlock = -1   '如果圆弧的中心在圆弧的内侧，那么逆时针为true  开始角度小于360，结束角度小于360，但是大于开始角度
                    End If
                    abc01.GetBegEndPoint(rd1, rd2)  '获取圆弧的起终点
                    Dim r1 As New XYZ(rd1.X / 304.8, rd1.Y / 304.8, elevelval.Elevation + 0.32808398950131235)
                    Dim r2 As New XYZ(rd2.X / 304.8, rd2.Y / 304.8, elevelval.Elevation + 0.32808398950131235)   '建立z较高的创建面
                    Dim lin = GeometryClass.CreateArc(New XYZ(startp.X / 304.8, startp.Y / 304.8, 0), radi, r1, r2, clockoranticlock)

                    cnewcurvearray.Append(lin)
                End If
            Next

            ' The edges are ordered into a connected loop before use, since the region's blocks
            ' may not come out end to end.
            cvals.Add(GeometryClass.OrderLines(cnewcurvearray))
        Next
        Dim ts = New Transaction(doc, "NewCeiliing")
        ts.Start()
        Dim cagagory = Category.GetCategory(doc, BuiltInCategory.OST_StructuralFoundation)
        Try
            Dim v As View = doc.ActiveView
            Call RevitVersionClass.SetVisibility(v, cagagory, True)
        Catch ex As Exception
        End Try
        Dim floorlist = New List(Of Element)()
        For Each c In cvals
            ' Each region gets its own sub-transaction. A failed overlap delete or slab creation
            ' rolls back only that region and reports it, and the other regions are still
            ' committed by the outer transaction.
            Dim st = New SubTransaction(doc)
            st.Start()
            Try
                '删除重叠施工段
                Dim zhishis = GetRevitElementClass.GetElementByClassName(doc, "施工段")
                If zhishis IsNot Nothing AndAlso zhishis.Count > 0 Then
                    Dim ids = New List(Of ElementId)()
                    Dim sn = GeometryClass.CreateSolidFormCurveArr(doc, c, 3000, New XYZ(0, 0, 1))
                    Dim xn = GeometryClass.CreateSolidFormCurveArr(doc, c, 3000, New XYZ(0, 0, -1))
                    For Each s In zhishis
                        Dim ss = GeometryClass.GetSolidFromInstance(doc, s)
                        If ss.Count > 0 Then
                            Dim sol As Solid = Nothing
                            Try
                                sol = BooleanOperationsUtils.ExecuteBooleanOperation(ss(0), sn, BooleanOperationsType.Intersect)
                            Catch ex1 As Exception
                            End Try
                            If sol IsNot Nothing AndAlso sol.Volume > ss(0).Volume * 0.9 Then
                                ids.Add(s.Id)
                            Else
                                Try
                                    sol = BooleanOperationsUtils.ExecuteBooleanOperation(ss(0), xn, BooleanOperationsType.Intersect)
                                Catch ex1 As Exception
                                End Try
                                If sol IsNot Nothing AndAlso sol.Volume > ss(0).Volume * 0.9 Then
                                    ids.Add(s.Id)
                                End If
                            End If
                        End If
                    Next
                    If ids.Count > 0 Then
                        Dim res = MsgBox("是否删除重叠施工段？", MsgBoxStyle.YesNo, "提示")
                        If res = MsgBoxResult.Yes Then
                            doc.Delete(ids)
                        End If
                    End If
                End If
                ' The slab is created on the view's level with normal +Z, using the closed loop
                ' built above.
                Dim floorpl = RevitVersionClass.NewFoundationSlab(doc, c, CType(yemianlunkuotype, FloorType), doc.ActiveView.GenLevel, False, XYZ.BasisZ)
                If Not floorpl Is Nothing AndAlso floorpl.IsValidObject Then
                    floorlist.Add(floorpl)
                End If
                st.Commit()
            Catch ex As Exception
                st.RollBack()
                MsgBox("施工段创建失败：" & ex.Message, , "提示")
            End Try
        Next
        ts.Commit()
    End Sub

    Public Sub UpdateTypeGrid()
        ' Turned off while rows are rebuilt so the cell writes below do not trigger the rename
        ' logic. It is turned back on before the selection is restored.
        m_bCellValueChangedMsg = False
        spf.TypeGrid.Rows.Clear() '将控件中所有的行清空
        ' The grid and the name Collection are both cleared here and filled together in the loop,
        ' so row k and the k-th added name always describe the same type.
        m_TypeIdColl.Clear() '将类型列表清空，因为后面的操作是先将此删除，然后再进行排序，添加，所以保证其与DGV是一致的，增加健壮性
        Dim sectionprojectlist As List(Of Autodesk.Revit.DB.Element) = Nothing
        ' The list arrives sorted by the existing "顺序号" values. Writing i+1 back compacts the
        ' numbering. For example, stored values 1, 3 and 4 become 1, 2 and 3. A skipped duplicate
        ' still uses up its number.
        sectionprojectlist = GetZsType()
        Dim ts = New Transaction(doc, "sort")
        ts.Start()
        For i As Integer = 0 To sectionprojectlist.Count - 1
            '这个其实是增加的时候遇到了重名的类型，是不应该出现的，如果出现了，就直接跳过
            If (m_TypeIdColl.Contains((sectionprojectlist(i)).Name)) Then
                Continue For
            End If
            RevitDBOClass.SetPropertyValue(sectionprojectlist(i), "顺序号", (i + 1).ToString(), doc)
            ' A skipped name leaves fewer rows than i, so the new row goes at the end.
            Dim row_i As Integer = spf.TypeGrid.Rows.Count
            spf.TypeGrid.Rows.Insert(row_i)
            spf.TypeGrid.Rows(row_i).Cells(0).Value = sectionprojectlist(i).Id.ToString()
            spf.TypeGrid.Rows(row_i).Cells(1).Value = sectionprojectlist(i).Name
            m_TypeIdColl.Add(sectionprojectlist(i).Id, sectionprojectlist(i).Name)
        Next
        m_bCellValueChangedMsg = True
        ts.Commit()
        ' If the previously selected type still exists, its row is reselected. Returning early
        ' skips the fallback below, which selects the first row.
        If Not m_SelectTypeId Is Nothing AndAlso spf.TypeGrid.Rows.Count <> 0 Then
            For m As Integer = 0 To spf.TypeGrid.Rows.Count - 1
                '相等，则选择
                If m_SelectTypeId.IntegerValue = CInt(spf.TypeGrid.Rows(m).Cells(0).Value) Then
                    spf.TypeGrid.ClearSelection()
                    spf.TypeGrid.Rows(m).Selected = True
                    m_ChangeType = m_SelectTypeId
                    Return
                End If
            Next
        End If
        ' With no valid selection, the first row becomes current. Its properties are shown only
        ' when m_bShowProperty allows it.
        If (m_SelectTypeId Is Nothing OrElse m_SelectTypeId.IntegerValue = -1) AndAlso spf.TypeGrid.Rows.Count <> 0 Then
            m_SelectTypeId = New ElementId(CInt(spf.TypeGrid.Rows(0).Cells(0).Value))
            spf.TypeGrid.ClearSelection()
            spf.TypeGrid.Rows(0).Selected = True
            m_ChangeType = m_SelectTypeId
            '--显示属性
            If m_bShowProperty Then
                ReadOtherProperty()
            End If
        End If
    End Sub

    '获取施工段类型
    Private Function GetZsType() As List(Of Element)
        Dim pName = "施工段"
        Dim aList = New FilteredElementCollector(doc).OfClass(GetType(FloorType)).ToElements()
        If aList.Count = 0 Then
            Return Nothing
        End If
        Dim ei = aList.Where(Function(elem) pName.Equals(RevitDBOClass.GetPropertyValue(elem, "构件类型", doc))).Select(Function(elem) elem)
        Dim resList = New List(Of Element)()
        Dim i As Integer = 1
        ' Scans "顺序号" values 1, 2, 3 and so on, adding every type whose value matches, until all
        ' tagged types are collected or 100 is passed. A type whose value is missing, non-numeric
        ' or above 100 is never returned. Types that share a number are added together in
        ' collector order.
        While True
            If resList.Count = ei.Count Then
                Exit While
            End If
            For Each e As Element In ei
                If RevitDBOClass.GetPropertyValue(e, "顺序号", doc) = i.ToString() Then
                    resList.Add(e)
                End If
            Next
            i += 1
            If i > 100 Then
                Exit While
            End If
        End While
        Return resList
    End Function

    Private Sub BtnAdd()

        Dim sectionlevels = New List(Of Autodesk.Revit.DB.Level)()
        Dim listf = New List(Of String)()
        ' The levels supply the default "楼层ID" value for the new type.
        sectionlevels = RevitFloorClass.GetFloorLevels(doc)

        If sectionlevels.Count > 0 Then
            For i As Integer = 0 To sectionlevels.Count - 1
                ' The last level in the list is not added to the default list.
                If i = sectionlevels.Count - 1 Then
                    Exit For
                End If

                Dim s = sectionlevels(i)
                Dim bianhao = RevitDBOClass.GetPropertyValue(s, "楼层编号", doc)
                Dim tempstr = CStr(bianhao)
                ' A "楼层编号" value is kept only if splitting on "层" and removing "第" leaves it
                ' unchanged, that is, when it contains neither character. For example, "3" is
                ' kept, while "第3层" reduces to "3" and is not kept.
                Dim list01() = Split(tempstr, "层")
                Dim firststr = list01(0).Replace("第", "")
                If firststr = bianhao Then
                    listf.Add(bianhao)
                End If
            Next
        End If
        Dim str = ""

        ' Joins the kept values with commas and no trailing comma. For example, "1", "2" and "3"
        ' become "1,2,3".
        For j As Integer = 0 To listf.Count - 1
            If j = listf.Count - 1 Then
                str = str & listf(j)
            Else
                str = str & listf(j) & ","
            End If
        Next

        Dim ts As Transaction = Nothing
        ts = New Transaction(doc, "NewType")
        ts.Start()
        ' Creates the new foundation slab type with a thickness of 0.0032808398950131233 ft, which
        ' is 1 mm. Its material is set from the type's own name.
        Dim newtype = GeometryClass.NewFoundationSlabType(doc, "施工段", 0.0032808398950131233, True)
        GeometryClass.SetSectionProMaterial(doc, newtype, newtype.Name)
        '设置实例属性
        Dim e = RevitDBOClass.GetEntity("施工段", doc, Nothing, "")
        RevitDBOClass.AddProperty(newtype, e)
        ' The "顺序号" is one more than the current count, which places the new type last when
        ' UpdateTypeGrid renumbers.
        RevitDBOClass.SetPropertyValue(newtype, "顺序号", (m_TypeIdColl.Count + 1).ToString(), doc)
        RevitDBOClass.SetPropertyValue(newtype, "楼层ID", str, doc)
        GeometryClass.GetSectionProMaterial(doc, newtype, newtype.Name)

        ts.Commit()
        ' Rebuilds the grid so the new type appears and the numbering is compacted.
        UpdateTypeGrid()
        If m_bShowProperty Then
            ReadOtherProperty()
        End If

    End Sub

    Private Sub BtnDel()
        If spf.TypeGrid.SelectedRows.Count = 0 Then
            Return
        End If
        ' Instances are matched to the selected type by Floor element name against the type
        ' name shown in the grid.
        Dim fec = New FilteredElementCollector(doc).OfClass(GetType(Floor))
        ' The query runs lazily, so the selected row's name is read when ei is enumerated below.
        Dim ei = fec.ToElements().Where(Function(elem) elem.Name = CStr(spf.TypeGrid.SelectedRows(0).Cells(1).Value)).Select(Function(elem) elem)
        Dim dia As TaskDialogResult = TaskDialogResult.None '在循环外声明一个返回值
        ' dia stays None when no matching instances exist. In that case the type is deleted
        ' without asking.
        If Not ei Is Nothing AndAlso ei.ToList().Count <> 0 Then
            dia = TaskDialog.Show("提示", "是否删除构件实例", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If dia = TaskDialogResult.Yes Then
                For Each e As Element In ei
                    If TypeOf e Is TextNote Then
                        If Not e.GroupId Is Nothing Then
                            GeometryClass.DeleteElement(doc, e.GroupId, False)
                        End If
                    Else
                        '注意楼板在创建墙时会连带着创建线，此处需注意，删除时
                        GeometryClass.DeleteElement(doc, e.Id, False)
                    End If
                Next
            End If
        End If
        ' Choosing No keeps both the instances and the type. Choosing Yes deletes the instances
        ' first, and then the type below.
        If dia = TaskDialogResult.No Then
            Exit Sub
        End If
        '有构件实例并选择了yes 有构件实例选择了no 无构件实例
        GeometryClass.DeleteElement(doc, CInt(spf.TypeGrid.SelectedRows(0).Cells(0).Value), False)
        UpdateTypeGrid()
        '重新设置选中  相当于更新m_SelectTypeId
        spf.TypeGrid.ClearSelection()
        Dim flag As Boolean = False
        ' Clears m_SelectTypeId if its type no longer has a row. The last row is then highlighted,
        ' but m_SelectTypeId is not reassigned here.
        For k As Integer = 0 To spf.TypeGrid.RowCount - 1
            If m_SelectTypeId Is Nothing Then
                Exit For
            End If
            If spf.TypeGrid.Rows(k).Cells(0).Value.ToString() = m_SelectTypeId.ToString() Then
                flag = True
                Exit For
            End If
        Next
        If Not flag Then
            m_SelectTypeId = Nothing
        End If
        If spf.TypeGrid.RowCount <> 0 Then
            spf.TypeGrid.Rows(spf.TypeGrid.RowCount - 1).Selected = True
        End If
    End Sub
    Private Sub BtnCopy()
        If spf.TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请选择一个构件类型", , "提示")
            Exit Sub
        End If
        Dim selElement As Element = doc.GetElement(New ElementId(CInt(spf.TypeGrid.SelectedRows(0).Cells(0).Value)))
        If selElement Is Nothing Then
            MsgBox("所选类型存在异常", , "提示")
            Exit Sub
        End If
        ' The copy becomes the current type. Its id is used for the material and ordering steps
        ' below.
        m_SelectTypeId = Decorate.CopyZsType(doc, selElement)
        Dim ts = New Transaction(doc, "SetSort")
        ts.Start()


        Dim e1 = doc.GetElement(m_SelectTypeId)
        Dim m_FloorType = CType(e1, FloorType)
        ' Gets the material matched to the copy's own name and assigns it to every compound layer,
        ' so the copy is coloured separately from its source.
        Dim sectionprm = GeometryClass.GetSectionProMaterial(doc, m_FloorType, m_FloorType.Name)
        Dim DebugCs0 = m_FloorType.GetCompoundStructure()
        Dim debugclist0 = CType(DebugCs0.GetLayers(), List(Of CompoundStructureLayer))
        For Each b As CompoundStructureLayer In debugclist0
            b.MaterialId = sectionprm.Id
        Next
        DebugCs0.SetLayers(debugclist0)
        m_FloorType.SetCompoundStructure(DebugCs0)
        ' Puts the copy last in the ordering before the grid is rebuilt.
        RevitDBOClass.SetPropertyValue(doc.GetElement(m_SelectTypeId), "顺序号", (m_TypeIdColl.Count + 1).ToString(), doc)
        ts.Commit()
        UpdateTypeGrid()
    End Sub

    ''' <summary>
    ''' Fills the property grid from the selected type's parameters and its material colour. It does
    ''' nothing when no type is selected.
    ''' </summary>
    Private Sub ReadOtherProperty()
        If m_SelectTypeId Is Nothing Then
            Return
        End If
        Dim ts = New Transaction(doc, "ReadOtherProperty")
        ts.Start()
        ' The combo box items are reloaded first so the "施工段类型" value can be shown against the
        ' current list.
        GetAllPro()
        ' Assigning the SelectedObject below writes cell values. The flag keeps the grid-edit
        ' handler quiet until the refresh ends.
        m_bCellValueChangedMsg = False
        Dim Ceilingde = New CeilingDataClass()
        Ceilingde.BeiZhu = RevitDBOClass.GetPropertyValue(doc.GetElement(m_SelectTypeId), "备注", doc)
        Ceilingde.LouCeng = RevitDBOClass.GetPropertyValue(doc.GetElement(m_SelectTypeId), "楼层ID", doc)
        '这个选项融合到了楼层ID中
        Ceilingde.Number = RevitDBOClass.GetPropertyValue(doc.GetElement(m_SelectTypeId), "顺序号", doc)
        Ceilingde.SGDLX = RevitDBOClass.GetPropertyValue(doc.GetElement(m_SelectTypeId), "施工段类型", doc)
        Dim typeElement As Element = doc.GetElement(m_SelectTypeId)
        Dim m_FloorType = CType(typeElement, FloorType)
        Dim cndColor = GeometryClass.GetSectionProMaterial(doc, m_FloorType, m_FloorType.Name)
        Dim newcolor As Color = cndColor.Color
        ' The Revit material colour is converted to a System.Drawing colour so the property grid
        ' can show it.
        Ceilingde.YangShi = System.Drawing.Color.FromArgb(cndColor.Color.Red, cndColor.Color.Green, cndColor.Color.Blue)
        spf.PropertyGridControl1.SelectedObject = Ceilingde
        spf.PropertyGridControl1.RefreshAllProperties()
        ' Gives every row and child row the same grey background and 22-pixel height after each
        ' refresh.
        For Each row As BaseRow In spf.PropertyGridControl1.Rows
            row.Appearance.BackColor = System.Drawing.Color.FromArgb(220, 220, 220)
            row.Height = 22
            For Each child As BaseRow In row.ChildRows
                child.Height = 22
            Next
        Next

        ts.Commit()
        m_bCellValueChangedMsg = True
    End Sub

    ''' <summary>
    ''' 为级联下拉框加入所有的项目
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetAllPro()
        spf.RepositoryItemCheckedComboBoxEdit1.Items.Clear()

        '为施工段控件中的施工段类型赋值
        Dim sqlstr As String = "select * from section_project_info"
        Dim ds As New DataSet
        Call SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlstr, ds, Nothing)
        For Each drow As DataRow In ds.Tables(0).Rows
            Dim ss = drow("SectionName").ToString()
            If spf.RepositoryItemCheckedComboBoxEdit1.Items.Contains(ss) Then

            Else
                spf.RepositoryItemCheckedComboBoxEdit1.Items.Add(drow("SectionName").ToString())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes the first selected grid row the current type. It exits on an empty selection, a row
    ''' with no index, or an empty id cell, such as a new blank row.
    ''' </summary>
    Private Sub SelectionChanged()

        If spf.TypeGrid.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        If (spf.TypeGrid.SelectedRows(0).Index = -1) Then
            Exit Sub
        End If
        If spf.TypeGrid.SelectedRows(0).Cells(0).Value Is Nothing Then
            Exit Sub
        End If
        m_SelectTypeId = New ElementId(CInt(spf.TypeGrid.SelectedRows(0).Cells(0).Value))
        m_ChangeType = m_SelectTypeId

        '--显示属性
        If m_bShowProperty Then
            ReadOtherProperty()
        End If
    End Sub

    ''' <summary>
    ''' Ids of the selected type's instances that existed before placement started. IdlingHandler
    ''' treats any instance not in this list as newly placed.
    ''' </summary>
    Public sectionElems As New List(Of Integer)()
    ''' <summary>
    ''' Set by the first document change after placement starts, so the Idling handler acts only
    ''' after something was actually created.
    ''' </summary>
    Public IdleFlag As Boolean = False
    ''' <summary>
    ''' Starts interactive placement of the selected type. The placement runs after this handler
    ''' returns, so the follow-up work is left to the event handlers below.
    ''' </summary>
    Private Sub BtnDraw()
        If m_SelectTypeId Is Nothing Then
            MsgBox("请先选择一种类型再进行绘制", , "提示")
            Exit Sub
        End If

        ' The snapshot is rebuilt on every draw, so only instances placed during this session
        ' count as new.
        sectionElems.Clear()

        Dim eles As IList(Of Element) = GetRevitElementClass.GetElementByType(m_app.ActiveUIDocument.Document, DirectCast(m_app.ActiveUIDocument.Document.GetElement(m_SelectTypeId), ElementType))
        If Not (eles Is Nothing OrElse eles.Count = 0) Then
            For Each e As Element In eles
                sectionElems.Add(e.Id.IntegerValue)
            Next
        End If


        Dim a As ElementType = CType(doc.GetElement(m_SelectTypeId), ElementType)
        m_app.ActiveUIDocument.PostRequestForElementTypePlacement(a)


        ' Removing before adding keeps repeated draws from attaching the handlers twice, which
        ' would run the follow-up twice.
        RemoveHandler m_app.Idling, AddressOf IdlingHandler
        RemoveHandler m_app.Application.DocumentChanged, AddressOf DocumentChangedForSomething
        AddHandler m_app.Idling, AddressOf IdlingHandler
        AddHandler m_app.Application.DocumentChanged, AddressOf DocumentChangedForSomething
    End Sub
    ''' <summary>
    ''' Runs on each idle tick but does nothing until DocumentChangedForSomething has set IdleFlag.
    ''' It then gives each new "施工段" instance of the selected type a height offset of
    ''' 0.32808398950131235 ft, which is 100 mm, and detaches itself.
    ''' </summary>
    Public Sub IdlingHandler(ByVal sender As Object, ByVal args As IdlingEventArgs)
        Dim uiapp As UIApplication = CType(sender, UIApplication)
        '这是一种思路，本质就是在函数完成绘制后重新通过 获取后赋值参数的程序
        If Not IdleFlag Then
            Return
        End If
        Dim eleList As IList(Of Element) = GetRevitElementClass.GetElementByType(uiapp.ActiveUIDocument.Document, DirectCast(uiapp.ActiveUIDocument.Document.GetElement(m_SelectTypeId), ElementType))
        If Not (eleList Is Nothing OrElse eleList.Count = 0) Then
            For i As Integer = 0 To eleList.Count - 1
                If RevitDBOClass.GetPropertyValue(eleList(i), "构件类型", doc) = "施工段" Then
                    If Not sectionElems.Contains(eleList(i).Id.IntegerValue) Then
                        '旧里面是真的，再次遍历时却没找到，说明是新创建的
                        Dim t As Transaction = New Transaction(uiapp.ActiveUIDocument.Document, "SetHEIGHTABOVELEVEL")
                        Try
                            t.Start()
                            ' Each new slab gets its own transaction. An error while setting the
                            ' parameter is caught, and the transaction is still committed in
                            ' Finally.
                            eleList(i).Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).[Set](0.32808398950131235)
                        Catch ex As Exception
                        Finally
                            t.Commit()
                        End Try

                    End If

                End If
            Next
        End If
        ' Resetting the flag and detaching make this a one-shot pass per draw. Placing more slabs
        ' afterwards in the same command is not adjusted.
        IdleFlag = False
        RemoveHandler uiapp.Idling, AddressOf IdlingHandler
    End Sub

    ''' <summary>
    ''' Arms the Idling pass on the first document change after BtnDraw and then detaches, so later
    ''' changes do not set the flag again.
    ''' </summary>
    Public Sub DocumentChangedForSomething(ByVal sender As Object, ByVal e As Autodesk.Revit.DB.Events.DocumentChangedEventArgs)
        IdleFlag = True
        RemoveHandler m_app.Application.DocumentChanged, AddressOf DocumentChangedForSomething
    End Sub

    '此处对重命名的功能
    Private Sub Dgv_CellValueChanged(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If Not m_bCellValueChangedMsg Then
            Exit Sub
        End If
        '修改的列索引为0时退出
        If (e.ColumnIndex = 0) Then
            Exit Sub
        End If

        ' This local shadows the field of the same name, so a rename does not change the current
        ' selection.
        Dim m_SelectTypeId = New ElementId(CInt(spf.TypeGrid.Rows(e.RowIndex).Cells(0).Value))
        Dim e1 As Element = doc.GetElement(m_SelectTypeId)
        Dim str As String = ""
        ' Static, so its value survives between calls. Writing m_oldValue back into the cell fires
        ' this handler a second time, and b makes that echo exit at once after a duplicate-name
        ' rejection.
        Static b As Boolean = False '布尔值标识是否触发本次的第二次事件
        If (e.ColumnIndex = 1) Then
            If b Then
                b = False
                Exit Sub
            End If
            '直接从DGV中取的，而不是用Txt.Text取的
            str = CStr(spf.TypeGrid.Rows(e.RowIndex).Cells(1).Value)
            ' Blank or whitespace-only names are rejected and the cell is reset. That reset
            ' arrives as a normal edit and renames the type back to m_oldValue.
            If (str = Nothing OrElse Replace(str, " ", "") = "") Then
                MsgBox("重命名不得为空", , "提示")
                spf.TypeGrid.Rows(e.RowIndex).Cells(1).Value = m_oldValue
                Exit Sub
            End If

            ' Any of these characters makes the name invalid, and the previous name is restored.
            Dim strlist = New String() {"\", ":", "{", "}", "[", "]", "|", ";", "<", ">", "?", "`", "~"}
            For Each s As String In strlist
                If str.Contains(s) Then
                    MsgBox("名称不能包含下列任一字符： \ : { } [ ] | ; < > ? ` ~ ", , "提示")
                    spf.TypeGrid.Rows(e.RowIndex).Cells(1).Value = m_oldValue
                    Return
                End If
            Next
            Dim p As Parameter = Nothing
            p = e1.Parameter(BuiltInParameter.SYMBOL_NAME_PARAM)
            If Not p Is Nothing Then
                Dim ts = New Transaction(doc, "Type ReName")
                ts.Start()
                Try
                    '先判断类型名重复，如果重复了则不改变属性值，后改
                    If str <> m_oldValue AndAlso m_TypeIdColl.Contains(str) Then

                        b = True
                        MsgBox("类型名重复", MsgBoxStyle.Critical)
                        spf.TypeGrid.Rows(e.RowIndex).Cells(1).Value = m_oldValue
                    Else
                        e1.Name = str
                        ' m_TypeIdColl is keyed by name, so the old key is removed and the id is
                        ' re-added under the new name to keep future duplicate checks correct.
                        m_TypeIdColl.Remove(m_oldValue)
                        m_TypeIdColl.Add(e1.Id, e1.Name)
                        Dim sectionFloorType As FloorType = CType(e1, FloorType)
                        ' The material is looked up by the new type name and reassigned, so the
                        ' colour lookup stays tied to the renamed type.
                        Dim cmterial1 = GeometryClass.GetSectionProMaterial(doc, sectionFloorType, sectionFloorType.Name)
                        sectionFloorType.Parameter(BuiltInParameter.MATERIAL_ID_PARAM).[Set](cmterial1.Id)
                    End If

                Catch ex As Exception
                    MsgBox("重命名出现异常", , "提示")
                Finally
                    ' The transaction commits in Finally, including after a caught error, so any
                    ' change made before the error is kept.
                    ts.Commit()
                End Try
            End If
        Else

        End If
    End Sub

    ''' <summary>
    ''' After the modal dialog closes, the combo items are reloaded. Each type's "施工段类型" list is
    ''' then trimmed to the entries that still exist.
    ''' </summary>
    Private Sub BtnSet()
        Dim aform = New AscriptionProjectFrm()
        aform.ShowDialog()
        GetAllPro()
        Dim sectionprojectlist As List(Of Autodesk.Revit.DB.Element) = Nothing
        sectionprojectlist = GetZsType()
        Dim ts = New Transaction(doc, "sort")
        ts.Start()
        For i As Integer = 0 To sectionprojectlist.Count - 1
            '首先求属性中所选的
            Dim att = RevitDBOClass.GetPropertyValue(sectionprojectlist(i), "施工段类型", doc)
            Dim res As String = ""
            ' The stored value is split on ", " (comma and space), the separator the rejoin below
            ' writes. For example, "A, B, C" with B gone from the list becomes "A, C". A value
            ' with no surviving entries becomes an empty string.
            Dim strs01() = Split(att, ", ")
            Dim listnew As New List(Of String)()
            For Each s In strs01
                If spf.RepositoryItemCheckedComboBoxEdit1.Items.Contains(s) Then
                    listnew.Add(s)
                End If
            Next
            For j As Integer = 0 To listnew.Count - 1
                If j = listnew.Count - 1 Then
                    res = res & listnew(j)
                Else
                    res = res & listnew(j) & ", "
                End If
            Next
            RevitDBOClass.SetPropertyValue(sectionprojectlist(i), "施工段类型", res, doc)
        Next
        ts.Commit()
        ReadOtherProperty()
    End Sub

    ''' <summary>
    ''' Writes one edited property-grid row back to the type in m_ChangeType. The row's Name decides
    ''' which parameter receives the value, and unknown rows commit an empty transaction.
    ''' </summary>
    Private Sub Pgc_CellValueChanged(ByVal e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs)
        If (m_ChangeType Is Nothing) Then
            Exit Sub
        End If

        Dim ts = New Transaction(doc, "ChangeProperty")
        ts.Start()
        If e.Row.Name = "Color" Then
            Dim m_FloorType = CType(doc.GetElement(m_ChangeType), FloorType)
            ' The colour edit changes the material found for this type's name and then assigns
            ' that material to the type, so the material's colour takes effect.
            Dim cndColor = GeometryClass.GetSectionProMaterial(doc, CType(doc.GetElement(m_ChangeType), FloorType), doc.GetElement(m_ChangeType).Name)
            Dim newcolor As System.Drawing.Color = CType(e.Value, System.Drawing.Color)
            cndColor.Color = New Autodesk.Revit.DB.Color(newcolor.R, newcolor.G, newcolor.B)

            m_FloorType.Parameter(BuiltInParameter.MATERIAL_ID_PARAM).[Set](cndColor.Id)
        ElseIf e.Row.Name = "LX" Then
            RevitDBOClass.SetPropertyValue(doc.GetElement(m_ChangeType), "施工段类型", e.Value.ToString(), doc)
        ElseIf e.Row.Name = "LC" Then
            '点击后弹框，等待选择层i
            RevitDBOClass.SetPropertyValue(doc.GetElement(m_ChangeType), "楼层ID", e.Value.ToString(), doc)
        ElseIf e.Row.Name = "SX" Then
            RevitDBOClass.SetPropertyValue(doc.GetElement(m_ChangeType), "顺序号", e.Value.ToString(), doc)
        ElseIf e.Row.Name = "BZ" Then
            RevitDBOClass.SetPropertyValue(doc.GetElement(m_ChangeType), "备注", e.Value.ToString(), doc)
        End If
        ts.Commit()
    End Sub

    ''' <summary>
    ''' Opens the level picker for the "楼层ID" row and writes the chosen floors back into that row as
    ''' a comma-joined string. Cancel leaves the row unchanged.
    ''' </summary>
    Private Sub RepositoryItemButtonEdit2_ButtonClick(ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim sectionlevels = New List(Of Autodesk.Revit.DB.Level)()
        Dim listf = New List(Of String)()
        sectionlevels = RevitFloorClass.GetFloorLevels(doc)
        Dim sectionselectlevel = New SelectLevelForm()
        sectionselectlevel.Init(sectionlevels, doc) '参数为所有标高，先展示所有标高
        Dim res = sectionselectlevel.ShowDialog()
        If res = System.Windows.Forms.DialogResult.OK Then
            '选择一个标高中的顺序，将选中的索引所对的值，保存在局部的字符串中，循环返回后，再赋值给textbox。
            For Each s In sectionlevels
                '获取到一的楼层编号
                Dim lev01 = RevitDBOClass.GetPropertyValue(s, "楼层编号", doc)
                '遍历所有选中索引（标红）
                For i As Integer = 0 To sectionselectlevel.FloorList.CheckedItems.Count - 1
                    Dim tempstr As String = sectionselectlevel.FloorList.CheckedItems(i).ToString
                    Dim list01() = Split(tempstr, "层")
                    Dim firststr = list01(0).Replace("第", "")
                    If firststr = lev01 Then
                        listf.Add(lev01)
                    End If
                Next
            Next
            Dim str = ""
            For j As Integer = 0 To listf.Count - 1
                If j = listf.Count - 1 Then
                    str = str & listf(j)
                Else
                    str = str & listf(j) & ","
                End If
            Next
            '重新赋值给标高
            spf.PropertyGridControl1.Rows("LC").Properties.Value = str

        ElseIf res = System.Windows.Forms.DialogResult.Cancel Then
        End If
    End Sub

    ''' <summary>
    ''' Swaps "顺序号" with the row above, relying on row k holding "顺序号" k+1 after UpdateTypeGrid. For
    ''' example, with index 2 selected, the selected type gets 2 and row 1 gets 3. The first row
    ''' cannot move up.
    ''' </summary>
    Private Sub BtnUp()
        If spf.TypeGrid.SelectedRows(0).Index = 0 Then
            Return
        End If
        Dim ts = New Transaction(doc, "SetSort")
        ts.Start()
        ' Writes to m_SelectTypeId, the last selected type, while the neighbour is taken from the
        ' highlighted grid row.
        RevitDBOClass.SetPropertyValue(doc.GetElement(m_SelectTypeId), "顺序号", (spf.TypeGrid.SelectedRows(0).Index).ToString(), doc)
        Dim id = CInt(spf.TypeGrid.Rows(spf.TypeGrid.SelectedRows(0).Index - 1).Cells(0).Value.ToString())
        RevitDBOClass.SetPropertyValue(doc.GetElement(New ElementId(id)), "顺序号", (spf.TypeGrid.SelectedRows(0).Index + 1).ToString(), doc)
        ts.Commit()
        UpdateTypeGrid()
    End Sub

    ''' <summary>
    ''' Mirror of BtnUp. For example, with index 1 selected, the selected type gets 3 and row 2 gets
    ''' 2. The last row cannot move down.
    ''' </summary>
    Private Sub BtnDown()
        '要判断选择了当前的最后一项进行的移动
        If spf.TypeGrid.SelectedRows(0).Index = spf.TypeGrid.RowCount - 1 Then
            Return
        End If
        Dim ts = New Transaction(doc, "SetSort")
        ts.Start()
        RevitDBOClass.SetPropertyValue(doc.GetElement(m_SelectTypeId), "顺序号", (spf.TypeGrid.SelectedRows(0).Index + 2).ToString(), doc)
        Dim id = CInt(spf.TypeGrid.Rows(spf.TypeGrid.SelectedRows(0).Index + 1).Cells(0).Value.ToString())
        RevitDBOClass.SetPropertyValue(doc.GetElement(New ElementId(id)), "顺序号", (spf.TypeGrid.SelectedRows(0).Index + 1).ToString(), doc)
        ts.Commit()
        UpdateTypeGrid()
    End Sub

    ''' <summary>
    ''' Returns the name Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "sp"
    End Function
End Class
