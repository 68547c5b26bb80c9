' Window that lists rebar by level and by host category (柱, 梁, 墙, 板, 其它) and hands every
' Revit-side job to one shared external event handler. On load it gathers host elements per
' category into HostRebarDic, fills the level grid and the category combo, and then calls Init.
' Init, which also runs on every level click or category change, raises the handler with code 4.
' Other buttons first set a different enumDwg code and any payload fields on m_Handler, then call
' Raise, so Revit runs the handler later in API context. Remark edits go straight to
' pub_Rebar_Info, and row highlighting and multi-select are tracked by hand in AllSelect.
Imports RevitLib
Imports RevitTranCxSolid
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports Cad = CadLib.AcadLib
Imports SqlDbOperating
Imports BaseControlLib
Imports RevitGeometryLib

Public Class RebarTable
    ''' <summary>
    ''' Name of the level row last picked in DataGridView1. Load reads it to restore that row for
    ''' the 区域下料表 title, and CellClick overwrites it.
    ''' </summary>
    Public getLevelName As String = ""
    Public doc As Document
    Public uidoc As UIDocument
    Public isChange As Integer = 0
    ''' <summary>
    ''' One handler instance serves every action. Its enumDwg code and payload fields are written
    ''' just before each Raise, so they hold whatever the latest caller set.
    ''' </summary>
    Public m_Handler As New ExportDWGEventHandlerClass
    ''' <summary>
    ''' ExternalEvent.Create has to run in a valid Revit API context, so this form must be
    ''' constructed while the API is available, for example inside a command's Execute.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    '' 存放类型
    Public ComFloorCol As New Dictionary(Of String, ElementId)
    Public getTypeList As List(Of String) = New List(Of String)
    Public listDataForExcel As List(Of RebarDataClass) = New List(Of RebarDataClass)
    Public commandData As ExternalCommandData
    Public selectEleId As HashSet(Of ElementId) = New HashSet(Of ElementId)
    Public IsSelect As Boolean = False
    ''' <summary>
    ''' Row handles the form treats as selected. RowCellStyle paints them, ModifyStyle edits them,
    ''' and the move buttons reset it to the moved row. It starts as {0} on load, so the first row
    ''' shows as selected.
    ''' </summary>
    Public AllSelect As List(Of Integer) = New List(Of Integer)
    Private Sub ComboBoxFloor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxClass.SelectedIndexChanged
        ' Changing the category re-raises the handler with code 4 so it reflects the new category.
        Init()
    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Needs a current cell: Load and BtnTableInstall call this with Nothing arguments and rely
        ' on CurrentCell being set.
        getLevelName = DataGridView1.CurrentCell.Value.ToString
        Init()

    End Sub
    ''' <summary>
    ''' Set by KeyDown and cleared by KeyUp, so GridView2_Click can tell Ctrl and Shift clicks
    ''' apart.
    ''' </summary>
    Public CtrlButton As Boolean = False
    Public ShiftButton As Boolean = False
    ''' <summary>
    ''' Category label mapped to the host data for that category. Because Add throws on an existing
    ''' key, every refresh clears this dictionary before InitRebarData refills it.
    ''' </summary>
    Public HostRebarDic As Dictionary(Of String, List(Of HostRebarDataClass)) = New Dictionary(Of String, List(Of HostRebarDataClass))
    ''' <summary>
    ''' Builds the five categories in a fixed order. Structural columns and plain columns are pooled
    ''' under 柱, and generic models, structural connections and foundations are pooled under 其它.
    ''' Each pool goes through GetClassNameListEles together with selectEleId and IsSelect. An
    ''' exception part way through leaves the categories added so far in place.
    ''' </summary>
    Private Sub InitRebarData()
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim structureFramingsCol As List(Of Element) = collector.OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements().ToList()
        ' A FilteredElementCollector is narrowed in place by OfCategory, so each category query
        ' needs a fresh collector.
        collector = New FilteredElementCollector(doc)
        structureFramingsCol.AddRange(collector.OfCategory(BuiltInCategory.OST_Columns).ToElements().ToList())
        HostRebarDic.Add("柱", BasePublicClass.GetClassNameListEles(doc, "柱", structureFramingsCol, selectEleId, IsSelect))
        structureFramingsCol = New List(Of Element)
        collector = New FilteredElementCollector(doc)
        structureFramingsCol.AddRange(collector.OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements().ToList())
        HostRebarDic.Add("梁", BasePublicClass.GetClassNameListEles(doc, "梁", structureFramingsCol, selectEleId, IsSelect))
        structureFramingsCol = New List(Of Element)
        collector = New FilteredElementCollector(doc)
        structureFramingsCol.AddRange(collector.OfCategory(BuiltInCategory.OST_Walls).ToElements().ToList())
        HostRebarDic.Add("墙", BasePublicClass.GetClassNameListEles(doc, "墙", structureFramingsCol, selectEleId, IsSelect))
        structureFramingsCol = New List(Of Element)
        collector = New FilteredElementCollector(doc)
        structureFramingsCol.AddRange(collector.OfCategory(BuiltInCategory.OST_Floors).ToElements().ToList())
        HostRebarDic.Add("板", BasePublicClass.GetClassNameListEles(doc, "板", structureFramingsCol, selectEleId, IsSelect))
        structureFramingsCol = New List(Of Element)
        collector = New FilteredElementCollector(doc)
        structureFramingsCol.AddRange(collector.OfCategory(BuiltInCategory.OST_GenericModel).ToElements().ToList())
        collector = New FilteredElementCollector(doc)
        structureFramingsCol.AddRange(collector.OfCategory(BuiltInCategory.OST_StructConnections).ToElements().ToList())
        collector = New FilteredElementCollector(doc)
        structureFramingsCol.AddRange(collector.OfCategory(BuiltInCategory.OST_StructuralFoundation).ToElements().ToList())

        HostRebarDic.Add("其它", BasePublicClass.GetClassNameListEles(doc, "其它", structureFramingsCol, selectEleId, IsSelect))
    End Sub
    ''' <summary>
    ''' Points at the live instance from Load until FormClosed clears it, so other code can find the
    ''' open table.
    ''' </summary>
    Public Shared IsOpen As RebarTable = Nothing
    Public Shared IsSelectOpen As Boolean = False
    Private Sub RebarTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PublicClass.CalcLengConfig()
        ' IsSelectOpen is shared and only changed when this instance runs in selection mode
        ' (IsSelect). FormClosed undoes it under the same condition.
        If IsSelect Then
            IsSelectOpen = True
        End If
        IsOpen = Me
        ' Host data must exist before the first Init, which is raised further down through the
        ' combo change and CellClick.
        InitRebarData()
        ComboBoxClass.Items.Clear()
        ' Preselects the first grid row for highlighting and for ModifyStyle.
        AllSelect.Add(0)

        Dim allFloorCollection As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc)
        getTypeList = New List(Of String)({"柱", "梁", "墙", "板", "其它"})
        m_Handler.RebarTableFrm = Me
        '' 存放楼层
        For i As Integer = 0 To allFloorCollection.Count - 1
            Dim curnFloor As FloorDefinition = allFloorCollection.Item(i)
            ' Levels with no name get no grid row and no ComFloorCol entry.
            If curnFloor.mName Is Nothing Or curnFloor.mName = "" Then
                Continue For
            End If
            Dim curentFloor As String = curnFloor.mName
            DataGridView1.Rows.Add(New Object() {curentFloor})

            ComFloorCol.Add(curentFloor, curnFloor.mElementId)
        Next
        '' 存放类型

        For j = 0 To getTypeList.Count - 1
            ComboBoxClass.Items.Add(getTypeList(j))
        Next
        ' Items.Clear also clears the selection, so at this point the combo falls back to 柱.
        ' Moving from no selection to 柱 fires SelectedIndexChanged, which calls Init.
        If ComboBoxClass.SelectedItem Is Nothing Then
            ComboBoxClass.SelectedItem = "柱"
        End If

        ' The 区域下料表 variant keeps the chosen category and the level preset in getLevelName. The
        ' fixed indices follow the order of getTypeList.
        If Me.Text = "区域下料表" Then
            Select Case ComboBoxClass.SelectedItem.ToString
                Case "柱"
                    ComboBoxClass.SelectedIndex = 0
                Case "梁"
                    ComboBoxClass.SelectedIndex = 1
                Case "墙"
                    ComboBoxClass.SelectedIndex = 2
                Case "板"
                    ComboBoxClass.SelectedIndex = 3
                Case "其它"
                    ComboBoxClass.SelectedIndex = 4
            End Select
            For i = 0 To DataGridView1.Rows.Count - 1
                If getLevelName = DataGridView1.Rows(i).Cells(0).Value Then
                    DataGridView1.CurrentCell = DataGridView1.Rows(i).Cells(0)
                End If
            Next
        Else
            ' Otherwise the first category and the first level row become current.
            ComboBoxClass.SelectedIndex = 0
            If ComboBoxClass.Items.Count > 0 Then
                ComboBoxClass.SelectedIndex = 0
            End If
            Dim curses As String = ""
            If DataGridView1.Rows.Count > 0 Then
                DataGridView1.CurrentCell = DataGridView1.Rows(0).Cells(0)
                curses = DataGridView1.Rows(0).Cells(0).Value
            End If
        End If
        If DataGridView1.CurrentCell IsNot Nothing Then
            getLevelName = DataGridView1.CurrentCell.Value.ToString
        End If
        ' Runs the level-click path by hand, so the handler is raised for the current level even
        ' though no click happened.
        DataGridView1_CellClick(Nothing, Nothing)
        StteingTableColunmVibie()

    End Sub
    ''' <summary>
    ''' Applies the column settings kept in PublicClass.RebarTableStteingDic. With no visibleColumn
    ''' entry, or the value "-1", the columns are left as they are.
    ''' </summary>
    Sub StteingTableColunmVibie()
        Dim LengName As String = "毫米单位"
        If PublicClass.RebarTableStteingDic.ContainsKey("lengchange") Then
            LengName = PublicClass.RebarTableStteingDic.Item("lengchange")
        End If
        If PublicClass.RebarTableStteingDic.ContainsKey("visibleColumn") Then
            If PublicClass.RebarTableStteingDic.Item("visibleColumn") <> "-1" Then
                ' Unit suffixes are stripped from both the saved list and the captions, so a
                ' column matches whichever unit was active when it was saved. For example,
                ' "下料长度(cm),备注" becomes ["下料长度", "备注"].
                Dim vibieColumn As List(Of String) = PublicClass.RebarTableStteingDic.Item("visibleColumn").Replace("(mm)", "").Replace("(cm)", "").Split(","c).ToList
                ' Shown columns get consecutive VisibleIndex values from 1 in Columns order. With
                ' three listed columns that are 2nd, 5th and 6th in the collection, they get 1, 2
                ' and 3.
                Dim VibleIndex As Integer = 1
                For i = 0 To GridView2.Columns.Count - 1
                    Dim columnName = GridView2.Columns.Item(i).Caption.Replace("(mm)", "").Replace("(cm)", "")
                    If Not vibieColumn.Contains(columnName) Then
                        GridView2.Columns.Item(i).Visible = False
                    Else
                        GridView2.Columns.Item(i).Visible = True
                        GridView2.Columns.Item(i).VisibleIndex = VibleIndex
                        VibleIndex = VibleIndex + 1
                    End If
                    ' Only these three length columns carry a unit. Their caption is rebuilt from
                    ' lengchange, and any value other than 毫米单位 gives (cm).
                    If columnName = "下料长度" OrElse columnName = "钢筋简图" OrElse columnName = "简图修订" Then
                        If LengName = "毫米单位" Then
                            GridView2.Columns.Item(i).Caption = columnName & "(mm)"
                        Else
                            GridView2.Columns.Item(i).Caption = columnName & "(cm)"
                        End If
                    End If
                Next
            End If
        End If

    End Sub
    Private Sub ExportExecel_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExecel.ItemClick
        ' Code 5 is this button's action on the shared handler.
        m_Handler.enumDwg = 5
        m_ExEvent.Raise()

    End Sub

    Private Sub BtnThis_ItemCl0ick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BtnThi.ItemClick
        If Me.GridView2.RowCount = 0 Then
            MsgBox("当前表格无数据！", , "提示")
            Exit Sub
        End If


        ' Code 6 is raised only when the grid has rows.
        m_Handler.enumDwg = 6
        m_ExEvent.Raise()

    End Sub


    ''' <summary>
    ''' Opens the style dialog for the highlighted rows. The remark is written to the database here,
    ''' while the new style and the rebar IDs go to the handler as code 0.
    ''' </summary>
    Private Sub ModifyStyle_Click(sender As Object, e As EventArgs) Handles ModifyStyle.Click
        Dim modifyFrm As RebarStyleModify = New RebarStyleModify

        modifyFrm.getTypeName = ComboBoxClass.SelectedItem.ToString

        Dim listNewData As List(Of RebarDataClass) = New List(Of RebarDataClass)
        Dim rowhandles As New List(Of Integer)
        ' rowhandles is the same list object as AllSelect, so the fallback Add(0) below also puts
        ' row 0 into AllSelect.
        rowhandles = AllSelect

        If Me.GridView2.RowCount = 0 Then
            MsgBox("当前表格无数据！", , "提示")
            Exit Sub
        End If
        If rowhandles.Count = 0 Then
            rowhandles.Add(0)
        End If
        Dim listber As New List(Of String)
        ' The dialog is primed with the first row's style and blanked if any selected row has a
        ' different one. So mixed selections start with an empty style box.
        modifyFrm.ComboBox1First = CType(Me.GridView2.GetRow(rowhandles(0)), RebarDataClass).RebarStyle
        For i = 0 To rowhandles.Count - 1
            Dim rebarData As RebarDataClass = CType(Me.GridView2.GetRow(rowhandles(i)), RebarDataClass)
            If rebarData.RebarStyle <> modifyFrm.ComboBox1First Then
                modifyFrm.ComboBox1First = ""
            End If
            listber.Add(rebarData.REbarID)
            listNewData.Add(rebarData)
        Next

        If modifyFrm.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        Dim getnewstyle As String = modifyFrm.ComboBox1.Text
        Dim getnewremark As String = modifyFrm.TextBox1.Text

        ' The grid rows are updated in place. listNewData holds the same objects, so the loop
        ' below writes the new remark.
        For i = 0 To rowhandles.Count - 1
            Dim rebarData As RebarDataClass = CType(Me.GridView2.GetRow(rowhandles(i)), RebarDataClass)
            rebarData.Remark = getnewremark
            rebarData.RebarStyle = getnewstyle

        Next

        For Each dataRebarData In listNewData
            Dim tableid As String = dataRebarData.TableId
            ' Single quotes are doubled because the remark is placed inside a quoted SQL literal.
            ' For example, O'Neil becomes O''Neil.
            Dim newremark As String = Replace(dataRebarData.Remark, "'", "''")
            Dim sql As String = "update pub_Rebar_Info set bz='" & newremark & "' where id='" & tableid & "'"
            SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Next
        GridControl2.RefreshDataSource()
        ' The handler gets the RebarIDs collected before the dialog together with the chosen
        ' style.
        m_Handler.enumDwg = 0
        m_Handler.listOfBh = listber
        m_Handler.setnewStyle = getnewstyle
        m_ExEvent.Raise()
    End Sub

    Private Sub GridView2_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView2.CellValueChanged, GridView2.CellValueChanged
        ' Editing the 钢筋归类 cell hands the whole row object to the handler as code 1.
        If e.Column.Caption = "钢筋归类" Then
            m_Handler.newGrid = CType(Me.GridView2.GetRow(e.RowHandle), RebarDataClass)
            m_Handler.enumDwg = 1
            m_ExEvent.Raise()
        End If
        ' Editing the 备注 cell is saved at once to pub_Rebar_Info, keyed by the row's TableId, with
        ' quotes escaped as in ModifyStyle.
        If e.Column.Caption = "备注" Then
            Dim getRowData As RebarDataClass = CType(Me.GridView2.GetRow(e.RowHandle), RebarDataClass)
            Dim tableId As String = getRowData.TableId
            Dim newremark As String = Replace(getRowData.Remark, "'", "''")
            Dim sql As String = "update pub_Rebar_Info set bz='" & newremark & "' where id='" & tableId & "'"
            SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        End If

    End Sub
    ''' <summary>
    ''' Zooms the active view to the element's bounding box in the active view, widened by Range
    ''' on every side in Revit internal units (feet). E.g. Range 5 turns a 2 × 2 × 3 box into 12 ×
    ''' 12 × 13. Nothing happens when no view is open or the element has no box in the active view.
    ''' </summary>
    Public Shared Sub CenterInView1(ByVal uiDoc As UIDocument, ByVal elem As Element, Optional ByVal Range As Double = 5)
        Dim doc As Document = uiDoc.Document
        Dim allViews As IList(Of UIView) = uiDoc.GetOpenUIViews()
        If allViews Is Nothing OrElse allViews.Count = 0 Then
            Return
        End If
        Dim offVec As XYZ = New XYZ(Range, Range, Range)
        Dim uiView As UIView = Nothing
        Dim bb As BoundingBoxXYZ = Nothing
        ' Only the UIView whose ViewId matches the active view is used. The loop stops at the
        ' first such view for which the element yields a box.
        For Each uv2 As UIView In allViews
            If Not uv2.ViewId.Equals(doc.ActiveView.Id) Then Continue For
            uiView = uv2
            bb = elem.get_BoundingBox(doc.ActiveView)
            If bb IsNot Nothing Then
                Exit For
            End If
        Next
        If bb Is Nothing Then
            Return
        End If
        bb.Min = bb.Min - offVec
        bb.Max = bb.Max + offVec
        uiView.ZoomAndCenterRectangle(bb.Min, bb.Max)

    End Sub
    ''' <summary>
    ''' On double-click, selects and shows the first selected row's rebar in Revit. When the focused
    ''' column is 构件名称 it selects the host element instead. For beams, the host is worked out from
    ''' geometry rather than taken from GetHostId.
    ''' </summary>
    Private Sub GridView2_DoubleClick(sender As Object, e As EventArgs) Handles GridView2.DoubleClick
        Dim selectRows As Integer() = Me.GridView2.GetSelectedRows()
        If selectRows Is Nothing OrElse selectRows.Length = 0 Then
            Exit Sub
        End If
        Dim GetRowData As RebarDataClass = CType(Me.GridView2.GetRow(selectRows(0)), RebarDataClass)
        If GetRowData Is Nothing Then
            Exit Sub
        End If
        Dim curRebarId As String = GetRowData.REbarID
        Dim HostSelect As String = GetRowData.Host

        Dim hostElementIds As List(Of ElementId) = New List(Of ElementId)
        hostElementIds.AddRange(GetRowData.RebarIdList)

        ' Only the row's first rebar decides the host. The whole RebarIdList is what gets selected
        ' unless the name column is focused.
        Dim curRebar As Rebar = CType(doc.GetElement(GetRowData.RebarIdList(0)), Autodesk.Revit.DB.Structure.Rebar)
        If curRebar Is Nothing Then
            Exit Sub
        End If
        Dim targetHost As Element = Nothing
        Dim hostBeam As Element = doc.GetElement(curRebar.GetHostId)

        Dim bool1 As Boolean = False
        Dim rebarHostIds As List(Of ElementId) = New List(Of ElementId)
        ' Outside the 梁 category, and for beam rebar that GetIsHoop reports as a hoop, the
        ' recorded host is used as is.
        If Me.ComboBoxClass.SelectedItem.ToString = "梁" Then
            bool1 = PublicClass.GetIsHoop(curRebar)
            If Not bool1 Then
                ' The beam's location curve is extended before use. Whether the beam is a line or
                ' an arc decides which rebar centerline pieces are kept below.
                Dim lineb1 As Curve = CType(hostBeam.Location, LocationCurve).Curve
                GeometryOperation.ExtendCurve(lineb1, 0.001, 2, 999)
                Dim allcurvelist As List(Of Curve) = RevitVersionClass.GetCenterlineCurves(curRebar, False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0)
                Dim opssss As Options = New Options
                Dim curves As List(Of Curve) = New List(Of Curve)
                For Each curgeo As Autodesk.Revit.DB.GeometryObject In allcurvelist
                    ' Only bound pieces of the same kind as the beam curve are kept: lines for a
                    ' straight beam, arcs for an arc beam.
                    If TypeOf curgeo Is Autodesk.Revit.DB.Line AndAlso TypeOf lineb1 Is Autodesk.Revit.DB.Line Then
                        Dim linec21 As Autodesk.Revit.DB.Line = CType(curgeo, Autodesk.Revit.DB.Line)
                        If Not linec21.IsBound Then
                            Continue For
                        End If
                        curves.Add(linec21)
                    ElseIf TypeOf curgeo Is Autodesk.Revit.DB.Arc AndAlso TypeOf lineb1 Is Autodesk.Revit.DB.Arc Then
                        Dim arcc21 As Autodesk.Revit.DB.Arc = CType(curgeo, Autodesk.Revit.DB.Arc)
                        If Not arcc21.IsBound Then
                            Continue For
                        End If
                        curves.Add(arcc21)
                    End If
                Next
                If TypeOf lineb1 Is Autodesk.Revit.DB.Line Then
                    ' A single straight piece is tested by its midpoint, Evaluate(0.5, True),
                    ' against the host's top and bottom faces. Face.Project returns Nothing when
                    ' the point has no projection onto the face.
                    If curves.Count = 1 Then
                        Dim curPoint As XYZ = curves(0).Evaluate(0.5, True)
                        Dim btompFace As Face = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, hostBeam)(0)
                        Dim topFace As Face = GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, hostBeam)(0)
                        Dim rstturnf As IntersectionResult = topFace.Project(curPoint)
                        Dim rstturnf2 As IntersectionResult = btompFace.Project(curPoint)

                        If rstturnf IsNot Nothing Or rstturnf2 IsNot Nothing Then

                            targetHost = hostBeam
                        Else
                            ' When the midpoint misses the recorded host, the beams from
                            ' GetBeamList are tried in order. The first one whose top or bottom
                            ' face takes the projection wins.
                            Dim beamList As List(Of Element) = PublicClass.GetBeamList(curRebar, doc)
                            For Each beam2 As Element In beamList
                                Dim linec21 As Autodesk.Revit.DB.Curve = CType(beam2.Location, LocationCurve).Curve
                                Dim curFace2 As Face = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, beam2)(0)
                                Dim topFace2 As Face = GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, beam2)(0)

                                Dim rstturnf21 As IntersectionResult = topFace2.Project(curPoint)
                                Dim rstturnf22 As IntersectionResult = curFace2.Project(curPoint)

                                If rstturnf21 IsNot Nothing Or rstturnf22 IsNot Nothing Then
                                    targetHost = beam2
                                    Exit For
                                End If
                            Next
                        End If

                    Else
                        Dim line1 As Autodesk.Revit.DB.Line = CType(lineb1, Autodesk.Revit.DB.Line)
                        Dim line11 As XYZ = line1.Direction.Normalize()
                        For Each line2 As Autodesk.Revit.DB.Line In curves
                            Dim line22 As XYZ = line2.Direction.Normalize()
                            ' Dot product of the two unit directions. A value within 0.01 of +1 or
                            ' -1 means the piece is parallel or opposite to the beam, within about
                            ' 8 degrees, since cos 8.1° ≈ 0.99. Pieces at other angles, such as
                            ' bent ends, are skipped.
                            Dim dotpao As Double = line11.X * line22.X + line11.Y * line22.Y + line11.Z * line22.Z
                            If Math.Abs(dotpao - 1) < 0.01 OrElse Math.Abs(dotpao + 1) < 0.01 Then
                                Dim curPoint As XYZ = line2.Evaluate(0.5, True)
                                Dim curFace As Face = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, hostBeam)(0)
                                Dim topFace As Face = GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, hostBeam)(0)
                                Dim rstturnf As IntersectionResult = topFace.Project(curPoint)
                                Dim rstturnf2 As IntersectionResult = curFace.Project(curPoint)


                                ' Every parallel piece is tested and sets targetHost again, so the
                                ' last piece that finds a beam decides the result.
                                If rstturnf IsNot Nothing Or rstturnf2 IsNot Nothing Then
                                    targetHost = hostBeam
                                Else
                                    Dim beamList As List(Of Element) = PublicClass.GetBeamList(curRebar, doc)
                                    For Each beam2 As Element In beamList
                                        Dim newlineb2 As Autodesk.Revit.DB.Curve = CType(beam2.Location, LocationCurve).Curve
                                        Dim curFace2 As Face = GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, beam2)(0)
                                        Dim topFace2 As Face = GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, beam2)(0)
                                        Dim rstturnf21 As IntersectionResult = topFace2.Project(curPoint)
                                        Dim rstturnf22 As IntersectionResult = curFace2.Project(curPoint)


                                        If rstturnf21 IsNot Nothing Or rstturnf22 IsNot Nothing Then
                                            targetHost = beam2
                                            Exit For
                                        End If
                                    Next
                                End If

                            End If
                        Next

                    End If
                End If
            Else
                targetHost = hostBeam
            End If
        Else

            targetHost = hostBeam
        End If

        Dim GoupsIds As List(Of ElementId) = New List(Of ElementId)
        If targetHost IsNot Nothing Then
            ' With the 构件名称 column focused, the click selects the host element instead of the
            ' row's rebar.
            If Me.GridView2.FocusedColumn.ToString = "构件名称" Then
                hostElementIds.Clear()
                hostElementIds.Add(targetHost.Id)
            End If

            ' Replaces the current Revit selection, and ShowElements brings those elements into
            ' view.
            uidoc.Selection.SetElementIds(hostElementIds)
            uidoc.ShowElements(hostElementIds)

        End If
    End Sub
    Sub Init()
        ' Code 4 is the shared refresh action used by level clicks, category changes, load and
        ' both refresh buttons.
        m_Handler.enumDwg = 4
        m_ExEvent.Raise()
    End Sub

    Private Sub Refresh_Click(sender As Object, e As EventArgs) Handles Refresh.Click
        ' Rebuilds the host data behind a progress marquee. A failure is shown in a message box
        ' but does not stop the table refresh.
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在刷新，请稍等。")
        HostRebarDic.Clear()

        Try
            InitRebarData()
        Catch ex As Exception
            MsgBox(ex.ToString, , "提示")
        End Try
        Dim curses As String = ""
        If DataGridView1.Rows.Count > 0 Then
            ' Moves back to the first level row before raising the refresh.
            DataGridView1.CurrentCell = DataGridView1.Rows(0).Cells(0)
            curses = DataGridView1.Rows(0).Cells(0).Value
        End If

        Init()
        Progress.MarqueeProgress.close()
        MessageBox.Show("刷新成功", "提示")

    End Sub

    ''' <summary>
    ''' Export across levels: the NewExportDwg dialog picks levels and categories from ComFloorCol
    ''' and getTypeList. Its result and the captions of the visible columns go to the handler as
    ''' code 2.
    ''' </summary>
    Private Sub BarButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        Dim newDwg As NewExportDwg = New NewExportDwg
        newDwg.getFloor = ComFloorCol
        newDwg.getTypeName = getTypeList
        newDwg.doc = doc
        If newDwg.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        Dim getList As Dictionary(Of String, List(Of String)) = newDwg.getSelectedStyleList
        Dim tileList As List(Of String) = New List(Of String)
        ' Captions are collected in Columns collection order, not by VisibleIndex.
        For i = 0 To Me.GridView2.Columns.Count - 1
            If Me.GridView2.Columns.Item(i).Visible = False Then
                Continue For
            End If
            tileList.Add(Me.GridView2.Columns.Item(i).Caption)
        Next

        m_Handler.enumDwg = 2
        m_Handler.getStyeList = getList
        m_Handler.titleList = tileList
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Same code 2 export, limited to the current level row and the current category. It needs a
    ''' current row in DataGridView1.
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        If Me.GridView2.RowCount = 0 Then
            MsgBox("当前表格无数据！", , "提示")
            Exit Sub
        End If
        Dim getList As List(Of String) = New List(Of String)

        For i = 0 To Me.GridView2.Columns.Count - 1
            If Me.GridView2.Columns.Item(i).Visible = False Then
                Continue For
            End If
            getList.Add(Me.GridView2.Columns.Item(i).Caption)
        Next
        Dim getlistSut As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
        getlistSut.Add(CStr(Me.DataGridView1.CurrentRow.Cells(0).Value), New List(Of String))
        getlistSut(CStr(Me.DataGridView1.CurrentRow.Cells(0).Value)).Add(Me.ComboBoxClass.Text)
        m_Handler.titleList = getList
        m_Handler.enumDwg = 2
        m_Handler.getStyeList = getlistSut
        m_ExEvent.Raise()


    End Sub

    ''' <summary>
    ''' Same payload as BarButtonItem1, but raised as code 3.
    ''' </summary>
    Private Sub BarButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick
        If Me.GridView2.RowCount = 0 Then
            MsgBox("当前表格无数据！", , "提示")
            Exit Sub
        End If

        Dim getList As List(Of String) = New List(Of String)

        For i = 0 To Me.GridView2.Columns.Count - 1
            If Me.GridView2.Columns.Item(i).Visible = False Then
                Continue For
            End If
            getList.Add(Me.GridView2.Columns.Item(i).Caption)
        Next
        Dim getlistSut As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
        getlistSut.Add(CStr(Me.DataGridView1.CurrentRow.Cells(0).Value), New List(Of String))
        getlistSut(CStr(Me.DataGridView1.CurrentRow.Cells(0).Value)).Add(Me.ComboBoxClass.Text)
        m_Handler.titleList = getList
        m_Handler.enumDwg = 3
        m_Handler.getStyeList = getlistSut
        m_ExEvent.Raise()


    End Sub

    ''' <summary>
    ''' Rebuilds the host data and re-raises code 4 for the current level and category without the
    ''' progress marquee. The level row is not reset.
    ''' </summary>
    Private Sub RefreshNow_Click(sender As Object, e As EventArgs) Handles RefreshNow.Click
        HostRebarDic.Clear()
        Try
            InitRebarData()
        Catch ex As Exception
            MsgBox(ex.ToString, , "提示")
        End Try

        Dim getcurLevel As String = Me.DataGridView1.CurrentRow.Cells(0).Value
        Dim curtype As String = Me.ComboBoxClass.Text
        Dim listBarInfos As List(Of RebarDataClass) = New List(Of RebarDataClass)
        Dim rebarDatas As RebarData = New RebarData

        Dim haveRebarFamilyIds As Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId))) = New Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId)))
        Dim reodebarHostDic As Dictionary(Of String, Dictionary(Of String, List(Of ElementId))) = New Dictionary(Of String, Dictionary(Of String, List(Of ElementId)))

        Dim structureFramingsCol As List(Of Element) = New List(Of Element)
        Init()
        MessageBox.Show("刷新成功", "提示")
    End Sub

    Private Sub BtnTableInstall_Click(sender As Object, e As EventArgs) Handles BtnTableInstall.Click
        ' Fills the settings dialog with every column caption, pre-checked when the column is
        ' visible. On OK the saved column settings are applied again and the table is reloaded.
        Dim rebarTableFrm As RebarTableFrm = New RebarTableFrm
        For i = 0 To Me.GridView2.Columns.Count - 1
            Dim gridColumn As DevExpress.XtraGrid.Columns.GridColumn = Me.GridView2.Columns.Item(i)
            If gridColumn.Visible Then
                rebarTableFrm.TreeList1.AppendNode(New Object() {gridColumn.Caption}, -1, CheckState.Checked)
            Else
                rebarTableFrm.TreeList1.AppendNode(New Object() {gridColumn.Caption}, -1)
            End If
        Next
        If rebarTableFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
            StteingTableColunmVibie()
            DataGridView1_CellClick(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Moves the focused row up one place within its TagName group. Sorting is cleared first so
    ''' that data-source indices match display order.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Me.GridView2.ClearSorting()
        Dim selectHangIndex As Integer = Me.GridView2.GetFocusedDataSourceRowIndex
        Me.GridView2.SelectRow(selectHangIndex)
        ' A value of 0 means the top row and -1 means no focused row; neither can move up.
        If selectHangIndex <= 0 Then
            Exit Sub
        End If
        Dim allData As List(Of RebarDataClass) = CType(Me.GridControl2.DataSource, List(Of RebarDataClass))
        Dim curData As RebarDataClass = allData.Item(selectHangIndex)


        Dim curIndex As Integer = curData.Index
        '' 当前下标
        Dim aboveData As RebarDataClass = allData.Item(selectHangIndex - 1)
        Dim aboverIndex As Integer = aboveData.Index
        '' 上一行下标
        Dim aboverTagName As String = aboveData.TagName
        Dim curITagName As String = curData.TagName

        ' Rows only swap with a neighbour of the same TagName, so a row never leaves its
        ' component's group.
        If aboverTagName <> curITagName Then
            Exit Sub
        End If

        ' The Index values are swapped along with the objects, so each position keeps its number.
        ' For example, with rows 2 (Index 5) and 3 (Index 6) and row 3 moved up, the moved row now
        ' sits at 2 with Index 5.
        curData.Index = aboverIndex
        aboveData.Index = curIndex
        allData.Item(selectHangIndex) = aboveData
        allData.Item(selectHangIndex - 1) = curData
        ' The reordered list replaces listDataForExcel, so a later use of that field sees the new
        ' order.
        listDataForExcel = allData
        GridControl2.Refresh()
        Me.GridControl2.RefreshDataSource()
        Me.GridView2.MovePrev()
        If selectHangIndex - 1 >= 0 Then
            Me.GridView2.FocusedRowHandle = selectHangIndex - 1
            ' The highlight follows the moved row.
            AllSelect.Clear()
            AllSelect.Add(selectHangIndex - 1)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the move-up button. The last row and the no-focus case (-1) exit, and only
    ''' neighbours with the same TagName swap.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Me.GridView2.ClearSorting()
        Dim allData As List(Of RebarDataClass) = CType(Me.GridControl2.DataSource, List(Of RebarDataClass))
        '' 选中的行下标
        Dim selectHangIndex As Integer = Me.GridView2.GetFocusedDataSourceRowIndex
        Me.GridView2.SelectRow(selectHangIndex)
        If selectHangIndex >= allData.Count - 1 Then
            Exit Sub
        End If
        If selectHangIndex < 0 Then
            Exit Sub
        End If
        '' 当前的值
        Dim curData As RebarDataClass = allData.Item(selectHangIndex)
        '' 当前的下标
        Dim curIndex As Integer = allData.Item(selectHangIndex + 1).Index
        '' 当前构建名称
        Dim curTagName As String = allData.Item(selectHangIndex).TagName
        '' 下行构建名称
        Dim nextTagName As String = allData.Item(selectHangIndex + 1).TagName

        If curTagName <> nextTagName Then
            Exit Sub
        End If

        ' The row below moves up and takes the current row's Index, and the current row takes the
        ' lower Index. As with move-up, the numbers stay with the positions.
        allData.Item(selectHangIndex) = allData.Item(selectHangIndex + 1)
        allData.Item(selectHangIndex).Index = curData.Index
        curData.Index = curIndex
        allData.Item(selectHangIndex + 1) = curData
        listDataForExcel = allData
        GridControl2.Refresh()
        Me.GridControl2.RefreshDataSource()

        Me.GridView2.MoveNext()
        If selectHangIndex < allData.Count Then
            Me.GridView2.FocusedRowHandle = selectHangIndex + 1
            AllSelect.Clear()
            AllSelect.Add(selectHangIndex + 1)

        End If
    End Sub

    ''' <summary>
    ''' After the image dialog closes, whatever its result, the row's bitmap is redrawn from
    ''' ThNumber, TableId and Tx. CloseEditor and RefreshData then make the picture cell show it.
    ''' </summary>
    Private Sub RepositoryItemPictureEdit1_DoubleClick(sender As Object, e As EventArgs) Handles RepositoryItemPictureEdit1.DoubleClick
        Dim imgSetFrm As NewImgSet = New NewImgSet

        Dim getRebarData As RebarDataClass = CType(Me.GridView2.GetFocusedRow(), RebarDataClass)
        imgSetFrm.objData = getRebarData
        imgSetFrm.ShowDialog()
        ImgPublicClass.DrawBitMapValue(getRebarData.ThNumber, getRebarData.TableId, getRebarData.Tx)
        Me.GridView2.CloseEditor()
        Me.GridView2.RefreshData()
    End Sub

    Private Sub RebarTable_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Resets the shared flags set in Load, so another table can report itself as open.
        If IsSelect Then
            IsSelectOpen = False
        End If
        IsOpen = Nothing
    End Sub



    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        ' Codes 7 and 8 belong to these two buttons on the shared handler.
        m_Handler.enumDwg = 7
        m_ExEvent.Raise()
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        m_Handler.enumDwg = 8
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Keeps AllSelect as a hand-made multi-selection. Ctrl toggles the clicked row, Shift adds a
    ''' range, and a plain click selects only the clicked row.
    ''' </summary>
    Private Sub GridView2_Click(sender As Object, e As EventArgs) Handles GridView2.Click
        If CtrlButton Then
            If Not AllSelect.Contains(Me.GridView2.FocusedRowHandle) Then
                AllSelect.Add(Me.GridView2.FocusedRowHandle)
            Else
                AllSelect.Remove(Me.GridView2.FocusedRowHandle)
            End If
        ElseIf Not CtrlButton And ShiftButton Then
            If AllSelect.Count = 0 Then
                AllSelect.Add(Me.GridView2.FocusedRowHandle)
            Else
                ' The range runs from the last handle added to the clicked row, in either
                ' direction. For example, last 3 and clicked 7 add 3 to 7, keeping any handles
                ' already present.
                Dim topRowHandle As Integer = AllSelect.Last()
                Dim bottomRowHandle As Integer = Me.GridView2.FocusedRowHandle
                Dim startHandle As Integer = Math.Min(topRowHandle, bottomRowHandle)
                Dim endHandle As Integer = Math.Max(topRowHandle, bottomRowHandle)
                For ii = startHandle To endHandle
                    If Not AllSelect.Contains(ii) Then
                        AllSelect.Add(ii)
                    End If
                Next
            End If
        ElseIf Not CtrlButton And Not ShiftButton Then
            AllSelect.Clear()
            AllSelect.Add(Me.GridView2.FocusedRowHandle)
        End If
        ' Refreshing redraws the grid, so RowCellStyle repaints the highlight.
        GridControl2.RefreshDataSource()

    End Sub

    Private Sub GridView2_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles GridView2.RowCellStyle
        ' Cells in 构件名称 keep their own appearance and are never painted as selected.
        If e.Column.ToString = "构件名称" Then
            Return
        End If
        If AllSelect.Contains(e.RowHandle) Then
            ' Rows in AllSelect are drawn blue, and every other row is forced to white.
            e.Appearance.BackColor = System.Drawing.Color.FromArgb(0, 120, 215)
        Else
            e.Appearance.BackColor = System.Drawing.Color.White
        End If
    End Sub
    Private Sub GridView2_KeyDown(sender As Object, e As KeyEventArgs) Handles GridView2.KeyDown
        ' Modifiers must equal a single key. With Ctrl+Shift held neither flag is set, and the
        ' click acts as a plain click.
        If e.Modifiers = Keys.Control Then
            CtrlButton = True
        ElseIf e.Modifiers = Keys.Shift Then
            ShiftButton = True
        End If

    End Sub

    Private Sub GridView2_KeyUp(sender As Object, e As KeyEventArgs) Handles GridView2.KeyUp
        ' Any key release clears both flags.
        CtrlButton = False
        ShiftButton = False
    End Sub

    Private Sub GridView2_CellMerge(sender As Object, e As DevExpress.XtraGrid.Views.Grid.CellMergeEventArgs) Handles GridView2.CellMerge
        Dim rowData1 As RebarDataClass = CType(GridView2.GetRow(e.RowHandle1), RebarDataClass)
        Dim rowData2 As RebarDataClass = CType(GridView2.GetRow(e.RowHandle2), RebarDataClass)
        ' Adjacent cells merge only when both GJBH and Host match. Handled replaces the grid's
        ' default merge, which compares cell values.
        e.Merge = rowData1.GJBH = rowData2.GJBH AndAlso rowData1.Host = rowData2.Host
        e.Handled = True
    End Sub
End Class
