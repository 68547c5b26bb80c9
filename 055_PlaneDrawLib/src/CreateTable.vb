' Lets the user pick a schedule category (柱表, 砼墙表, 连梁表, 门窗表) and a drawing in a tree, view its
' rows in a banded grid, tick rows, and send them to a Revit external event. Load reads the
' drawing settings, fills the tree and precomputes row lists per category and per drawing into the
' all…Info dictionaries. A change of tree focus rebuilds the grid columns through SetShowContent
' and rebinds rows through Init. PointArr_Click hands the current grid's ticked rows to the shared
' DrawTABLE handler and raises the event. Batch_Click passes the ticked rows of every stored list
' to a BatchCreateTable form that shares that handler and event.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ProjectXmlAndImge
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports System.Text.RegularExpressions
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
Imports System.Data
Imports LockClassGJ
Imports System.Diagnostics
Imports DevExpress.XtraGrid.Views.Base

''' <summary>
''' Form class driven by its Load event. Callers must set doc and app before the form loads, because
''' Load queries the document at once. Batch_Click also forwards commandData, so that field must be
''' set before the batch button is used.
''' </summary>
Public Class CreateTable
    ''' <summary>
    ''' Handler shared with any BatchCreateTable opened from here; its fields are filled just before
    ''' each Raise.
    ''' </summary>
    Public m_Handler As New DrawTABLE
    ''' <summary>
    ''' Created once with the form. Raise queues m_Handler's Execute to run when Revit next grants
    ''' an API context, which is how this modeless form gets work done in the document.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    Public commandData As ExternalCommandData
    Public app As Application
    Public getPicName As String
    ''' <summary>
    ''' Category used by Init and Batch_Click; set to 柱表 at load and then together with tableSwitch
    ''' on each focus change.
    ''' </summary>
    Public getTypeName As String
    ''' <summary>
    ''' Category of the focused tree node, meaning a root's own text or a child's parent text.
    ''' PointArr_Click switches on it and forwards it as the handler's gettypeName; it stays empty
    ''' until a focus change sets it.
    ''' </summary>
    Public tableSwitch As String = ""

    ''' <summary>
    ''' Per-category name lists. Index 0 holds the category itself (both 柱表 and 砼墙表 for the column
    ''' list), and later entries are drawing names from the settings. The door/window code reads
    ''' from index 1 on and treats entry i as drawing i.
    ''' </summary>
    Public listPoleName_Col As New List(Of String)
    Public listPoleName_Beam As New List(Of String)
    Public listPoleName_MCD As New List(Of String)

    ''' <summary>
    ''' Settings keyed by title (柱墙图, 梁图, 门窗图), each a list of drawings with their element ids. Load
    ''' first reuses it for one title at a time to fill the tree, then leaves it holding all three
    ''' titles for the data queries and Batch_Click.
    ''' </summary>
    Public drawNameSettingDic As New Dictionary(Of String, List(Of DrawNameClass))

    Public doc As Document

    ''' <summary>
    ''' Precomputed rows keyed either by category name (rows from every drawing) or by a single
    ''' drawing name. Only non-empty lists are stored, so a missing key means no rows. Init binds
    ''' these same row objects, so IsTable ticks made in the grid are what Batch_Click reads.
    ''' </summary>
    Public allCollInfo As New Dictionary(Of String, List(Of ColDataClass))
    Public allWallInfo As New Dictionary(Of String, List(Of WallNameClass))
    Public allBeamInfo As New Dictionary(Of String, List(Of BeamNameClass))
    Public allMCDInfo As New Dictionary(Of String, List(Of MCDNameClass))

    ''' <summary>
    ''' Display text of the focused node: a category name at root level or a drawing name below it.
    ''' It selects the key Init looks up and which level columns the door/window grid gets.
    ''' </summary>
    Public nodeName As String

    ''' <summary>
    ''' True while Shift or Ctrl is held in the grid, so clicking a checkbox cell only extends the
    ''' selection instead of flipping ticks.
    ''' </summary>
    Public noSet As Boolean = False

    Private Sub CreateTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Four root nodes, one per output category. Their captions double as dictionary keys and
        ' Select Case labels throughout the form, so they must match those strings exactly.
        Dim PoleNodeCol As DevExpress.XtraTreeList.Nodes.TreeListNode = SelectStyle.AppendNode(New Object() {"柱表"}, -1)
        Dim PoleNodeWall As DevExpress.XtraTreeList.Nodes.TreeListNode = SelectStyle.AppendNode(New Object() {"砼墙表"}, -1)
        Dim LiangNodeBeam As DevExpress.XtraTreeList.Nodes.TreeListNode = SelectStyle.AppendNode(New Object() {"连梁表"}, -1)
        Dim MainEntyNodeMDC As DevExpress.XtraTreeList.Nodes.TreeListNode = SelectStyle.AppendNode(New Object() {"门窗表"}, -1)

        ' Each settings title is loaded alone, written as child nodes, then cleared, so WriteIn
        ' (which flattens every key) sees only that title's drawings. The 柱墙图 title feeds both the
        ' 柱表 and 砼墙表 roots, so both roots get the same drawing children.
        PlanDrawPublicClass.GetDrawStteing(doc, "柱墙图", drawNameSettingDic)
        WriteIn(drawNameSettingDic, PoleNodeCol)
        WriteIn(drawNameSettingDic, PoleNodeWall)
        drawNameSettingDic.Clear()

        PlanDrawPublicClass.GetDrawStteing(doc, "梁图", drawNameSettingDic)
        WriteIn(drawNameSettingDic, LiangNodeBeam)
        drawNameSettingDic.Clear()

        PlanDrawPublicClass.GetDrawStteing(doc, "门窗图", drawNameSettingDic)
        WriteIn(drawNameSettingDic, MainEntyNodeMDC)
        drawNameSettingDic.Clear()

        ' The column root starts focused; the grid further down is built for 柱表 explicitly.
        SelectStyle.ExpandAll()
        SelectStyle.FocusedNode = PoleNodeCol

        ' Reloads all three titles into the now-empty dictionary so it is complete for the queries
        ' below and for Batch_Click.
        PlanDrawPublicClass.GetDrawStteing(doc, "柱墙图", drawNameSettingDic)
        PlanDrawPublicClass.GetDrawStteing(doc, "梁图", drawNameSettingDic)
        PlanDrawPublicClass.GetDrawStteing(doc, "门窗图", drawNameSettingDic)

        ' Builds each category's name list as category name(s) followed by drawing names in
        ' settings order. These lists drive both the per-drawing row building and the door/window
        ' level columns.
        For Each title As String In drawNameSettingDic.Keys
            Select Case title
                Case "柱墙图"
                    Dim listInfo As List(Of DrawNameClass) = drawNameSettingDic(title)
                    listPoleName_Col.Add("柱表")
                    listPoleName_Col.Add("砼墙表")
                    For Each pc As DrawNameClass In listInfo
                        listPoleName_Col.Add(pc.DrawName)
                    Next
                Case "梁图"
                    Dim listInfo As List(Of DrawNameClass) = drawNameSettingDic(title)
                    listPoleName_Beam.Add("连梁表")
                    For Each pc As DrawNameClass In listInfo
                        listPoleName_Beam.Add(pc.DrawName)
                    Next
                Case "门窗图"
                    Dim listInfo As List(Of DrawNameClass) = drawNameSettingDic(title)
                    listPoleName_MCD.Add("门窗表")
                    For Each pc As DrawNameClass In listInfo
                        listPoleName_MCD.Add(pc.DrawName)
                    Next
            End Select

        Next

        ' Per-element rebar and floor information for walls and columns is gathered once for the
        ' whole document and filtered per drawing afterwards.
        Dim RebarWallFloorInfoDic As New Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass))
        PlanDrawPublicClass.GetWallInfoData(doc, app, RebarWallFloorInfoDic, drawNameSettingDic)

        Dim RebarCollFloorInfoDic As New Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass))
        PlanDrawPublicClass.GetPoleInfoData(doc, app, RebarCollFloorInfoDic, drawNameSettingDic)

        ' The names include 柱表 and 砼墙表 themselves, and with those names the Get…ByFloor helpers
        ' collect from every drawing, which gives the category-wide rows. Both column and wall
        ' rows are built for each name.
        For Each PicName As String In listPoleName_Col
            Dim listCollData As New List(Of ColDataClass)
            Dim listPoleData As New List(Of WallNameClass)
            GetColDataByFloor(listCollData, drawNameSettingDic, PicName, RebarCollFloorInfoDic)
            GetWallDataByFloor(listPoleData, drawNameSettingDic, PicName, RebarWallFloorInfoDic)

            ' Dictionary.Add throws on a key already present, so each name in the list has to be
            ' distinct. Empty results are not stored.
            If listCollData.Count <> 0 Then allCollInfo.Add(PicName, listCollData)
            If listPoleData.Count <> 0 Then allWallInfo.Add(PicName, listPoleData)
        Next

        Dim RebarGriderFloorInfoDic As New Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass))
        PlanDrawPublicClass.GetGriderInfoData(doc, app, RebarGriderFloorInfoDic, drawNameSettingDic)

        For Each PicName As String In listPoleName_Beam
            Dim listBeamData As New List(Of BeamNameClass)
            GetbeamDataByDrawing(listBeamData, drawNameSettingDic, PicName, RebarGriderFloorInfoDic)

            If listBeamData.Count <> 0 Then allBeamInfo.Add(PicName, listBeamData)
        Next

        ' Door/window info uses a different shape: the outer ElementId comes from the drawing
        ' settings and the inner dictionary holds MCDNameClass rows. The name list is passed in as
        ' well.
        Dim RebarMCDFloorInfoDic As New Dictionary(Of ElementId, Dictionary(Of ElementId, MCDNameClass))
        PlanDrawPublicClass.GetMCDInfoData(doc, app, RebarMCDFloorInfoDic, drawNameSettingDic, listPoleName_MCD)

        For Each PicName As String In listPoleName_MCD
            Dim listMCDData As New List(Of MCDNameClass)
            GetMCDDataByDrawing(listMCDData, drawNameSettingDic, PicName, RebarMCDFloorInfoDic)

            If listMCDData.Count <> 0 Then allMCDInfo.Add(PicName, listMCDData)
        Next

        ' Captions and field names are paired by index. CreateCol prepends the IsTable checkbox to
        ' both lists, so they must stay the same length and order.
        Dim colName As New List(Of String) From {
            "柱号",
            "标高",
            "bxh(圆柱直径)",
            "全部纵筋",
            "角筋",
            "b边一侧中部筋",
            "h边一侧中部筋",
            "箍筋类型",
            "箍筋",
            "节点核心区配筋"
        }
        Dim fieldName As New List(Of String) From {
            "ColNum",
            "Level",
            "Bxh",
            "Allzj",
            "Jj",
            "BCenter",
            "HCenter",
            "GjStyle",
            "Gj",
            "Mainj"
        }
        ' The first view is the category-wide column table, set up here directly.
        getTypeName = "柱表"
        nodeName = "柱表"
        BandedGridView1.Bands.Clear()
        CreateCol(colName, fieldName)
        Init()
        ' Row-select multi-select is what lets RowCellClick flip ticks on several selected rows at
        ' once.
        NewUserControlProjectLorleRel.DevOperatingClass.SetBandedGridViewAppearance(BandedGridView1)
        BandedGridView1.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect
    End Sub

    ''' <summary>
    ''' Builds column schedule rows for one drawing name, or for all drawings when getPic is 柱表. It
    ''' gathers the drawings' element ids and lets GetFloorInfoData pick matching entries from
    ''' rebarFloorInfoDic. Each column then becomes a ColDataClass holding its mark, elevation
    ''' range, size and the rebar strings from PoleInfoClass. Rows are appended to the caller's
    ''' listData.
    ''' </summary>
    Sub GetColDataByFloor(ByRef listData As List(Of ColDataClass), drawNameSettingDic As Dictionary(Of String, List(Of DrawNameClass)), getPic As String, rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass)))

        Dim listSheetId As New List(Of ElementId)
        For Each sheetTitle As String In drawNameSettingDic.Keys
            Select Case sheetTitle
                Case "柱墙图"
                    Dim listDrawName As List(Of DrawNameClass) = drawNameSettingDic(sheetTitle)
                    For Each drawname As DrawNameClass In listDrawName
                        Dim picName As String = drawname.DrawName
                        ' A drawing whose name equals getPic is taken, and getPic = 柱表 takes every
                        ' drawing under 柱墙图.
                        If picName = getPic Or getPic = "柱表" Then
                            ' Distinct removes repeats within one drawing only, so an id shared by
                            ' two drawings can still appear twice in listSheetId.
                            Dim listId As List(Of ElementId) = drawname.ListId.Distinct.ToList()
                            listSheetId.AddRange(listId)
                        End If
                    Next
            End Select
        Next

        ' The result is a list of dictionaries, each mapping element id to PoleInfoClass. Empty
        ' dictionaries are skipped.
        Dim getFloorInfoResult As List(Of Dictionary(Of ElementId, PoleInfoClass)) = PlanDrawPublicClass.GetFloorInfoData(doc, listSheetId, rebarFloorInfoDic)
        For Each tempDic As Dictionary(Of ElementId, PoleInfoClass) In getFloorInfoResult
            If tempDic.Keys.Count = 0 Then Continue For

            For Each colId As ElementId In tempDic.Keys
                Dim name As String = ""
                Dim xy As String = ""

                Dim el As Element = doc.GetElement(colId)

                ' Expects at least one 类型标记 parameter on the element. An empty mark falls back to
                ' the element name, so a blank mark on a type named KZ1 gives KZ1.
                Dim typeMark As String = el.GetParameters("类型标记")(0).AsString
                If typeMark = "" Then name = el.Name Else name = typeMark

                ' Size is filled only when both b and h exist. AsValueString uses the document's
                ' display units, so b=600 and h=500 in millimetres give 600X500.
                If el.GetParameters("b").Count = 0 Or el.GetParameters("h").Count = 0 Then
                    xy = ""
                Else
                    Dim strB As String = el.GetParameters("b")(0).AsValueString
                    Dim strH As String = el.GetParameters("h")(0).AsValueString
                    xy = strB & "X" & strH
                End If

                Dim colInfo As PoleInfoClass = tempDic(colId)

                Dim level As String = ""

                Dim floorEl As Level

                ' The document's floor list is rebuilt for every column. The loops below stop at
                ' Count-2 so that listFloor(i + 1), the next floor, is always in range.
                Dim listFloor As List(Of RevitLibIxreVik.FloorDefinition) = New List(Of RevitLibIxreVik.FloorDefinition)
                listFloor = RevitLibIxreVik.RevitDBOClass.GetRevitFloor(doc)
                ' Single-floor column: the range runs from its floor's mElevation to the next
                ' listed floor's, each formatted to three decimals, so 3.6 and 7.2 give
                ' 3.600～7.200. A matching floor with no Number is skipped, which leaves level
                ' empty when it is the only match.
                If colInfo.FloorList.Count = 1 Then
                    floorEl = doc.GetElement(colInfo.FloorList(0))
                    For i As Integer = 0 To listFloor.Count - 2
                        If floorEl.Id = listFloor(i).mElementId Then
                            Dim tempFloor As RevitLibIxreVik.FloorDefinition = listFloor(i)
                            If tempFloor.Number Is Nothing Or tempFloor.Number = "" Then
                                Continue For
                            Else
                                Dim aboveFloorFloor As RevitLibIxreVik.FloorDefinition = listFloor(i + 1)
                                level = Format(tempFloor.mElevation, "#0.000") & "～" & Format(aboveFloorFloor.mElevation, "#0.000")
                            End If
                        End If
                    Next
                Else
                    ' Multi-floor column: the first FloorList entry is the bottom and the last
                    ' entry the top. The top is then moved to the next listed floor, so the range
                    ' covers the top storey. If no numbered match is found, the last entry stays
                    ' the top.
                    Dim bottomFloorEl As Level
                    Dim topFloorEl As Level
                    bottomFloorEl = doc.GetElement(colInfo.FloorList(0))
                    topFloorEl = doc.GetElement(colInfo.FloorList(colInfo.FloorList.Count - 1))

                    For i As Integer = 0 To listFloor.Count - 2
                        If topFloorEl.Id = listFloor(i).mElementId Then
                            Dim tempFloor As RevitLibIxreVik.FloorDefinition = listFloor(i)
                            If tempFloor.Number Is Nothing Or tempFloor.Number = "" Then
                                Continue For
                            Else
                                Dim aboveFloorFloor As RevitLibIxreVik.FloorDefinition = listFloor(i + 1)
                                topFloorEl = doc.GetElement(aboveFloorFloor.mElementId)
                                Exit For
                            End If
                        End If
                    Next
                    ' Level.Elevation is in Revit internal feet. Multiplying by 304.8 gives
                    ' millimetres and dividing by 1000 gives metres, so 10 ft becomes 3.048. The
                    ' single-floor branch instead formats mElevation as it stands.
                    level = (bottomFloorEl.Elevation * 304.8 / 1000).ToString("F3") & "～" & (topFloorEl.Elevation * 304.8 / 1000).ToString("F3")
                End If
                ' Text containing 同箍筋配筋 is cleared before the row is built, so the core-zone cell
                ' shows blank for that column.
                If colInfo.HxqGjValue.Contains("同箍筋配筋") = True Then
                    colInfo.HxqGjValue = ""
                End If

                Dim colData As New ColDataClass(name, level, xy, colInfo.allValue, colInfo.jjValue, colInfo.bbValue, colInfo.hbValue, colInfo.gjTypeValue, colInfo.Gj, colInfo.HxqGjValue)

                ' Duplicate filtering relies on List.Contains and therefore on how ColDataClass
                ' defines equality. Rows from several drawings collapse only when that equality
                ' treats them as equal.
                If Not listData.Contains(colData) Then listData.Add(colData)

            Next
        Next
    End Sub
    ''' <summary>
    ''' Runs the same pipeline as GetColDataByFloor for walls. Ids come from the 柱墙图 drawings named
    ''' getPic, or from all of them for 砼墙表, and are grouped by GetFloorInfoData. Each wall becomes
    ''' a WallNameClass with its mark, elevation range, thickness and the horizontal, vertical and
    ''' tie bar strings.
    ''' </summary>
    Sub GetWallDataByFloor(ByRef listData As List(Of WallNameClass), drawNameStteingDic As Dictionary(Of String, List(Of DrawNameClass)), getPic As String, rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass)))

        Dim listSheetId As New List(Of ElementId)
        For Each sheetTitle As String In drawNameStteingDic.Keys
            Select Case sheetTitle
                Case "柱墙图"
                    Dim listDrawName As List(Of DrawNameClass) = drawNameStteingDic(sheetTitle)
                    For Each drawname As DrawNameClass In listDrawName
                        Dim picName As String = drawname.DrawName
                        If picName = getPic Or getPic = "砼墙表" Then
                            Dim listId As List(Of ElementId) = drawname.ListId.Distinct.ToList()
                            listSheetId.AddRange(listId)
                        End If
                    Next
            End Select
        Next

        Dim getFloorInfoResult As List(Of Dictionary(Of ElementId, PoleInfoClass)) = PlanDrawPublicClass.GetFloorInfoData(doc, listSheetId, rebarFloorInfoDic)

        For Each tempDic As Dictionary(Of ElementId, PoleInfoClass) In getFloorInfoResult
            If tempDic.Keys.Count = 0 Then Continue For
            For Each colId As ElementId In tempDic.Keys
                Dim xy As String = ""
                Dim name As String = ""
                Dim wallH As String = ""

                Dim el As Element = doc.GetElement(colId)
                Dim typeMark As String = el.GetParameters("类型标记")(0).AsString
                If typeMark = "" Then name = el.Name Else name = typeMark

                ' Thickness is the first 厚度 parameter as a display string, so the element must
                ' carry that parameter.
                wallH = el.GetParameters("厚度")(0).AsValueString

                Dim level As String = ""

                Dim topFloorEl As Level
                Dim colInfo As PoleInfoClass = tempDic(colId)
                Dim listFloor As List(Of RevitLibIxreVik.FloorDefinition) = New List(Of RevitLibIxreVik.FloorDefinition)
                listFloor = RevitLibIxreVik.RevitDBOClass.GetRevitFloor(doc)

                ' The elevation range follows the same two cases as for columns. One floor spans
                ' to the next listed floor using mElevation. Several floors span from the first
                ' entry to the floor above the last, using Elevation converted from feet to
                ' metres.
                If colInfo.FloorList.Count = 1 Then
                    topFloorEl = doc.GetElement(colInfo.FloorList(0))
                    For i As Integer = 0 To listFloor.Count - 2
                        If topFloorEl.Id = listFloor(i).mElementId Then
                            Dim tempFloor As RevitLibIxreVik.FloorDefinition = listFloor(i)
                            If tempFloor.Number Is Nothing Or tempFloor.Number = "" Then
                                Continue For
                            Else
                                Dim aboveFloorFloor As RevitLibIxreVik.FloorDefinition = listFloor(i + 1)
                                level = Format(tempFloor.mElevation, "#0.000") & "～" & Format(aboveFloorFloor.mElevation, "#0.000")
                            End If
                        End If
                    Next
                Else
                    Dim bottomFloor As Level
                    bottomFloor = doc.GetElement(colInfo.FloorList(0))
                    topFloorEl = doc.GetElement(colInfo.FloorList(colInfo.FloorList.Count - 1))

                    For i As Integer = 0 To listFloor.Count - 2
                        If topFloorEl.Id = listFloor(i).mElementId Then
                            Dim tempFloor As RevitLibIxreVik.FloorDefinition = listFloor(i)
                            If tempFloor.Number Is Nothing Or tempFloor.Number = "" Then
                                Continue For
                            Else
                                Dim aboveFloorFloor As RevitLibIxreVik.FloorDefinition = listFloor(i + 1)
                                topFloorEl = doc.GetElement(aboveFloorFloor.mElementId)
                                Exit For
                            End If
                        End If
                    Next
                    level = (bottomFloor.Elevation * 304.8 / 1000).ToString("F3") & "～" & (topFloorEl.Elevation * 304.8 / 1000).ToString("F3")
                End If

                Dim colData As New WallNameClass(name, level, wallH, colInfo.SpValue, colInfo.CzValue, colInfo.Ljj)

                If Not listData.Contains(colData) Then listData.Add(colData)


            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds coupling beam rows from the 梁图 drawings named getPic, or from all of them for 连梁表.
    ''' Unlike columns and walls, the level text is the floor's 楼层编号 property rather than an
    ''' elevation, and the size string uses a lowercase x.
    ''' </summary>
    Sub GetbeamDataByDrawing(ByRef listData As List(Of BeamNameClass), drawNameStteingDic As Dictionary(Of String, List(Of DrawNameClass)), getPic As String, rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, PoleInfoClass)))

        Dim listBeamId As New List(Of ElementId)
        For Each sheetTitle As String In drawNameStteingDic.Keys
            Select Case sheetTitle
                Case "梁图"
                    Dim listDrawName As List(Of DrawNameClass) = drawNameStteingDic(sheetTitle)
                    For Each drawname As DrawNameClass In listDrawName
                        Dim picName As String = drawname.DrawName
                        If picName = getPic Or getPic = "连梁表" Then
                            Dim listId As List(Of ElementId) = drawname.ListId.Distinct.ToList()
                            listBeamId.AddRange(listId)
                        End If
                    Next
            End Select
        Next

        Dim getFloorInfoResult As List(Of Dictionary(Of ElementId, PoleInfoClass)) = PlanDrawPublicClass.GetFloorInfoData(doc, listBeamId, rebarFloorInfoDic)

        For Each tempDic As Dictionary(Of ElementId, PoleInfoClass) In getFloorInfoResult
            If tempDic.Keys.Count <= 0 Then Continue For
            For Each beamId As ElementId In tempDic.Keys
                Dim el As Element = doc.GetElement(beamId)
                Dim bEl, hEl As String
                Dim bxh As String = ""
                ' Both b and h are required here, with no fallback as there is for columns; b=300
                ' and h=600 give 300x600.
                bEl = el.GetParameters("b")(0).AsValueString
                hEl = el.GetParameters("h")(0).AsValueString
                bxh = bEl & "x" & hEl

                Dim objFloorInfo As PoleInfoClass = tempDic(beamId)
                Dim floorEl As Level
                ' One floor gives its number alone, and several give first～last, so 2 and 5 become
                ' 2～5. The ends are taken in FloorList order.
                floorEl = doc.GetElement(objFloorInfo.FloorList(0))
                Dim level As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(floorEl, "楼层编号", doc)
                If objFloorInfo.FloorList.Count > 1 Then
                    Dim topFloor As Level = doc.GetElement(objFloorInfo.FloorList(objFloorInfo.FloorList.Count - 1))
                    Dim topLevel As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(topFloor, "楼层编号", doc)
                    level = level & "～" & topLevel
                End If


                Dim typeName As String = ""
                Dim typeMark As String = el.GetParameters("类型标记")(0).AsString
                If typeMark = "" Then typeName = el.Name Else typeName = typeMark

                ' The third field is the fixed text 详施工图 for every beam; the remaining strings
                ' come straight from PoleInfoClass.
                Dim beamData As New BeamNameClass(typeName, level, "详施工图", bxh, objFloorInfo.Sbtcj, objFloorInfo.Xbtcj, objFloorInfo.Gj, objFloorInfo.Yj)

                If Not listData.Contains(beamData) Then listData.Add(beamData)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Merges door/window rows for the 门窗图 drawings named getPic, or for all of them with 门窗表. No
    ''' floor grouping helper is used. Each outer key of rebarFloorInfoDic found among the collected
    ''' ids contributes its rows, and rows sharing an MCDNum merge into one entry that carries
    ''' per-level counts.
    ''' </summary>
    Sub GetMCDDataByDrawing(ByRef listData As List(Of MCDNameClass), drawNameStteingDic As Dictionary(Of String, List(Of DrawNameClass)), getPic As String, rebarFloorInfoDic As Dictionary(Of ElementId, Dictionary(Of ElementId, MCDNameClass)))

        Dim listMCDId As New List(Of ElementId)
        For Each sheetTitle As String In drawNameStteingDic.Keys
            Select Case sheetTitle
                Case "门窗图"
                    Dim listDrawName As List(Of DrawNameClass) = drawNameStteingDic(sheetTitle)
                    For Each drawname As DrawNameClass In listDrawName
                        Dim picName As String = drawname.DrawName
                        If picName = getPic Or getPic = "门窗表" Then
                            Dim listId As List(Of ElementId) = drawname.ListId.Distinct.ToList()
                            listMCDId.AddRange(listId)
                        End If
                    Next
            End Select
        Next

        For Each temp As KeyValuePair(Of ElementId, Dictionary(Of ElementId, MCDNameClass)) In rebarFloorInfoDic
            ' The outer key must be one of the selected drawings' ids; keys of other drawings are
            ' ignored.
            If Not listMCDId.Contains(temp.Key) Then Continue For

            If temp.Value.Count <= 0 Then Continue For
            For Each mcdId As KeyValuePair(Of ElementId, MCDNameClass) In temp.Value
                ' Linear search by MCDNum. A repeat calls AddLevelNum on the existing list entry
                ' with the repeat's Level and a count of 1. A new number is added as its Clone and
                ' becomes the entry that later repeats update.
                Dim hasSame As Boolean = False
                For Each mcd As MCDNameClass In listData
                    If mcdId.Value.MCDNum = mcd.MCDNum Then
                        mcd.AddLevelNum(mcdId.Value.Level, 1)
                        hasSame = True
                        Exit For
                    End If
                Next
                If Not hasSame Then listData.Add(mcdId.Value.Clone)

            Next
        Next

    End Sub

    Private Sub Expand_Click(sender As Object, e As EventArgs) Handles Expand.Click
        SelectStyle.ExpandAll()
    End Sub

    Private Sub Shrink_Click(sender As Object, e As EventArgs) Handles Shrink.Click
        SelectStyle.CollapseAll()
    End Sub

    ''' <summary>
    ''' Appends one child node per DrawName under colPic, walking every key of the dictionary in
    ''' order; an empty dictionary adds nothing. Load relies on passing a dictionary that holds a
    ''' single settings title at a time.
    ''' </summary>
    Private Sub WriteIn(drawNameStteingDic As Dictionary(Of String, List(Of DrawNameClass)), colPic As TreeListNode)
        If drawNameStteingDic.Keys.Count = 0 Then Return
        Dim listName As New List(Of String)
        For Each strKey As String In drawNameStteingDic.Keys

            Dim listInfo As List(Of DrawNameClass) = drawNameStteingDic(strKey)
            For Each pc As DrawNameClass In listInfo
                listName.Add(pc.DrawName)
            Next
        Next

        For index As Integer = 0 To listName.Count - 1
            SelectStyle.AppendNode(New Object() {listName(index)}, colPic)
        Next


    End Sub

    ''' <summary>
    ''' Single-table output: checks the active view, packs the current grid's ticked rows into the
    ''' handler field for its category, and raises the external event.
    ''' </summary>
    Private Sub PointArr_Click(sender As Object, e As EventArgs) Handles PointArr.Click
        ' Output is allowed on sheets, plan views, legends and drafting views. Any other view type
        ' shows a message and stops before the form is minimized.
        Dim isSheet As Boolean = TypeOf (doc.ActiveView) Is ViewSheet
        Dim isFloorPlan As Boolean = TypeOf (doc.ActiveView) Is ViewPlan
        Dim a = (doc.ActiveView.ViewType = ViewType.Legend)
        Dim b = (doc.ActiveView.ViewType = ViewType.DraftingView)
        If Not isSheet And Not isFloorPlan And Not a And Not b Then
            MessageBox.Show("当前视图无法生成标高，请切换至平面视图", "提示")
            Exit Sub
        End If

        ' The form is minimized before the event runs, and each no-data exit below restores it.
        ' The MaxRowsNum text is passed as it stands; its LostFocus and KeyPress handlers keep it
        ' a positive integer.
        Me.WindowState = FormWindowState.Minimized
        Dim makeRowIndex As String = MaxRowsNum.Text
        m_Handler.doc = doc
        Dim colDic As New Dictionary(Of String, List(Of ColDataClass))
        Dim wallDic As New Dictionary(Of String, List(Of WallNameClass))
        Dim beamDic As New Dictionary(Of String, List(Of BeamNameClass))
        Dim MCDDic As New Dictionary(Of String, DataTable)

        Select Case tableSwitch
            Case "柱表"
                ' The grid source is the list bound by Init. A null source, which Init sets when
                ' there are no rows, is treated as empty. Only IsTable rows go into a one-entry
                ' dictionary keyed by nodeName.
                Dim colList As List(Of ColDataClass) = GridControl1.DataSource
                If colList Is Nothing Then colList = New List(Of ColDataClass)
                colDic.Add(nodeName, (From c In colList Where c.IsTable = True).ToList())
                ' With no ticked rows the form is restored and nothing is raised.
                If colDic.Count = 0 OrElse colDic.Values(0).Count = 0 Then
                    MessageBox.Show("表格无数据", "提示")
                    Me.WindowState = FormWindowState.Normal
                    Exit Sub
                Else
                    m_Handler.getInfo = colDic
                End If

            Case "连梁表"
                Dim beamList As List(Of BeamNameClass) = GridControl1.DataSource
                If beamList Is Nothing Then beamList = New List(Of BeamNameClass)
                beamDic.Add(nodeName, (From c In beamList Where c.IsTable = True).ToList())
                If beamDic.Count = 0 OrElse beamDic.Values(0).Count = 0 Then
                    MessageBox.Show("表格无数据", "提示")
                    Me.WindowState = FormWindowState.Normal
                    Exit Sub
                Else
                    m_Handler.getInfo2 = beamDic
                End If
            Case "砼墙表"
                Dim wallList As List(Of WallNameClass) = GridControl1.DataSource
                If wallList Is Nothing Then wallList = New List(Of WallNameClass)
                wallDic.Add(nodeName, (From c In wallList Where c.IsTable = True).ToList())
                If wallDic.Count = 0 OrElse wallDic.Values(0).Count = 0 Then
                    MessageBox.Show("表格无数据", "提示")
                    Me.WindowState = FormWindowState.Normal
                    Exit Sub
                Else
                    m_Handler.getInfo1 = wallDic
                End If
            Case "门窗表"
                ' For doors/windows the grid holds the DataTable built in Init. A copy is filtered
                ' so that dropping unticked rows leaves the grid's table unchanged. Removal runs
                ' from the last row down, so indexes still to be visited do not shift.
                Dim mcdTable As DataTable = GridControl1.DataSource
                If mcdTable Is Nothing Then mcdTable = New DataTable
                Dim MCD_Copy As DataTable = mcdTable.Copy
                For i As Integer = MCD_Copy.Rows.Count - 1 To 0 Step -1
                    ' IsTable is a Boolean column whose text is True or False, hence the lowercase
                    ' compare.
                    If MCD_Copy.Rows(i)("IsTable").ToString.ToLower = "false" Then
                        MCD_Copy.Rows.RemoveAt(i)
                    End If
                Next
                MCDDic.Add(nodeName, MCD_Copy)

                If GridControl1.DataSource Is Nothing OrElse MCDDic(nodeName).Rows.Count < 1 Then
                    MessageBox.Show("表格无数据", "提示")
                    Me.WindowState = FormWindowState.Normal
                    Exit Sub
                End If
                m_Handler.getInfo3 = MCDDic

                ' Header captions for the handler, one per drawing: the text before the first 层
                ' plus 层, so 3层门窗图 gives 3层, followed by 合计. Entry 0, the category name, is
                ' skipped. For a single drawing only its own caption is kept, matching the columns
                ' CreateCol1 and Init create.
                Dim listNum As New List(Of String)
                If nodeName = "门窗表" Then


                    For i = 1 To listPoleName_MCD.Count - 1
                        Dim listD As List(Of String) = Split(listPoleName_MCD(i), "层").ToList
                        Dim numS As String = listD.First & "层"

                        listNum.Add(numS)
                    Next
                    listNum.Add("合计")
                Else

                    For i = 1 To listPoleName_MCD.Count - 1
                        If listPoleName_MCD(i) <> nodeName Then Continue For
                        Dim listD As List(Of String) = Split(listPoleName_MCD(i), "层").ToList
                        Dim numS As String = listD.First & "层"

                        listNum.Add(numS)
                    Next
                    listNum.Add("合计")

                End If
                m_Handler.TempList = listNum

        End Select

        ' Shared settings for every category; isSingle marks output from this form rather than
        ' from the batch form. Raise only queues the request, so the handler runs after this
        ' method returns.
        m_Handler.gettypeName = tableSwitch
        m_Handler.TableForm = Me
        m_Handler.getRow = makeRowIndex
        m_Handler.isSingle = True
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Batch output: opens a BatchCreateTable with the ticked rows of every stored key of the
    ''' current category, both category-wide and per drawing. It also passes the name list, the
    ''' settings and the shared handler, and leaves the choice of drawings to that form.
    ''' </summary>
    Private Sub Batch_Click(sender As Object, e As EventArgs) Handles Batch.Click
        Dim isSheet As Boolean = TypeOf (doc.ActiveView) Is ViewSheet
        Dim isFloorPlan As Boolean = TypeOf (doc.ActiveView) Is ViewPlan
        Dim a = (doc.ActiveView.ViewType = ViewType.Legend)
        Dim b = (doc.ActiveView.ViewType = ViewType.DraftingView)
        If Not isSheet And Not isFloorPlan And Not a And Not b Then
            MessageBox.Show("当前视图无法生成标高，请切换至平面视图", "提示")
            Exit Sub
        End If
        Me.WindowState = FormWindowState.Minimized
        ' A new form object is created on each click; IsFromOpen decides whether it is shown.
        Dim CreateTableForm As New BatchCreateTable()
        Select Case getTypeName
            Case "柱表"

                Dim dicCol As New Dictionary(Of String, List(Of ColDataClass))
                ' Ticks are read from the stored row objects, so rows unticked in any earlier grid
                ' view are left out here as well.
                For Each kvp As KeyValuePair(Of String, List(Of ColDataClass)) In allCollInfo
                    dicCol.Add(kvp.Key, (From c In kvp.Value Where c.IsTable = True).ToList())
                Next
                CreateTableForm.colInfo = dicCol
                CreateTableForm.listPoleName = listPoleName_Col
            Case "砼墙表"
                Dim dicWall As New Dictionary(Of String, List(Of WallNameClass))
                For Each kvp As KeyValuePair(Of String, List(Of WallNameClass)) In allWallInfo
                    dicWall.Add(kvp.Key, (From c In kvp.Value Where c.IsTable = True).ToList())

                Next
                CreateTableForm.wallInfo = dicWall
                CreateTableForm.listPoleName = listPoleName_Col
            Case "连梁表"
                Dim dicBeam As New Dictionary(Of String, List(Of BeamNameClass))
                For Each kvp As KeyValuePair(Of String, List(Of BeamNameClass)) In allBeamInfo
                    dicBeam.Add(kvp.Key, (From c In kvp.Value Where c.IsTable = True).ToList())

                Next
                CreateTableForm.beamInfo = dicBeam
                CreateTableForm.listPoleName = listPoleName_Beam
            Case "门窗表"
                Dim dicMCD As New Dictionary(Of String, List(Of MCDNameClass))
                Dim dicMCD_DoorBox As New Dictionary(Of String, List(Of MCDNameClass))
                For Each kvp As KeyValuePair(Of String, List(Of MCDNameClass)) In allMCDInfo
                    dicMCD.Add(kvp.Key, (From c In kvp.Value Where c.IsTable = True).ToList())

                Next

                CreateTableForm.MCDInfo = dicMCD
                CreateTableForm.listPoleName = listPoleName_MCD
        End Select
        ' Shares this form's m_ExEvent and m_Handler, so both forms raise the same event and fill
        ' the same handler fields; TableForm still points at this form.
        CreateTableForm.commandData = commandData
        CreateTableForm.drawNameSettingDic = drawNameSettingDic
        CreateTableForm.getRow = MaxRowsNum.Text
        CreateTableForm.app = app
        CreateTableForm.doc = doc
        CreateTableForm.getTypeName = tableSwitch
        m_Handler.TableForm = Me
        CreateTableForm.m_ExEvent = m_ExEvent
        CreateTableForm.m_Handler = m_Handler
        CreateTableForm.isWhichForm = 1

        ' The current process's main window is used as the owner. If Control.FromHandle finds no
        ' control for that handle, Show receives Nothing and the form opens without an owner.
        Dim h As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        If Not PlanDrawPublicClass.IsFromOpen(CreateTableForm) Then
            CreateTableForm.Show(System.Windows.Forms.Control.FromHandle(h))
        End If

    End Sub

    ''' <summary>
    ''' Returns rows in the view's displayed order by visiting row handles 0 to RowCount-1, so
    ''' sorting and filtering in the grid carry over. Each row must be a ColDataClass; the 1 and 2
    ''' variants below do the same for walls and beams.
    ''' </summary>
    Function GetGridViewFilteredAndSortedData(ByVal view As GridView) As Object
        Dim list As New List(Of ColDataClass)
        Dim rowHandle As Integer = 0
        While rowHandle < view.RowCount
            Dim item As ColDataClass = view.GetRow(rowHandle)
            list.Add(item)
            rowHandle += 1
        End While
        Return list
    End Function
    Function GetGridViewFilteredAndSortedData1(ByVal view As GridView) As Object
        Dim list As New List(Of WallNameClass)
        Dim rowHandle As Integer = 0
        While rowHandle < view.RowCount
            Dim item As WallNameClass = view.GetRow(rowHandle)
            list.Add(item)
            rowHandle += 1

        End While
        Return list
    End Function
    Function GetGridViewFilteredAndSortedData2(ByVal view As GridView) As Object
        Dim list As New List(Of BeamNameClass)
        Dim rowHandle As Integer = 0
        While rowHandle < view.RowCount
            Dim item As BeamNameClass = view.GetRow(rowHandle)
            list.Add(item)
            rowHandle += 1
        End While
        Return list
    End Function
    ''' <summary>
    ''' Orders column rows in two groups, marks ending in a digit first and then the rest. Each
    ''' group is bubble-sorted by its last character, stopping early when a pass makes no swap. Only
    ''' that character counts, so KZ12 and KZ2 tie on 2, and KZ3, KZa, KZ1 becomes KZ1, KZ3, KZa.
    ''' </summary>
    Private Sub SortList(ByRef listData As List(Of ColDataClass))
        Dim col_ As New List(Of ColDataClass)
        Dim col_H As New List(Of ColDataClass)
        For i As Integer = 0 To listData.Count - 1
            Dim cc As String = listData(i).ColNum.Last
            If IsNumeric(cc) Then
                col_.Add(listData(i))
            Else
                col_H.Add(listData(i))
            End If
        Next
        Dim exchange As Boolean = True
        For order As Integer = 1 To col_.Count - 1
            exchange = False
            For i As Integer = 0 To col_.Count - order - 1
                Dim a As String = col_(i).ColNum.Last
                Dim b As String = col_(i + 1).ColNum.Last
                Dim zz As Integer = CInt(a)
                ' Single characters compare as strings here, which for the digits 0 to 9 matches
                ' numeric order.
                If a > b Then
                    Dim temp As Object
                    temp = col_(i)
                    col_(i) = col_(i + 1)
                    col_(i + 1) = temp
                    exchange = True
                End If
            Next
            If exchange = False Then
                Exit For
            End If
        Next
        Dim exchange_H As Boolean = True
        For order As Integer = 1 To col_H.Count - 1
            exchange_H = False
            For i As Integer = 0 To col_H.Count - order - 1
                Dim a As String = col_H(i).ColNum.Last
                Dim b As String = col_H(i + 1).ColNum.Last
                ' String.Compare is culture-aware, so non-digit endings sort by the current
                ' culture's rules.
                If String.Compare(a, b) = 1 Then
                    Dim temp_H As Object
                    temp_H = col_H(i)
                    col_H(i) = col_H(i + 1)
                    col_H(i + 1) = temp_H
                    exchange_H = True
                End If
            Next
            If exchange_H = False Then
                Exit For
            End If
        Next

        listData.Clear()
        listData.AddRange(col_)
        listData.AddRange(col_H)


    End Sub
    ''' <summary>
    ''' Regex test for the ASCII digits 0 to 9 only; the pattern also matches an empty string.
    ''' Inside this class it is called in place of VB's IsNumeric, and a Char argument is widened to
    ''' a one-character string.
    ''' </summary>
    Public Shared Function IsNumeric(ByVal value As String) As Boolean
        Return Regex.IsMatch(value, "^[0-9]*$")
    End Function
    ''' <summary>
    ''' Prepends the IsTable checkbox to the caller's lists, so each call needs fresh lists. Every
    ''' column gets its own captionless band, so band order sets column order. Only IsTable is
    ''' editable, and it uses RepositoryItemCheckEdit1.
    ''' </summary>
    Private Sub CreateCol(colName As List(Of String), fieldName As List(Of String))
        colName.Insert(0, "全选/全不选（单击）")
        fieldName.Insert(0, "IsTable")

        For i As Integer = 0 To colName.Count - 1
            Dim col As String = colName(i)
            Dim field As String = fieldName(i)
            Dim bandcol As New BandedGridColumn()


            Dim band As GridBand = BandedGridView1.Bands.AddBand("")
            If field = "IsTable" Then
                bandcol.OptionsColumn.ReadOnly = False
                bandcol.ColumnEdit = RepositoryItemCheckEdit1
            Else
                bandcol.OptionsColumn.ReadOnly = True
            End If

            bandcol.FieldName = field
            bandcol.Caption = col
            bandcol.Visible = True
            bandcol.VisibleIndex = colName.Count
            band.Columns.Add(bandcol)
        Next

    End Sub
    ''' <summary>
    ''' Door/window layout: IsTable and four fixed columns each get their own band, then one 门窗数量
    ''' band holds a column per level plus a 合计 total. The first loop covers indexes 0 to 4 only, so
    ''' colName needs four entries before the insert.
    ''' </summary>
    Private Sub CreateCol1(colName As List(Of String), fieldName As List(Of String))
        colName.Insert(0, "全选/全不选（单击）")
        fieldName.Insert(0, "IsTable")

        For i As Integer = 0 To 4
            Dim col As String = colName(i)
            Dim field As String = fieldName(i)
            Dim bandcol As New BandedGridColumn()


            Dim band As GridBand = BandedGridView1.Bands.AddBand("")
            bandcol.FieldName = field
            bandcol.Caption = col
            bandcol.Visible = True
            If field = "IsTable" Then
                bandcol.OptionsColumn.ReadOnly = False
            Else
                bandcol.OptionsColumn.ReadOnly = True
            End If
            bandcol.VisibleIndex = colName.Count
            band.Columns.Add(bandcol)

        Next

        Dim mainBand As GridBand = BandedGridView1.Bands.AddBand("门窗数量")

        If nodeName = "门窗表" Then
            For i = 1 To listPoleName_MCD.Count - 1
                Dim listD As List(Of String) = Split(listPoleName_MCD(i), "层").ToList
                Dim numS As String = listD.First & "层"
                ' Str adds a leading space for positive numbers, so i = 1 gives the field name
                ' "Num 1". Init builds its DataTable columns the same way, and the names must
                ' match for cells to bind. Because i is the drawing's position in
                ' listPoleName_MCD, a single drawing at index 3 still uses "Num 3".
                Dim FieldNumS As String = "Num" & Str(i)
                'must be create newly in circle,or else ,only the last one to be added.
                Dim bandcol As New BandedGridColumn()


                bandcol.FieldName = FieldNumS
                bandcol.Caption = numS
                bandcol.Visible = True
                bandcol.VisibleIndex = colName.Count
                bandcol.Width = 75
                bandcol.OptionsColumn.FixedWidth = True

                mainBand.Columns.Add(bandcol)
            Next
        Else
            For i = 1 To listPoleName_MCD.Count - 1
                If listPoleName_MCD(i) <> nodeName Then Continue For
                Dim listD As List(Of String) = Split(listPoleName_MCD(i), "层").ToList
                Dim numS As String = listD.First & "层"
                Dim FieldNumS As String = "Num" & Str(i)
                'must be create newly in circle,or else ,only the last one to be added.
                Dim bandcol As New BandedGridColumn()

                bandcol.FieldName = FieldNumS
                bandcol.Caption = numS
                bandcol.Visible = True
                bandcol.VisibleIndex = colName.Count
                bandcol.Width = 75
                bandcol.OptionsColumn.FixedWidth = True

                mainBand.Columns.Add(bandcol)
            Next
        End If


        ' Total column bound to the field Num, which Init fills from MCDNameClass.Num.
        Dim c As String = "合计"
        Dim f As String = "Num"
        Dim b As New BandedGridColumn()
        b.FieldName = f
        b.Caption = c
        b.Visible = True
        b.VisibleIndex = colName.Count
        b.Width = 70
        b.OptionsColumn.FixedWidth = True

        mainBand.Columns.Add(b)


    End Sub
    ''' <summary>
    ''' A root node makes the category and the node name the same. A child node takes its category
    ''' from the parent, and its drawing name selects the rows. Columns are rebuilt before Init
    ''' binds data so that the field names exist.
    ''' </summary>
    Private Sub SelectStyle_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles SelectStyle.FocusedNodeChanged
        If SelectStyle.FocusedNode.ParentNode Is Nothing Then
            nodeName = SelectStyle.FocusedNode.GetDisplayText(TreeListColumn1)
            getTypeName = nodeName
            tableSwitch = nodeName
        Else
            nodeName = SelectStyle.FocusedNode.GetDisplayText(TreeListColumn1)
            getTypeName = SelectStyle.FocusedNode.ParentNode.GetDisplayText(TreeListColumn1)
            tableSwitch = getTypeName
        End If
        SetShowContent(tableSwitch)
        Init()
    End Sub
    ''' <summary>
    ''' Rebuilds the band layout for a category between BeginInit and EndInit, so the grid lays out
    ''' once. Captions and fields are paired by index as in Load. The door/window case turns bands
    ''' on so the 门窗数量 header shows.
    ''' </summary>
    Private Sub SetShowContent(getTypeName As String)
        BandedGridView1.BeginInit()
        If getTypeName = "砼墙表" Then
            BandedGridView1.Bands.Clear()
            Dim colName As New List(Of String) From {
                    "编号",
                    "标高",
                    "墙厚",
                    "水平分布筋",
                    "垂直分布筋",
                    "拉筋"
                }
            Dim fieldName As New List(Of String) From {
                "WallNum",
                "WallLevel",
                "WallH",
                "Hfbj",
                "Vfbj",
                "WallLj"
            }
            CreateCol(colName, fieldName)
            Init()
        ElseIf getTypeName = "连梁表" Then
            BandedGridView1.Bands.Clear()
            Dim colName As New List(Of String) From {
                    "编号",
                     "所在层号",
                    "相对标高差",
                        "梁截面bxh",
                    "上部纵筋",
                    "下部纵筋",
                    "箍筋",
                    "腰筋"
                }
            Dim fieldName As New List(Of String) From {
                 "BeamNum",
                 "BeamLevel",
                  "BeamBgc",
                "BeamLjm",
                "Top",
                "Down",
                "BeamGj",
                "BeamYj"
            }
            CreateCol(colName, fieldName)
        ElseIf getTypeName = "柱表" Then
            BandedGridView1.Bands.Clear()
            Dim colName As New List(Of String) From {
                     "柱号",
                    "标高",
                    "bxh(圆柱直径)",
                    "全部纵筋",
                    "角筋",
                    "b边一侧中部筋",
                        "h边一侧中部筋",
                    "箍筋类型",
                    "箍筋",
                    "节点核心区配筋"
                }
            Dim fieldName As New List(Of String) From {
                 "ColNum",
                 "Level",
                  "Bxh",
                "Allzj",
                "Jj",
                "BCenter",
                "HCenter",
                "GjStyle",
                "Gj",
                "Mainj"
            }
            CreateCol(colName, fieldName)
        ElseIf getTypeName = "门窗表" Then
            BandedGridView1.Bands.Clear()
            BandedGridView1.OptionsView.ShowGroupPanel = False
            BandedGridView1.OptionsView.ShowBands = True
            Dim colName As New List(Of String) From {
                     "类别",
                     "编号",
                    "名称",
                 "洞口尺寸(宽x高)"
            }
            Dim fieldName As New List(Of String) From {
                 "Category",
                 "MCDNum",
                 "Name",
                 "Size"
            }
            CreateCol1(colName, fieldName)



        End If
        BandedGridView1.EndInit()

    End Sub
    ''' <summary>
    ''' Binds the rows for the current category and nodeName to the grid. Both branches look for the
    ''' key equal to nodeName; without such a key the list stays empty and the grid source is
    ''' cleared. Columns, walls and beams bind lists of row objects, while doors/windows bind a
    ''' DataTable built here.
    ''' </summary>
    Sub Init()
        Select Case getTypeName
            Case "柱表"
                Dim newColInfo2 As New List(Of ColDataClass)
                If nodeName = "柱表" Then
                    For Each key As String In allCollInfo.Keys
                        If key = nodeName Then

                            newColInfo2.AddRange(allCollInfo(key))
                        Else
                            Continue For
                        End If
                    Next
                Else
                    For Each key As String In allCollInfo.Keys
                        Select Case key
                            Case nodeName
                                ' Assigns the stored list itself, so rows and ticks are shared
                                ' with allCollInfo.
                                newColInfo2 = allCollInfo(key)
                            Case Else
                                Continue For
                        End Select
                    Next

                End If

                ' Bound first so the view can report its rows, then re-read in view order, sorted
                ' and rebound.
                GridControl1.DataSource = newColInfo2
                Batch.Enabled = True
                If newColInfo2.Count = 0 Then
                    GridControl1.DataSource = Nothing
                    Exit Sub
                End If

                ' For example, levels 3.600～7.200 and 0.000～3.600 put the second row first, and
                ' two rows both at 0.000～3.600 are ordered by the ColNum text before (.
                Dim newColInfo As List(Of ColDataClass)
                newColInfo = GetGridViewFilteredAndSortedData(BandedGridView1)
                ' Each OrderBy re-sorts the whole list and keeps ties in order, so the last call
                ' is the main key. Rows sort by bottom elevation, then top elevation, then the
                ' mark before "(". Rows with an empty Level sort last. Otherwise CDbl needs both
                ' ends of Level, split on "～", to parse as numbers.
                newColInfo = newColInfo.OrderBy(Function(x) x.ColNum.Split("(").First).OrderBy(Function(x) If(x.Level = "", Double.MaxValue, CDbl(x.Level.Split("～").Last))).OrderBy(Function(x) If(x.Level = "", Double.MaxValue, CDbl(x.Level.Split("～").First))).ToList
                GridControl1.DataSource = newColInfo
                BandedGridView1.OptionsView.ShowGroupPanel = False
                BandedGridView1.OptionsView.ShowBands = False
            Case "砼墙表"
                Dim newColInfo2 As New List(Of WallNameClass)
                If nodeName = "砼墙表" Then
                    For Each key As String In allWallInfo.Keys
                        If key = nodeName Then

                            newColInfo2.AddRange(allWallInfo(key))
                        Else
                            Continue For
                        End If
                    Next
                Else
                    For Each key As String In allWallInfo.Keys
                        Select Case key
                            Case nodeName
                                newColInfo2 = allWallInfo(key)
                            Case Else
                                Continue For
                        End Select
                    Next
                End If

                GridControl1.DataSource = newColInfo2
                Batch.Enabled = True
                If newColInfo2.Count = 0 Then
                    GridControl1.DataSource = Nothing
                    Exit Sub
                End If

                ' Walls and beams are rebound in the view's current order without any further
                ' sorting.
                GridControl1.DataSource = GetGridViewFilteredAndSortedData1(BandedGridView1)


                BandedGridView1.OptionsView.ShowGroupPanel = False
                BandedGridView1.OptionsView.ShowBands = False
            Case "连梁表"
                Dim newbeamInfo2 As New List(Of BeamNameClass)
                If nodeName = "连梁表" Then
                    For Each key As String In allBeamInfo.Keys
                        If key = nodeName Then

                            newbeamInfo2.AddRange(allBeamInfo(key))
                        Else
                            Continue For
                        End If
                    Next
                Else
                    For Each key As String In allBeamInfo.Keys
                        Select Case key
                            Case nodeName
                                newbeamInfo2 = allBeamInfo(key)
                            Case Else
                                Continue For
                        End Select
                    Next

                End If
                GridControl1.DataSource = newbeamInfo2
                Batch.Enabled = True
                If newbeamInfo2.Count = 0 Then
                    GridControl1.DataSource = Nothing
                    Exit Sub
                End If

                GridControl1.DataSource = GetGridViewFilteredAndSortedData2(BandedGridView1)

                BandedGridView1.OptionsView.ShowGroupPanel = False
                BandedGridView1.OptionsView.ShowBands = False
            Case "门窗表"
                Dim newMCDInfo2 As New List(Of MCDNameClass)
                If nodeName = "门窗表" Then
                    For Each key As String In allMCDInfo.Keys
                        If key = nodeName Then

                            newMCDInfo2.AddRange(allMCDInfo(key))
                        Else
                            Continue For
                        End If
                    Next
                Else
                    For Each key As String In allMCDInfo.Keys
                        Select Case key
                            Case nodeName
                                newMCDInfo2 = allMCDInfo(key)
                            Case Else
                                Continue For
                        End Select
                    Next

                End If


                ' Batch output is turned off for doors/windows; the other categories turn it back
                ' on.
                Batch.Enabled = False
                If newMCDInfo2.Count = 0 Then
                    GridControl1.DataSource = Nothing
                    Exit Sub
                End If


                ' The last OrderBy is the main key, so rows sort by Category and then by MCDNum.
                newMCDInfo2 = newMCDInfo2.OrderBy(Function(x) x.MCDNum).OrderBy(Function(x) x.Category).ToList


                ' The column order here fixes the position of each value in the row arrays below:
                ' IsTable, Category, MCDNum, Name, Size, Num, then one Num column per level. Grid
                ' columns bind by field name, so they can show Num last.
                Dim MCDTable As New DataTable
                MCDTable.Columns.Add("IsTable", GetType(Boolean))
                MCDTable.Columns.Add("Category")
                MCDTable.Columns.Add("MCDNum")
                MCDTable.Columns.Add("Name")
                MCDTable.Columns.Add("Size")
                MCDTable.Columns.Add("Num")
                If nodeName = "门窗表" Then
                    For i = 1 To listPoleName_MCD.Count - 1
                        Dim FieldNumS As String = "Num" & Str(i)
                        MCDTable.Columns.Add(FieldNumS)
                    Next
                Else
                    For i = 1 To listPoleName_MCD.Count - 1
                        If nodeName <> listPoleName_MCD(i) Then Continue For
                        Dim FieldNumS As String = "Num" & Str(i)
                        MCDTable.Columns.Add(FieldNumS)
                    Next
                End If

                For Each item As MCDNameClass In newMCDInfo2
                    ' Every row starts ticked; the DataTable converts the string True into the
                    ' Boolean column.
                    Dim itemArray As String() = {"True", item.Category, item.MCDNum, item.Name, item.Size, item.Num}
                    If nodeName = "门窗表" Then
                        For i = 1 To listPoleName_MCD.Count - 1
                            ' The level key is the drawing name before 层 without the suffix, so
                            ' 3层门窗图 looks up 3 in LevelNumDic. A missing key shows -, and a count
                            ' shows as Str text such as " 2".
                            Dim listD As List(Of String) = Split(listPoleName_MCD(i), "层").ToList
                            Dim numS As String = listD.First
                            Dim numArr As String() = {"-"}
                            If item.LevelNumDic.Keys.Contains(numS) Then
                                numArr = {Str(item.LevelNumDic(numS))}
                            End If
                            Dim a As String() = itemArray
                            ' Grows the row array by one slot per level, so that after all levels
                            ' its length equals the table's column count.
                            ReDim Preserve a(itemArray.Length + numArr.Length - 1)
                            numArr.CopyTo(a, itemArray.Length)
                            itemArray = a
                        Next
                    Else
                        For i = 1 To listPoleName_MCD.Count - 1
                            If nodeName <> listPoleName_MCD(i) Then Continue For

                            Dim listD As List(Of String) = Split(listPoleName_MCD(i), "层").ToList
                            Dim numS As String = listD.First
                            Dim numArr As String() = {"-"}
                            If item.LevelNumDic.Keys.Contains(numS) Then
                                numArr = {Str(item.LevelNumDic(numS))}
                            End If
                            Dim a As String() = itemArray
                            ReDim Preserve a(itemArray.Length + numArr.Length - 1)
                            numArr.CopyTo(a, itemArray.Length)
                            itemArray = a
                        Next
                    End If
                    MCDTable.Rows.Add(itemArray)
                Next

                GridControl1.DataSource = MCDTable


        End Select
        ' The grid fills the form area after every rebind.
        GridControl1.Dock = DockStyle.Fill

    End Sub
    ''' <summary>
    ''' Runs on LostFocus and accepts only a positive integer with no leading zero. Anything else,
    ''' such as 0 or 05, shows a message and resets the text to 20.
    ''' </summary>
    Private Sub MaxRowsNum_Leave(sender As Object, e As EventArgs) Handles MaxRowsNum.LostFocus

        Dim pattern As String = "^[1-9]\d*$"
        Dim R As New Regex(pattern)
        Dim strValue As String = Me.MaxRowsNum.Text
        Dim bResult As Boolean = R.IsMatch(strValue)
        If bResult = False Or MaxRowsNum.Text = "" Then
            MessageBox.Show("请将行数设为大于0的正整数", "提示")
            Me.MaxRowsNum.Text = "20"
        End If

    End Sub


    ''' <summary>
    ''' A left click on the IsTable header toggles all rows. The first row's state decides, and
    ''' every row is set to its opposite, so with the first row ticked all rows become unticked even
    ''' if some were not ticked. The DataRowCount check ensures a first row exists.
    ''' </summary>
    Private Sub BandedGridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles BandedGridView1.MouseDown
        If BandedGridView1.DataRowCount = 0 Then Exit Sub
        If e.Button = MouseButtons.Left Then
            Dim hitInfo As BandedGridHitInfo
            hitInfo = BandedGridView1.CalcHitInfo(e.X, e.Y)
            If hitInfo.InColumnPanel Then
                If hitInfo.Column IsNot Nothing AndAlso hitInfo.Column.FieldName = "IsTable" Then


                    Dim state As Boolean = False
                    For Each item In BandedGridView1.DataSource
                        If TypeOf (item) Is ColDataClass Then
                            state = CType(item, ColDataClass).IsTable
                        ElseIf TypeOf (item) Is WallNameClass Then
                            state = CType(item, WallNameClass).IsTable
                        ElseIf TypeOf (item) Is BeamNameClass Then
                            state = CType(item, BeamNameClass).IsTable
                        Else
                            ' In DataTable rows, column 0 is IsTable, because Init adds it first.
                            state = CType(item, DataRowView).Row(0)
                        End If
                        Exit For
                    Next

                    For Each item In BandedGridView1.DataSource
                        If TypeOf (item) Is ColDataClass Then
                            CType(item, ColDataClass).IsTable = Not state

                        ElseIf TypeOf (item) Is WallNameClass Then
                            CType(item, WallNameClass).IsTable = Not state
                        ElseIf TypeOf (item) Is BeamNameClass Then
                            CType(item, BeamNameClass).IsTable = Not state
                        Else
                            CType(item, DataRowView).Row(0) = Not state
                        End If
                    Next
                End If
                ' Refreshes after any left click in the column header area, whether or not
                ' anything was toggled.
                GridControl1.RefreshDataSource()
            End If
        End If
    End Sub


    ''' <summary>
    ''' A click on a checkbox cell sets every selected row to the opposite of the first selected
    ''' row's state; with three rows selected and the first ticked, all three become unticked. It is
    ''' skipped while Shift or Ctrl is held. Row objects are cast to BaseDataClass, and DataTable
    ''' rows use column 0.
    ''' </summary>
    Private Sub BandedGridView1_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles BandedGridView1.RowCellClick
        If noSet Then Exit Sub
        If e.Column.FieldName = "IsTable" Then
            Dim intRows() As Integer = BandedGridView1.GetSelectedRows
            Dim obj As Object = BandedGridView1.GetRow(intRows(0))
            Dim state As Boolean = False
            If TypeOf obj Is DataRowView Then
                state = CType(obj, DataRowView).Row(0)
            Else
                state = CType(obj, BaseDataClass).IsTable
            End If
            For Each intIndex As Integer In intRows
                Dim obj1 As Object = BandedGridView1.GetRow(intIndex)
                If TypeOf obj1 Is DataRowView Then
                    CType(obj1, DataRowView).Row(0) = Not state
                Else
                    CType(obj1, BaseDataClass).IsTable = Not state
                End If
            Next
            GridControl1.RefreshDataSource()
        End If
    End Sub

    ''' <summary>
    ''' Key down and key up keep noSet in step with Shift and Ctrl.
    ''' </summary>
    Private Sub BandedGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles BandedGridView1.KeyDown
        If e.KeyCode = Keys.ShiftKey Or e.KeyCode = Keys.ControlKey Then
            noSet = True
        End If
    End Sub

    Private Sub BandedGridView1_KeyUp(sender As Object, e As KeyEventArgs) Handles BandedGridView1.KeyUp
        If e.KeyCode = Keys.ShiftKey Or e.KeyCode = Keys.ControlKey Then
            noSet = False
        End If
    End Sub

    Private Sub MaxRowsNum_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MaxRowsNum.KeyPress
        InputControlInteger(sender, e)
    End Sub
    ''' <summary>
    ''' Filters keystrokes for MaxRowsNum. Backspace always passes, other non-digits are swallowed,
    ''' and a 0 typed into an empty box is swallowed so the value cannot start with zero. Expects
    ''' the sender to be a TextBox.
    ''' </summary>
    Private Sub InputControlInteger(ByVal sender As Object, ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim strData As String = String.Empty
        If Not sender Is Nothing Then strData = CType(sender, System.Windows.Forms.TextBox).Text

        If e.KeyChar <> Chr(&H8) Then
            If Not IsNumeric(e.KeyChar) Then e.Handled = True : Exit Sub
        End If
        '长度
        If strData.Length = 0 Then
            If e.KeyChar = "0" Then e.Handled = True : Exit Sub
        End If
    End Sub

End Class
