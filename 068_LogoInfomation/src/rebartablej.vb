' Builds a rebar schedule window for a Revit model. On load it groups every rebar by its host and
' sorts the host elements into five groups: 柱, 梁, 墙, 板 and 其它. Only groups found among the
' selected elements appear in the left grid, and the rebar rows appear in the DevExpress grid.
' Clicking a group, editing a 钢筋归类 cell or changing a style sets rebartablejhandler.enumDwg and
' raises one shared ExternalEvent, so Revit-side work runs later inside that handler. Remark edits
' are written straight to pub_Rebar_Info. Multi-row selection is tracked by hand in AllSelect,
' which reads Ctrl/Shift flags set by the key handlers.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports System.IO

Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Autodesk.Revit.DB.Structure

Imports RevitLib
Imports RevitGeometryLib

Public Class rebartablej
    ''' <summary>
    ''' Set to the form in the Load handler. Unlike IsOpen, it is not cleared when the form closes.
    ''' </summary>
    Public Shared diarebartable As rebartablej = Nothing
    ''' <summary>
    ''' Holds the form while it is open. The Load handler sets it and FormClosed resets it to
    ''' Nothing, so callers can test for an open table.
    ''' </summary>
    Public Shared IsOpen As rebartablej = Nothing
    ''' <summary>
    ''' True only while a form opened with IsSelect is showing. FormClosed resets it only in that
    ''' same mode.
    ''' </summary>
    Public Shared IsSelectOpen As Boolean = False
    ''' <summary>
    ''' Label of the group currently listed, taken from the first cell of the clicked DataGridView1
    ''' row. The default "" matches no row, so Load leaves the current row unchanged unless a caller
    ''' sets a label first.
    ''' </summary>
    Public getTypeName As String = ""
    ''' <summary>
    ''' Level names in the order GetRevitFloor returns them. RefreshNow walks them in this order, so
    ''' table rows come out grouped by level in that order.
    ''' </summary>
    Public getLevelName As New List(Of String)
    Public doc As Document
    Public uidoc As UIDocument
    Public isChange As Integer = 0
    ''' <summary>
    ''' The sender and e arguments are never read, which lets Load and BtnTableInstall_Click call
    ''' this with Nothing to reload whichever row is current.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        getTypeName = DataGridView1.CurrentRow.Cells(0).Value
        Init()
    End Sub
    ''' <summary>
    ''' Rebuilds all four shared lookups from scratch, so a call discards results from any earlier
    ''' call before PublicClass.GetclassDic refills them group by group.
    ''' </summary>
    Private Sub InitRebarData()
        newhostAndElem = New Dictionary(Of ElementId, List(Of ElementId))
        newhostAndElem1 = New Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId)))
        bhList = New List(Of Dictionary(Of String, List(Of ElementId)))
        newselectForm = New Dictionary(Of String, Dictionary(Of String, List(Of ElementId)))
        ' First pass maps each host id to the ids of every rebar it hosts, for example a beam
        ' hosting three bars gives one key with a list of three.
        Dim listrebar = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Structure.Rebar)).ToElementIds
        For Each elemid As ElementId In listrebar
            Dim elem2 As Element = doc.GetElement(elemid)
            Dim reabrec As Autodesk.Revit.DB.Structure.Rebar = doc.GetElement(elemid)
            Dim reabrecHost As ElementId = reabrec.GetHostId()
            ' In selection mode, bars whose host was not picked are skipped, so later grouping
            ' only ever sees picked hosts.
            If IsSelect Then
                If Not selectEleId.Contains(reabrecHost) Then
                    Continue For
                End If
            End If
            If Not newhostAndElem.ContainsKey(reabrecHost) Then
                newhostAndElem.Add(reabrecHost, New List(Of ElementId))
            End If
            newhostAndElem(reabrecHost).Add(elemid)
        Next
        Dim listelem As New List(Of Element)
        '柱
        listelem = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements.ToList
        listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Columns).ToElements)
        ' Each group call receives the same host map and the freshly reset collections, and the
        ' label passed here is the key that RefreshNow and the group grid use later.
        PublicClass.GetclassDic(doc, "柱", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm, newhostAndElem1, bhList)
        '梁
        listelem = New List(Of Element)
        listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements)
        PublicClass.GetclassDic(doc, "梁", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm, newhostAndElem1, bhList)
        '墙
        listelem = New List(Of Element)
        listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Walls).ToElements)
        PublicClass.GetclassDic(doc, "墙", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm, newhostAndElem1, bhList)
        '板
        listelem = New List(Of Element)
        listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Floors).ToElements)
        PublicClass.GetclassDic(doc, "板", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm, newhostAndElem1, bhList)
        '其它
        listelem = New List(Of Element)
        ' Generic models, structural connections and foundations all share the single 其它 label.
        listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_GenericModel).ToElements)
        listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructConnections).ToElements)
        listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFoundation).ToElements)
        PublicClass.GetclassDic(doc, "其它", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm, newhostAndElem1, bhList)
    End Sub
    ''' <summary>
    ''' Focused cells and selected rows take the system highlight colour. UseBackColor must be set
    ''' or DevExpress ignores the colour.
    ''' </summary>
    Public Sub SetGridViewAppearance(ByRef GridView1 As GridView)
        GridView1.Appearance.FocusedCell.BackColor = SystemColors.Highlight
        GridView1.Appearance.FocusedCell.Options.UseBackColor = True
        GridView1.Appearance.SelectedRow.BackColor = SystemColors.Highlight
        GridView1.Appearance.SelectedRow.Options.UseBackColor = True
    End Sub
    ''' <summary>
    ''' Load order matters here: shared handles and lookups are filled before the group list, level
    ''' list and handler references that later clicks depend on.
    ''' </summary>
    Private Sub RebarTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PublicClass.CalcLengConfig()
        SetGridViewAppearance(GridView2)
        If IsSelect Then
            IsSelectOpen = True
        End If

        IsOpen = Me
        diarebartable = Me
        InitRebarData()
        ' Row handle 0 starts selected, so ModifyStyle_Click has a target even before the user
        ' clicks a row.
        AllSelect.Add(0)
        Dim ListFloor As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc)
        Dim listName As New List(Of String)

        Dim listRebar As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Structure.Rebar)).ToElements.ToList
        Dim listHost As New List(Of Autodesk.Revit.DB.ElementId)

        ' Collects each distinct host id that carries at least one rebar in the whole model,
        ' ignoring selection mode.
        For i As Integer = 0 To listRebar.Count - 1 Step 1
            Dim RebarE As Autodesk.Revit.DB.Structure.Rebar = listRebar(i)
            If listHost.Contains(RebarE.GetHostId) Then
            Else
                listHost.Add(RebarE.GetHostId)
            End If
        Next
        Dim listHostPro As New List(Of Autodesk.Revit.DB.ElementId)

        Dim numRebar As Integer = 0
        Dim noWrong As Boolean = False
        Dim wrongFloor As Integer = 0
        For Each item In selectEleId
            If Not listHost.Contains(item) Then
                wrongFloor += 1
            End If
        Next

        ' The group list is built only from selectEleId, in both modes. If the caller fills
        ' nothing there, no group is found and the form closes itself.
        For Each item In selectEleId
            Dim elem As Element = doc.GetElement(item)
            Dim reflst As New List(Of Reference)
            reflst.Add(New Reference(elem))
            listHostPro.Add(item)
            ' Category id integer values are mapped onto the same five labels used by
            ' InitRebarData. An element whose category matches none of the cases is still kept in
            ' listHostPro.
            Select Case elem.Category.Id.IntegerValue
                Case -2001330, -2000100
                    If Not listName.Contains("柱") Then
                        listName.Add("柱")
                    End If
                Case -2001320
                    If Not listName.Contains("梁") Then
                        listName.Add("梁")
                    End If
                Case -2000011
                    If Not listName.Contains("墙") Then
                        listName.Add("墙")
                    End If
                Case -2000032
                    If Not listName.Contains("板") Then
                        listName.Add("板")
                    End If
                Case -2001300, -2009030, -2000151
                    If Not listName.Contains("其它") Then
                        listName.Add("其它")
                    End If
            End Select
        Next

        ' With no recognised group there is nothing to list, so the form closes before the handler
        ' or grids are touched.
        If listName.Count = 0 Then
            Me.Close()
            Return
        End If
        ' The handler keeps a reference to this form and UI document, so work it does on a later
        ' ExternalEvent can read the grids back.
        m_Handler.RebarTableFrm = Me
        m_Handler.uidoc = uidoc
        For i As Integer = 0 To listName.Count - 1
            Dim value As String = listName(i)
            If value Is Nothing Or value = "" Then Continue For
            DataGridView1.Rows.Add(value)

        Next
        ' Levels without a name are skipped. A repeated name would make Dictionary.Add on
        ' ComFloorCol throw.
        For i As Integer = 0 To ListFloor.Count - 1
            Dim floor = ListFloor(i)
            If floor.mName Is Nothing Or floor.mName = "" Then Continue For
            Dim key = floor.mName
            getLevelName.Add(key)
            ComFloorCol.Add(key, floor.mElementId)
        Next
        ' Table data is built per level and per group from the lookups InitRebarData filled, then
        ' handed to a separate modeless ctrlishide window along with the picked hosts.
        Dim listSource = GetDataByFloor.GetDataByFloorAndTypej(getLevelName, listName, doc, newhostAndElem, newselectForm, newhostAndElem1)
        Dim newId = New ctrlishide With {
            .doc = doc,
            .uidoc = uidoc,
            .host = listHostPro,
            .data = listSource
            }
        newId.Show()
        getTypeList = listName
        ' If a caller preset getTypeName, the matching group row becomes current, so the following
        ' CellClick loads that group.
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            If getTypeName = DataGridView1.Rows(i).Cells(0).Value Then
                DataGridView1.CurrentCell = DataGridView1.Rows(i).Cells(0)
            End If
        Next
        DataGridView1_CellClick(Nothing, Nothing)
        StteingTableColunmVibie()
    End Sub
    ''' <summary>
    ''' Applies saved column settings. The value "-1" or a missing visibleColumn key leaves every
    ''' column, and its unit suffix, untouched.
    ''' </summary>
    Sub StteingTableColunmVibie()
        Dim lengNum As String = "毫米单位"
        ' Length unit defaults to millimetres unless the settings store a "lengchange" value.
        If PublicClass.RebarTableStteingDic.ContainsKey("lengchange") Then
            lengNum = PublicClass.RebarTableStteingDic("lengchange")
        End If
        If PublicClass.RebarTableStteingDic.ContainsKey("visibleColumn") Then
            If PublicClass.RebarTableStteingDic("visibleColumn") <> "-1" Then
                ' Unit suffixes are stripped from both the saved names and the captions so a
                ' column still matches after the unit changes, for example "下料长度(cm)" matches
                ' caption "下料长度(mm)".
                Dim listColunm As List(Of String) = PublicClass.RebarTableStteingDic("visibleColumn").Replace("(mm)", "").Replace("(cm)", "").Split(",").ToList
                Dim index As Integer = 1
                ' Visible columns get VisibleIndex 1, 2, 3… in grid column order, not in the order
                ' of the saved list. Any column not named is hidden.
                For i = 0 To GridView2.Columns.Count - 1
                    Dim caption = GridView2.Columns(i).Caption.Replace("(mm)", "").Replace("(cm)", "")
                    If Not listColunm.Contains(caption) Then
                        GridView2.Columns(i).Visible = False
                    Else
                        GridView2.Columns(i).Visible = True
                        GridView2.Columns(i).VisibleIndex = index
                        index += 1
                    End If
                    ' Only these two columns carry a unit. Their caption is rebuilt with "(mm)"
                    ' for 毫米单位 and "(cm)" for any other setting.
                    If caption = "下料长度" Or caption = "钢筋简图" Then
                        If lengNum = "毫米单位" Then
                            GridView2.Columns(i).Caption = caption & "(mm)"
                        Else
                            GridView2.Columns(i).Caption = caption & "(cm)"
                        End If
                    End If
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Acts on the rows in AllSelect. node is the same list object, so adding 0 when it is empty
    ''' also adds 0 to AllSelect.
    ''' </summary>
    Private Sub ModifyStyle_Click(sender As Object, e As EventArgs) Handles ModifyStyle.Click
        '先修改下料数据，再在视图中添加
        Dim Newmodel As New RebarStyleModify
        Newmodel.getTypeName = getTypeName
        Dim listTable As New List(Of RebarDataClass)
        Dim node As List(Of Integer) = AllSelect
        If GridView2.RowCount = 0 Then
            MsgBox("当前表格无数据！", , "提示")
            Return
        End If
        If node.Count = 0 Then
            node.Add(0)
        End If
        Dim ListREBARID As New List(Of String)
        ' The dialog preselects the style shared by every chosen row, or "" when they differ, for
        ' example styles A, A, B give "".
        Newmodel.ComboBox1First = GridView2.GetRow(node(0)).RebarStyle
        For i As Integer = 0 To node.Count - 1
            Dim elem As RebarDataClass = GridView2.GetRow(node(i))
            If elem.RebarStyle <> Newmodel.ComboBox1First Then
                Newmodel.ComboBox1First = ""
            End If
            ListREBARID.Add(elem.REbarID)
            listTable.Add(elem)
        Next
        If Newmodel.ShowDialog = DialogResult.Cancel Then
            Return
        End If
        Dim newstyle As String = Newmodel.ComboBox1.Text
        Dim Beizhu As String = Newmodel.TextBox1.Text
        ' The chosen style and remark are written into each row object, which changes what the
        ' grid shows.
        For i As Integer = 0 To node.Count - 1
            Dim elem As RebarDataClass = GridView2.GetRow(node(i))
            If elem.RebarStyle <> Newmodel.ComboBox1First Then
                Newmodel.ComboBox1First = ""
            End If
            elem.Remark = Beizhu
            elem.RebarStyle = newstyle
        Next
        ' Only the remark is stored back, as column bz of pub_Rebar_Info matched by the row's
        ' TableId, with single quotes doubled inside the literals.
        For Each elem As RebarDataClass In listTable
            Dim tableid As String = elem.TableId
            Dim strsetSQL As String = "update pub_Rebar_Info set " & "bz='" & Replace(elem.Remark, "'", "''") & "' where id='" & Replace(tableid, "'", "''") & "'"
            SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(strsetSQL, True, "", CommandType.Text)
        Next
        GridControl2.RefreshDataSource()
        ' Mode 0 tells the handler to apply setnewStyle to the listed rebar numbers. It runs after
        ' Raise, once Revit processes the external event.
        m_Handler.enumDwg = 0
        m_Handler.listOfBh = ListREBARID
        rebartablejhandler.getBhList = bhList
        m_Handler.setnewStyle = newstyle
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' One handler and one ExternalEvent serve every action on this form. Each caller sets enumDwg
    ''' and its inputs on the handler before Raise, so the last values set before the event runs are
    ''' the ones used.
    ''' </summary>
    Public m_Handler As New rebartablejhandler
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    ''' <summary>
    ''' Level name to level element id, filled in Load from GetRevitFloor.
    ''' </summary>
    Public ComFloorCol As New Dictionary(Of String, ElementId)
    Public getTypeList As New List(Of String)
    ''' <summary>
    ''' Changes are routed by column caption, so renaming either caption would silently stop its
    ''' action.
    ''' </summary>
    Private Sub GridView2_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles GridView2.CellValueChanged, GridView2.CellValueChanged
        If e.Column.Caption = "钢筋归类" Then
            Dim elemid As RebarDataClass = GridView2.GetRow(e.RowHandle)
            m_Handler.newGrid = elemid
            ' Mode 1 passes the edited row object itself, and the handler reads the new
            ' classification from it.
            rebartablejhandler.getBhList = bhList
            m_Handler.enumDwg = 1
            m_ExEvent.Raise()
        End If
        If e.Column.Caption = "备注" Then
            Dim rebartableDataClass = CType(GridView2.GetRow(e.RowHandle), RebarDataClass)
            Dim tableid As String = rebartableDataClass.TableId
            Dim elembz As String = rebartableDataClass.Remark
            ' A remark edit is saved at once to bz of pub_Rebar_Info for that row's TableId.
            Dim strSQl As String = "update pub_Rebar_Info set bz='" & Replace(elembz, "'", "''") & "' where id='" & Replace(tableid, "'", "''") & "'"
            SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(strSQl, True, "", CommandType.Text)

        End If
    End Sub
    ''' <summary>
    ''' Group label to level name to element ids, as read by RefreshNow.
    ''' </summary>
    Public newselectForm As New Dictionary(Of String, Dictionary(Of String, List(Of ElementId)))
    ''' <summary>
    ''' Host id to a dictionary whose keys are comma-joined rebar descriptors and whose values are
    ''' the rebar ids sharing that descriptor.
    ''' </summary>
    Public newhostAndElem1 As New Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId)))
    ''' <summary>
    ''' The per-host descriptor dictionaries collected during grouping, handed to rebartablejhandler
    ''' before each raise that needs them.
    ''' </summary>
    Public bhList As New List(Of Dictionary(Of String, List(Of ElementId)))
    ''' <summary>
    ''' Host id to ids of the rebar it hosts, limited to picked hosts in selection mode.
    ''' </summary>
    Public newhostAndElem As New Dictionary(Of ElementId, List(Of ElementId))
    ''' <summary>
    ''' Set to the grid's own data list after a row is moved up or down.
    ''' </summary>
    Public listDataForExcel As New List(Of RebarDataClass)
    Public commandData As ExternalCommandData
    ''' <summary>
    ''' Ids of the elements picked for the table. They are a filter only when IsSelect is True, but
    ''' Load always derives the group list from them.
    ''' </summary>
    Public selectEleId As New HashSet(Of ElementId)
    ''' <summary>
    ''' Finds the rebar behind the double-clicked row, works out which host to show, then selects
    ''' and zooms to them in Revit.
    ''' </summary>
    Private Sub GridView2_DoubleClick(sender As Object, e As EventArgs) Handles GridView2.DoubleClick
        Dim getInRow1 As Integer() = GridView2.GetSelectedRows()
        If getInRow1 Is Nothing OrElse getInRow1.Length = 0 Then Return
        Dim ElemBh = CType(GridView2.GetRow(getInRow1(0)), RebarDataClass)
        If ElemBh Is Nothing Then Return
        Dim elembh2 As String = ElemBh.REbarID
        Dim elemModl As String = ElemBh.Host
        Dim listelem As New List(Of ElementId)
        ' Keys are matched as strings against the row's Host text, and descriptors are matched on
        ' their first comma field against the row's REbarID.
        For Each elemID As ElementId In newhostAndElem1.Keys
            If elemID.ToString <> elemModl Then Continue For
            Dim elemdic As Dictionary(Of String, List(Of ElementId)) = newhostAndElem1(elemID)
            For Each strKey As String In elemdic.Keys
                Dim ListStr = strKey.Split(",").ToList
                If elembh2 = ListStr(0) Then
                    listelem.AddRange(newhostAndElem1(elemID)(strKey))
                End If
            Next
        Next
        Dim getRebar As Autodesk.Revit.DB.Structure.Rebar = doc.GetElement(listelem(0))
        If getRebar Is Nothing Then Return
        Dim elem3 As Element = Nothing
        Dim elem4 As Element = doc.GetElement(getRebar.GetHostId)
        Dim IsBottomBar As Boolean = False
        Dim listBeamHoop As New List(Of ElementId)
        ' For 梁 bars that GetIsHoop reports false, the host may not be the beam the bar lies in,
        ' so the beam is found by projecting a bar point onto beam faces.
        If getTypeName = "梁" Then
            IsBottomBar = PublicClass.GetIsHoop(getRebar)
            If Not IsBottomBar Then
                Dim Centcurve = CType(elem4.Location, LocationCurve).Curve
                GeometryOperation.ExtendCurve(Centcurve, 0.001, 2, 999)
                Dim rebarCurves = RevitVersionClass.GetCenterlineCurves(getRebar, False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0)
                Dim Options As New Options
                Dim GetLine As New List(Of Curve)
                ' Only bound segments of the same curve kind as the beam axis are kept, lines for
                ' a straight beam and arcs for a curved one.
                For Each Eachcurve In rebarCurves
                    If TypeOf Eachcurve Is Line AndAlso TypeOf Centcurve Is Line Then
                        Dim l0 As Line = Eachcurve
                        If Not l0.IsBound Then Continue For
                        GetLine.Add(l0)
                    ElseIf TypeOf Eachcurve Is Arc AndAlso TypeOf Centcurve Is Arc Then
                        Dim Arc0 As Arc = Eachcurve
                        If Not Arc0.IsBound Then Continue For
                        GetLine.Add(Arc0)
                    End If
                Next
                ' Only a straight beam axis is handled further. For an arc axis elem3 stays
                ' Nothing and nothing is selected.
                If TypeOf Centcurve Is Line Then
                    If GetLine.Count = 1 Then
                        ' With one segment, its midpoint is projected onto the host's top and
                        ' bottom faces. Face.Project returns Nothing when the point falls outside
                        ' the face, so a hit on either face keeps the host.
                        Dim p1 = GetLine(0).Evaluate(0.5, True)
                        Dim bottomFace = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, elem4)(0)
                        Dim topFace = GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, elem4)(0)
                        Dim TopResult As IntersectionResult = topFace.Project(p1)
                        Dim BottResult As IntersectionResult = bottomFace.Project(p1)
                        If Not TopResult Is Nothing Or Not BottResult Is Nothing Then
                            elem3 = elem4
                        Else
                            ' Otherwise the beams returned by GetBeamList are tried in order, and
                            ' the first whose top or bottom face takes the projection wins.
                            Dim listBeamModel As List(Of Element) = PublicClass.GetBeamList(getRebar, doc)
                            For Each elem5 As Element In listBeamModel
                                Dim centLine2 As Curve = CType(elem5.Location, LocationCurve).Curve
                                Dim bottomFace51 = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, elem5)(0)
                                Dim topFace52 = GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, elem5)(0)
                                Dim TopResult2 As IntersectionResult = topFace52.Project(p1)
                                Dim BottResult2 As IntersectionResult = bottomFace51.Project(p1)
                                If Not TopResult2 Is Nothing Or Not BottResult2 Is Nothing Then
                                    elem3 = elem5
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        Dim Beamdirection As XYZ = CType(Centcurve, Line).Direction.Normalize
                        For Each LineSingle As Line In GetLine
                            Dim projectdirection As XYZ = LineSingle.Direction.Normalize
                            Dim Dotproduct As Double = Beamdirection.X * projectdirection.X + Beamdirection.Y * projectdirection.Y + Beamdirection.Z * projectdirection.Z

                            ' Only segments parallel or antiparallel to the beam pass: |dot ∓ 1| <
                            ' 0.01 allows about 8 degrees, so dot 0.995 passes and 0.98 fails.
                            ' Later passing segments can overwrite the beam found by earlier ones.
                            If Math.Abs(Dotproduct - 1) < 0.01 OrElse Math.Abs(Dotproduct + 1) < 0.01 Then
                                Dim p1 = LineSingle.Evaluate(0.5, True)
                                Dim bottomFace = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, elem4)(0)
                                Dim topFace = GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, elem4)(0)
                                Dim TopResult As IntersectionResult = topFace.Project(p1)
                                Dim BottResult As IntersectionResult = bottomFace.Project(p1)
                                If Not TopResult Is Nothing Or Not BottResult Is Nothing Then
                                    elem3 = elem4
                                Else
                                    Dim listBeamModel As List(Of Element) = PublicClass.GetBeamList(getRebar, doc)
                                    For Each elem5 As Element In listBeamModel
                                        Dim centLine2 As Curve = CType(elem5.Location, LocationCurve).Curve
                                        Dim bottomFace51 = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, elem5)(0)
                                        Dim topFace52 = GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, elem5)(0)
                                        Dim TopResult2 As IntersectionResult = topFace52.Project(p1)
                                        Dim BottResult2 As IntersectionResult = bottomFace51.Project(p1)
                                        If Not TopResult2 Is Nothing Or Not BottResult2 Is Nothing Then
                                            elem3 = elem5
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Next


                    End If
                End If
            Else
                elem3 = elem4
            End If
        Else
            elem3 = elem4
        End If
        ' Nothing is selected when no host or beam was resolved.
        Dim listAddSelect As New List(Of ElementId)
        If Not elem3 Is Nothing Then
            ' When the focused column is 构件名称, the selection becomes that one host or beam instead
            ' of the row's rebar.
            If GridView2.FocusedColumn.ToString = "构件名称" Then
                listelem.Clear()
                listelem.Add(elem3.Id)
            End If
            uidoc.Selection.SetElementIds(listelem)
            uidoc.ShowElements(listelem)
        End If
    End Sub
    ''' <summary>
    ''' Zooms the open view that matches the active view to the element's box grown by Range on
    ''' every axis. For example, min (0,0,0) and max (10,2,3) with Range 5 give (-5,-5,-5) to
    ''' (15,7,8).
    ''' </summary>
    Shared Sub CenterInView1(uiDoc As UIDocument, elem As Element, Optional Range As Double = 5)
        Dim doc1 As Document = uiDoc.Document
        Dim uiViews = uiDoc.GetOpenUIViews()
        If uiViews Is Nothing OrElse uiViews.Count = 0 Then Return
        Dim ani As New XYZ(Range, Range, Range)
        Dim uiv As UIView = Nothing
        Dim boundbox As BoundingBoxXYZ = Nothing
        For Each item As UIView In uiViews
            ' Only the active view is used. If the element has no box there, the method returns
            ' without zooming.
            If Not item.ViewId.Equals(doc1.ActiveView.Id) Then Continue For
            uiv = item
            boundbox = elem.BoundingBox(doc1.ActiveView)
            If Not boundbox Is Nothing Then Exit For
        Next
        If boundbox Is Nothing Then Return
        boundbox.Min -= ani
        boundbox.Max += ani
        uiv.ZoomAndCenterRectangle(boundbox.Min, boundbox.Max)
    End Sub
    ''' <summary>
    ''' Mode 4 is the reload request used by group clicks and refreshes. The actual loading happens
    ''' in the handler when Revit processes the event.
    ''' </summary>
    Public Sub Init()
        m_Handler.enumDwg = 4
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Rebuilds every lookup under a marquee progress. An exception is shown but the reload still
    ''' goes on, with the first group row made current.
    ''' </summary>
    Private Sub Refresh_Click(sender As Object, e As EventArgs) Handles Refresh.Click
        BaseControlLib.Progress.MarqueeProgress.Start()
        BaseControlLib.Progress.MarqueeProgress.SetTipInfo("正在刷新，请稍等。")
        Try
            InitRebarData()
        Catch ex As Exception
            MsgBox(ex.ToString, , "提示")
        End Try

        Dim oldView As String = ""
        If DataGridView1.Rows.Count > 0 Then
            DataGridView1.CurrentCell = DataGridView1.Rows(0).Cells(0)
            oldView = DataGridView1.Rows(0).Cells(0).Value
        End If
        Init()
        BaseControlLib.Progress.MarqueeProgress.close()
        MessageBox.Show("刷新成功", "提示")
    End Sub

    ''' <summary>
    ''' Rebuilds only the current group into fresh dictionaries, then merges them back so other
    ''' groups' data stays as it was.
    ''' </summary>
    Private Sub RefreshNow_Click(sender As Object, e As EventArgs) Handles RefreshNow.Click
        Dim strView As String = DataGridView1.CurrentRow.Cells(0).Value
        Dim listTable As New List(Of RebarDataClass)
        Dim rebar As New RebarData
        Dim newselectForm1 As New Dictionary(Of String, Dictionary(Of String, List(Of ElementId)))
        Dim newhostAndElem2 As New Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId)))
        Dim listelem As New List(Of Element)
        newhostAndElem = New Dictionary(Of ElementId, List(Of ElementId))
        Dim listrebar = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Structure.Rebar)).ToElementIds
        For Each elemid As ElementId In listrebar
            Dim elem2 As Element = doc.GetElement(elemid)
            Dim reabrec As Autodesk.Revit.DB.Structure.Rebar = doc.GetElement(elemid)
            Dim reabrecHost As ElementId = reabrec.GetHostId()
            ' The host map is filtered the same way InitRebarData does it and replaces the shared
            ' one.
            If IsSelect Then
                If Not selectEleId.Contains(reabrecHost) Then
                    Continue For
                End If
            End If
            If Not newhostAndElem.ContainsKey(reabrecHost) Then
                newhostAndElem.Add(reabrecHost, New List(Of ElementId))
            End If
            newhostAndElem(reabrecHost).Add(elemid)
        Next
        If strView = "柱" Then
            listelem = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements.ToList
            listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Columns).ToElements)
            PublicClass.GetclassDic(doc, "柱", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm1, newhostAndElem2, bhList)
        ElseIf strView = "梁" Then
            '梁
            listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements)
            PublicClass.GetclassDic(doc, "梁", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm1, newhostAndElem2, bhList)
        ElseIf strView = "墙" Then
            '墙
            listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Walls).ToElements)
            PublicClass.GetclassDic(doc, "墙", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm1, newhostAndElem2, bhList)
        ElseIf strView = "板" Then
            '板
            listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Floors).ToElements)
            PublicClass.GetclassDic(doc, "板", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm1, newhostAndElem2, bhList)
        ElseIf strView = "其它" Then
            listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFoundation).ToElements)
            listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructConnections).ToElements)
            listelem.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_GenericModel).ToElements)
            PublicClass.GetclassDic(doc, "其它", listelem, selectEleId, IsSelect, newhostAndElem, newselectForm1, newhostAndElem2, bhList)
        End If
        ' Hosts found now overwrite their old descriptor entries and new hosts are added. Hosts no
        ' longer found keep their old entries.
        For Each key As ElementId In newhostAndElem2.Keys
            If newhostAndElem1.ContainsKey(key) Then
                newhostAndElem1(key) = newhostAndElem2(key)
            Else
                newhostAndElem1.Add(key, newhostAndElem2(key))
            End If
        Next
        '构件转表格
        If newselectForm1.Count <> 0 Then
            If newselectForm1.ContainsKey(strView) Then
                ' Rows are gathered level by level in getLevelName order, and the refreshed level
                ' map replaces the stored one for this group.
                For Each floor1 As String In getLevelName
                    Dim dic1 As Dictionary(Of String, List(Of ElementId)) = newselectForm1(strView)
                    If dic1.ContainsKey(floor1) Then
                        Dim list3 As List(Of ElementId) = dic1(floor1)
                        PublicClass.GetReabrInfo(doc, list3, newhostAndElem2, listTable)
                    End If
                    If newselectForm.ContainsKey(strView) Then
                        newselectForm(strView) = dic1
                    End If

                Next
            End If
            ' The grid keeps its old data when the rebuild produced no group at all.
            GridControl2.DataSource = listTable
        End If
    End Sub
    ''' <summary>
    ''' Builds the same lookups as PublicClass.GetclassDic for one group, but counts rebar from the
    ''' whole model with no selection filter.
    ''' </summary>
    Public Sub GetclassDic1(key As String, list As List(Of Element), ByRef classDic As Dictionary(Of String, Dictionary(Of String, List(Of ElementId))), ByRef newhostAndElemOne As Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId))))
        Dim listrebar = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Structure.Rebar)).ToElementIds
        Dim newhostAndElem As New Dictionary(Of ElementId, List(Of ElementId))
        For Each elemid As ElementId In listrebar
            Dim elem2 As Element = doc.GetElement(elemid)
            Dim reabrec As Autodesk.Revit.DB.Structure.Rebar = doc.GetElement(elemid)
            Dim reabrecHost As ElementId = reabrec.GetHostId()
            If Not newhostAndElem.ContainsKey(reabrecHost) Then
                newhostAndElem.Add(reabrecHost, New List(Of ElementId))
            End If
            newhostAndElem(reabrecHost).Add(elemid)
        Next

        Dim elemClass As New Dictionary(Of String, List(Of ElementId))
        ' Elements with no level are left out of the level map but are still processed for rebar
        ' below.
        For Each elem As Element In list
            Dim planLevel As Level = RevitLib.RevitFloorClass.GetElemLevel(doc, elem)
            If planLevel Is Nothing Then Continue For
            If Not elemClass.ContainsKey(planLevel.Name) Then
                elemClass.Add(planLevel.Name, New List(Of ElementId))
            End If
            elemClass(planLevel.Name).Add(elem.Id)
        Next
        ' An existing entry for the label is kept, so only the first call per label fills
        ' classDic.
        If Not classDic.ContainsKey(key) Then
            classDic.Add(key, elemClass)
        End If
        '将构件和钢筋分类
        For Each elem1 As Element In list
            If newhostAndElem.ContainsKey(elem1.Id) Then
                Dim dic As New Dictionary(Of String, List(Of ElementId))
                Dim list1 = newhostAndElem(elem1.Id)
                For Each elemid1 As ElementId In list1
                    Dim elem1t As Element = doc.GetElement(elemid1)
                    Dim reabr As Autodesk.Revit.DB.Structure.Rebar = doc.GetElement(elemid1)
                    Dim hostId As String = reabr.GetHostId.ToString
                    Dim Str As String = ""

                    Dim isHoop As Boolean = False
                    ' The descriptor is "number,hostId,className", for example "3,12345,C". With
                    ' no 钢筋编号 parameter it is just ",C", so its first field is empty.
                    If elem1t.GetParameters("钢筋编号").Count > 0 Then
                        Str = elem1t.GetParameters("钢筋编号")(0).AsString & "," & hostId


                    End If
                    isHoop = PublicClass.GetIsHoop(elem1t)
                    Dim listid As New List(Of ElementId)
                    Dim tpe As String = PublicClass.GetRebarClassName(doc, elem1t, isHoop, key)
                    Str = Str & "," & tpe
                    If Not dic.ContainsKey(Str) Then
                        dic.Add(Str, New List(Of ElementId))
                    End If
                    dic(Str).Add(elemid1)
                Next
                ' A host already present keeps its old dictionary, and bhList only gains
                ' dictionaries for newly added hosts.
                If Not newhostAndElemOne.ContainsKey(elem1.Id) Then
                    newhostAndElemOne.Add(elem1.Id, dic)
                    bhList.Add(dic)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Lists every column in the settings dialog with visible ones checked. On OK the saved
    ''' settings are applied again and the current group is reloaded.
    ''' </summary>
    Private Sub BtnTableInstall_Click(sender As Object, e As EventArgs) Handles BtnTableInstall.Click
        Dim model As New RebarTableFrm
        For i As Integer = 0 To GridView2.Columns.Count - 1
            Dim column As GridColumn = GridView2.Columns(i)
            If column.Visible Then
                model.TreeList1.AppendNode(New Object() {column.Caption}, -1, CheckState.Checked)
            Else
                model.TreeList1.AppendNode(New Object() {column.Caption}, -1)
            End If
        Next
        If model.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            StteingTableColunmVibie()
            DataGridView1_CellClick(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Moves the focused row up one place in the grid's data list. Sorting is cleared first so the
    ''' displayed order matches list order, for example index 3 swaps with index 2 and focus
    ''' follows.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        GridView2.ClearSorting()
        Dim ind As Integer = GridView2.GetFocusedDataSourceRowIndex
        GridView2.SelectRow(ind)
        If ind > 0 Then
            Dim newListData = CType(GridControl2.DataSource, List(Of RebarDataClass))
            Dim data1 = newListData(ind)
            newListData(ind) = newListData(ind - 1)
            newListData(ind - 1) = data1
            listDataForExcel = newListData
            GridControl2.Refresh()
            GridControl2.RefreshDataSource()
            GridView2.MovePrev()
        End If
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        GridView2.ClearSorting()
        Dim newListData = CType(GridControl2.DataSource, List(Of RebarDataClass))
        Dim ind As Integer = GridView2.GetFocusedDataSourceRowIndex
        GridView2.SelectRow(ind)
        ' The guard keeps the last row, and a negative index when nothing is focused, from being
        ' moved down.
        If ind < newListData.Count - 1 And ind >= 0 Then
            Dim data1 = newListData(ind)
            newListData(ind) = newListData(ind + 1)
            newListData(ind + 1) = data1
            listDataForExcel = newListData
            GridControl2.Refresh()
            GridControl2.RefreshDataSource()
            GridView2.MoveNext()
        End If
    End Sub

    Private Sub RepositoryItemPictureEdit2_DoubleClick(sender As Object, e As EventArgs) Handles RepositoryItemPictureEdit2.DoubleClick

    End Sub

    ''' <summary>
    ''' The bitmap is redrawn from the row's ThNumber, TableId and Tx after the dialog closes,
    ''' whatever it returned. Closing the editor lets the picture cell show the new image.
    ''' </summary>
    Private Sub RepositoryItemPictureEdit1_DoubleClick(sender As Object, e As EventArgs) Handles RepositoryItemPictureEdit1.DoubleClick
        Dim imgSet As New NewImgSet
        Dim row = CType(GridView2.GetFocusedRow(), RebarDataClass)
        imgSet.objData = row
        imgSet.ShowDialog()
        ImgPublicClass.DrawBitMapValue(row.ThNumber, row.TableId, row.Tx)
        GridView2.CloseEditor()
        GridView2.RefreshData()
    End Sub
    Public IsSelect As Boolean = False
    ''' <summary>
    ''' IsSelectOpen is reset only when this form was the selection-mode one.
    ''' </summary>
    Private Sub RebarTable_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If IsSelect Then
            IsSelectOpen = False
        End If

        IsOpen = Nothing
    End Sub
    ''' <summary>
    ''' Row handles treated as selected by ModifyStyle_Click and painted by RowCellStyle. This list
    ''' is kept apart from the grid's own selection.
    ''' </summary>
    Public AllSelect As New List(Of Integer)
    Public CtrlButton As Boolean = False
    Public ShiftButton As Boolean = False
    ''' <summary>
    ''' Ctrl adds the clicked row. Shift adds every handle from the last added one to the clicked
    ''' one, for example last 2 and click 5 add 3, 4 and 5. A plain click starts over with just the
    ''' clicked row.
    ''' </summary>
    Private Sub GridView2_Click(sender As Object, e As EventArgs) Handles GridView2.Click
        If CtrlButton Then
            If Not AllSelect.Contains(GridView2.FocusedRowHandle) Then
                AllSelect.Add(GridView2.FocusedRowHandle)
            End If
        ElseIf Not CtrlButton And ShiftButton Then
            If AllSelect.Count = 0 Then
                AllSelect.Add(GridView2.FocusedRowHandle)
            Else
                Dim firstIndex As Integer = AllSelect.Last
                Dim ValueSelect As Integer = GridView2.FocusedRowHandle
                Dim minValue As Integer = Math.Min(firstIndex, ValueSelect)
                Dim maxValue As Integer = Math.Max(firstIndex, ValueSelect)
                For i As Integer = minValue To maxValue
                    If Not AllSelect.Contains(i) Then
                        AllSelect.Add(i)
                    End If
                Next
            End If
        ElseIf Not CtrlButton And Not ShiftButton Then
            AllSelect.Clear()
            AllSelect.Add(GridView2.FocusedRowHandle)
        End If
        ' Refreshing makes the grid repaint, so RowCellStyle shows the new selection.
        GridControl2.RefreshDataSource()

    End Sub
    Private Sub GridView2_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles GridView2.RowCellStyle
        ' The 构件名称 column keeps its normal colour. Every other cell is blue when its row is in
        ' AllSelect and white otherwise.
        If e.Column.ToString = "构件名称" Then Return
        If AllSelect.Contains(e.RowHandle) Then
            e.Appearance.BackColor = System.Drawing.Color.FromArgb(0, 120, 215)
        Else
            e.Appearance.BackColor = System.Drawing.Color.White
        End If
        Dim dir As Integer = 0
    End Sub
    Private Sub GridView2_KeyDown(sender As Object, e As KeyEventArgs) Handles GridView2.KeyDown
        ' Modifiers must equal Ctrl or Shift exactly, so Ctrl+Shift together sets neither flag and
        ' the next click acts as a plain click.
        If e.Modifiers = Keys.Control Then
            CtrlButton = True
        ElseIf e.Modifiers = Keys.Shift Then
            ShiftButton = True
        End If
    End Sub
    ''' <summary>
    ''' Any key release clears both flags, even the release of a different key.
    ''' </summary>
    Private Sub GridView2_KeyUp(sender As Object, e As KeyEventArgs) Handles GridView2.KeyUp
        CtrlButton = False
        ShiftButton = False
    End Sub
End Class
