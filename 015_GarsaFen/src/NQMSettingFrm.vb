' A Revit add-in dialog lets the user gather rooms or "天棚" elements into a grouped tree, shows the
' "天棚吊顶高度" value of the element behind the clicked node in cbDc, and sends edits of that value
' back to Revit. The caller sets doc, m_app, m_uiApp and m_listSelectIds, then calls Init. Init
' fills the tree and colData, then binds the first node. colData is the grouping that every tree
' builder replaces and every binder reads. Binding writes m_listElem, m_elem and m_colNQM through
' ByRef arguments, and the apply paths copy them into m_handler before raising m_event. View
' hiding and view-range changes go through m_hideRangeHandler with a numeric type code.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports RevitLibIxreVik

Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports Autodesk.Revit.UI.Selection
Imports System.Runtime.InteropServices
Imports System.Math
Public Class NQMSettingFrm


    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public doc As Document
    Public m_uiApp As UIApplication
    ''' <summary>
    ''' Element ids handed in before Init; Init groups only the rooms or the floors tagged "天棚"
    ''' among them.
    ''' </summary>
    Public m_listSelectIds As List(Of ElementId)
    Public m_handler As NQMEventHandler
    Public m_event As ExternalEvent

    ''' <summary>
    ''' m_elem, m_listElem and m_colNQM are filled by BindLDMDataList1 through its ByRef parameters,
    ''' and are later copied into m_handler unchanged.
    ''' </summary>
    Public m_elem As Autodesk.Revit.DB.Element
    Public m_listElem As List(Of Autodesk.Revit.DB.Element)
    Public m_colNQM As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Mirrors cbDc.Text on every text change, so it is the height value the handler receives.
    ''' </summary>
    Public m_txtDc As String
    Public m_selectedType As String
    ''' <summary>
    ''' cbDc text captured on Enter; SelectedIndexChanged and Leave compare against it to decide
    ''' whether to raise "Set".
    ''' </summary>
    Private m_initDDHeightValue As String
    ''' <summary>
    ''' Current grouping: a Collection of Collections, one inner Collection per tree child node and
    ''' in the same order, with each inner item 1 used for that node's label.
    ''' </summary>
    Private colData As Microsoft.VisualBasic.Collection
    Dim rc As New RoomClass
    Dim m_tpClass As New TPClass
    ''' <summary>
    ''' Keyed by "typename_countitem_name" and filled by GetAddStr.
    ''' </summary>
    Dim colAddValue As Collection
    ''' <summary>
    ''' The handler gets its hide lists, offsets and type code from btnCtrl_Click and FormClosing,
    ''' then runs when m_hideRangeEvent is raised.
    ''' </summary>
    Public m_hideRangeHandler As DecorateHideViewRangeHandler
    Public m_hideRangeEvent As ExternalEvent
    ''' <summary>
    ''' Starts True and is only read in FormClosing, so the closing request is raised unless
    ''' something sets it False.
    ''' </summary>
    Public isInit As Boolean = True
    ''' <summary>
    ''' True when a leaf group node is the target, False when the root node with children is; it is
    ''' passed to the handler with each "Set".
    ''' </summary>
    Public m_isSingleChange As Boolean

    ''' <summary>
    ''' While True, cbDc_SelectedIndexChanged returns at once, so cbDc text written during binding
    ''' does not raise a "Set" request.
    ''' </summary>
    Public m_clickNode As Boolean = False
    ''' <summary>
    ''' Holds the single open instance; FormClosed clears it, so the next InitForm builds a fresh
    ''' form.
    ''' </summary>
    Public Shared s_from As NQMSettingFrm

    ''' <summary>
    ''' Returns the live form if one exists, otherwise creates it; setup still needs the public
    ''' fields and Init.
    ''' </summary>
    Public Shared Function InitForm() As NQMSettingFrm
        If (s_from Is Nothing) Then
            s_from = New NQMSettingFrm()
        End If
        Return s_from
    End Function

    ''' <summary>
    ''' doc must already be set, because the handler takes doc.ActiveView and the tree builders call
    ''' doc.GetElement.
    ''' </summary>
    Public Sub Init()
        If rbtnTP.Checked Then
            m_selectedType = "天棚"
        Else
            m_selectedType = "房间"
        End If


        ' Each handler gets its own ExternalEvent, so model edits and view-range changes are
        ' raised apart from each other.
        m_hideRangeHandler = New DecorateHideViewRangeHandler
        m_hideRangeEvent = ExternalEvent.Create(m_hideRangeHandler)

        m_handler = New NQMEventHandler
        m_event = ExternalEvent.Create(m_handler)
        m_handler.m_ViewPlan = doc.ActiveView
        m_handler.qnmFrm = Me
        ' The tree keeps one root node; its children are the groups, and every builder clears and
        ' refills only those children.
        Dim roomNode As TreeNode = tvRoomName.Nodes(0)

        If m_selectedType = "房间" Then

            AddSelectedRoomNode(doc, m_listSelectIds, roomNode)

        Else
            AddSelectedTPNode(doc, m_listSelectIds, roomNode)

        End If
        ' Runs after the id-based fill and overrides it whenever the current Revit selection holds
        ' rooms or "天棚" elements. Otherwise it returns and keeps the id-based tree.
        GetSelElems()

        GetAddStr()
        ' Guards the initial bind so that setting cbDc text does not raise a "Set" request.
        m_clickNode = True
        BindLDMDataList1(doc, m_app, roomNode, m_listElem, m_elem, m_colNQM)
        m_clickNode = False
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the live UI selection. When the selection holds rooms and "天棚"
    ''' elements together, rooms win.
    ''' </summary>
    Public Sub GetSelElems()

        Dim listElems = RevitVersionClass.GetSelectElems(m_uiApp.ActiveUIDocument)

        Dim listTP As New List(Of Element)
        Dim listRoom As New List(Of Room)

        ' Non-room elements qualify only by their "构件类型" value being "天棚"; their class is not
        ' checked here.
        For Each elem In listElems
            If TypeOf elem Is Room Then
                listRoom.Add(elem)
            Else
                Dim strType = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
                If strType = "天棚" Then
                    listTP.Add(elem)
                End If
            End If

        Next

        ' With neither rooms nor "天棚" elements selected, it returns before touching the tree,
        ' colData or the radio buttons.
        If listRoom.Count > 0 Then
            m_selectedType = "房间"
        ElseIf listTP.Count > 0 Then
            m_selectedType = "天棚"
        Else
            Return
        End If
        Dim roomNode As TreeNode = tvRoomName.Nodes(0)
        If m_selectedType = "天棚" Then
            ' Checking rbtnTP fires rbtnTP_CheckedChanged, which unchecks rbtnRoom and sets
            ' m_selectedType again.
            rbtnTP.Checked = True
            Dim colTP As Collection = m_tpClass.ExtractTPName(listTP)
            roomNode.Nodes.Clear()
            If Not colTP Is Nothing AndAlso colTP.Count > 0 Then
                For Each col In colTP
                    Dim tpElem As Element = col.Item(1)
                    Dim tn As New TreeNode
                    ' Ceiling nodes are tagged with the integer id of the group's first element,
                    ' and GetRoomTPList1 matches on that id. The label is the type name plus the
                    ' group size, for example three elements of type X give "X(3)".
                    tn.Tag = tpElem.Id.IntegerValue
                    tn.Text = tpElem.Parameter(BuiltInParameter.ELEM_TYPE_PARAM).AsValueString & "(" & col.Count.ToString & ")"
                    roomNode.Nodes.Add(tn)
                Next

            End If
            colData = colTP

        Else

            Dim colRoom As Collection = rc.ExtractRoomName(listRoom)
            roomNode.Nodes.Clear()
            If Not colRoom Is Nothing AndAlso colRoom.Count > 0 Then
                For Each col In colRoom
                    Dim roomElem As Room = col.Item(1)
                    Dim tn As New TreeNode
                    ' Room nodes are tagged with the room name, which GetRoomTPList1 compares with
                    ' ROOM_NAME.
                    tn.Tag = roomElem.Parameter(BuiltInParameter.ROOM_NAME).AsString
                    tn.Text = roomElem.Parameter(BuiltInParameter.ROOM_NAME).AsString & "(" & col.Count.ToString & ")"
                    roomNode.Nodes.Add(tn)
                Next

            End If
            colData = colRoom
        End If
        roomNode.ExpandAll()
        ' An empty tree resets cbDc to its first item, which requires the combo box to hold at
        ' least one item.
        If roomNode.Nodes.Count = 0 Then
            cbDc.Text = cbDc.Items(0).ToString
        End If

    End Sub
    ''' <summary>
    ''' Builds room groups from the given ids, skipping every id whose element is not a Room. A
    ''' Nothing or empty list still clears the node and sets colData to the result for an empty
    ''' list.
    ''' </summary>
    Private Sub AddSelectedRoomNode(ByVal doc As Document, ByVal listElemIds As List(Of ElementId), ByRef tvRoomNode As TreeNode)

        Dim listRoom As New List(Of Room)
        If Not listElemIds Is Nothing AndAlso listElemIds.Count > 0 Then

            For Each elemId As ElementId In listElemIds
                Dim elem As Element = doc.GetElement(elemId)
                If Not TypeOf elem Is Room Then
                    Continue For
                End If
                listRoom.Add(elem)
            Next

        End If

        Dim colRoom As Collection = rc.ExtractRoomName(listRoom)
        tvRoomNode.Nodes.Clear()
        If Not colRoom Is Nothing AndAlso colRoom.Count > 0 Then
            For Each col In colRoom
                Dim roomElem As Room = col.Item(1)
                Dim tn As New TreeNode
                tn.Text = roomElem.Parameter(BuiltInParameter.ROOM_NAME).AsString & "(" & col.Count.ToString & ")"
                tn.Tag = roomElem.Parameter(BuiltInParameter.ROOM_NAME).AsString
                tvRoomNode.Nodes.Add(tn)
            Next

        End If
        colData = colRoom

        tvRoomNode.ExpandAll()

    End Sub
    ''' <summary>
    ''' Keeps only Floor elements whose "构件类型" is exactly "天棚"; Nothing elements and a Nothing
    ''' property value are skipped before the compare.
    ''' </summary>
    Private Sub AddSelectedTPNode(ByVal doc As Document, ByVal listElemIds As List(Of ElementId), ByRef tvRoomNode As TreeNode)

        Dim listTP As New List(Of Element)
        If Not listElemIds Is Nothing AndAlso listElemIds.Count > 0 Then
            Dim strClassType As String = String.Empty
            For Each elemId As ElementId In listElemIds
                Dim elem As Element = doc.GetElement(elemId)
                If (elem Is Nothing) OrElse (Not TypeOf elem Is Floor) Then
                    Continue For
                End If
                strClassType = RevitLibIxreVik.RevitDBOClass.GetProperValue(elem, doc, "构件类型")
                If strClassType Is Nothing OrElse strClassType <> "天棚" Then
                    Continue For
                End If

                listTP.Add(elem)
            Next

        End If
        ' Tagging and labelling follow the same scheme as GetSelElems, so both fills produce nodes
        ' that the binders read the same way.
        Dim colTP As Collection = m_tpClass.ExtractTPName(listTP)
        tvRoomNode.Nodes.Clear()
        If Not colTP Is Nothing AndAlso colTP.Count > 0 Then
            For Each col In colTP
                Dim tpElem As Element = col.Item(1)
                Dim tn As New TreeNode
                tn.Text = tpElem.Parameter(BuiltInParameter.ELEM_TYPE_PARAM).AsValueString & "(" & col.Count.ToString & ")"
                tn.Tag = tpElem.Id.IntegerValue
                tvRoomNode.Nodes.Add(tn)
            Next

        End If
        colData = colTP

        tvRoomNode.ExpandAll()

    End Sub
    ''' <summary>
    ''' Loads additive values from the database into colAddValue. If the query fails, the collection
    ''' stays empty and no error is raised.
    ''' </summary>
    Private Sub GetAddStr()
        colAddValue = New Collection

        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        ' Rows come from an inner join: detail rows against their class via a.pid = b.id, and
        ' against their add rows via c.pid = a.id.
        strSql = "Select b.typename,a.countitem,a.id,c.name,c.value from sys_cpt_zdy_detail a ,pub_cpt_class b,sys_cpt_zdy_detail_add c where a.pid=b.id And a.id=c.pid"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(strSql, ds, "") Then
        Else
            If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim strType As String = String.Empty
                Dim strNumItem As String = String.Empty
                Dim strAddName As String = String.Empty
                Dim iID As Integer = 0
                Dim dAddValue As Double = 0.0
                For Each item As DataRow In ds.Tables(0).Rows

                    ' Rows with an empty typename fall into the empty branch and add nothing.
                    If item("typename") Is Nothing OrElse CType(item("typename"), String).Length = 0 Then


                    Else
                        If item("id") Is Nothing OrElse CType(item("id"), String).Length = 0 Then
                            Continue For
                        End If

                        iID = CLng(item("id"))
                        strType = item("typename")
                        If item("countitem") Is Nothing OrElse CType(item("countitem"), String).Length = 0 Then
                            Continue For
                        End If
                        strNumItem = item("countitem")
                        If item("name") Is Nothing OrElse CType(item("name"), String).Length = 0 Then
                            Continue For
                        End If
                        strAddName = item("name")
                        If item("value") IsNot Nothing Then
                            If IsNumeric(item("value")) Then
                                dAddValue = item("value")
                            End If
                        End If

                        ' For example typename "A", countitem "B" and name "C" give the key
                        ' "A_B_C"; the first row with a key wins and later duplicates are skipped.
                        Dim k As String = strType & "_" & strNumItem & "_" & strAddName
                        If colAddValue.Contains(k) Then
                            Continue For
                        End If

                        colAddValue.Add(dAddValue, k)

                    End If

                Next
            End If



        End If

    End Sub

    ''' <summary>
    ''' Clicking a node repaints the root and its direct children white, undoing the gray that
    ''' MouseLeave paints on the selected node, then binds the clicked node.
    ''' </summary>
    Private Sub tvRoomName_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvRoomName.NodeMouseClick
        m_clickNode = True
        Dim roomNode As TreeNode
        roomNode = e.Node
        '枚举所有节点  
        For Each nd As TreeNode In tvRoomName.Nodes
            nd.BackColor = System.Drawing.Color.White
            If nd.Nodes.Count > 0 Then
                For Each nd1 As TreeNode In nd.Nodes
                    nd1.BackColor = System.Drawing.Color.White
                Next
            End If

        Next
        ' A leaf is one group, and the root with children stands for all groups.
        If roomNode.Nodes.Count = 0 Then
            m_isSingleChange = True
        Else
            m_isSingleChange = False
        End If
        BindLDMDataList1(doc, m_app, roomNode, m_listElem, m_elem, m_colNQM)
        m_clickNode = False
    End Sub
    ''' <summary>
    ''' Geometry-based binding: the clicked node resolves to its group node and the first element
    ''' node, then the ceiling list and walls come from overlap tests in GetRoomTPList.
    ''' </summary>
    Private Sub BindLDMDataList(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal nodeRoom As TreeNode, ByRef listTP As List(Of Element), ByRef selectedTP As Element, ByRef colSelectedNQM As Microsoft.VisualBasic.Collection)

        Dim roomNode As TreeNode = Nothing
        Dim eleNode As TreeNode = Nothing
        If nodeRoom.Nodes.Count > 0 Then
            roomNode = nodeRoom
            eleNode = nodeRoom.Nodes(0)
        Else
            roomNode = nodeRoom.Parent
            eleNode = nodeRoom
        End If

        If roomNode Is Nothing OrElse roomNode.Nodes.Count = 0 Then

            Return
        End If
        If colData Is Nothing OrElse colData.Count = 0 Then
            Return
        End If

        listTP = GetRoomTPList(doc, app, colData, eleNode, selectedTP, colSelectedNQM)
        If listTP Is Nothing Then
            cbDc.Text = ""
            Return
        End If
        BindTPSingleAddDataList(doc, selectedTP)
    End Sub

    ''' <summary>
    ''' In room mode, ceilings on the level of the first room overlapping any matched wall go into
    ''' the list, once per overlapping wall, so duplicates can occur. The first ceiling overlapping
    ''' a wall of the clicked room's group becomes selectedTP.
    ''' </summary>
    Private Function GetRoomTPList(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                   ByVal colData As Microsoft.VisualBasic.Collection, ByVal roomNode As TreeNode, ByRef selectedTP As Element, ByRef colSelectedNQM As Microsoft.VisualBasic.Collection) As List(Of Element)
        Dim listElem As New List(Of Element)
        If m_selectedType = "房间" Then

            ' The level comes from the first room of the first group, so every group is searched
            ' on that single level.
            Dim lvl As Level = CType(CType(colData.Item(1), Microsoft.VisualBasic.Collection).Item(1), Room).Level
            Dim listTP As List(Of Element) = GetRevitElementClass.GetElementByClassName(doc, "天棚", lvl)
            If listTP Is Nothing OrElse listTP.Count = 0 Then
                Return listElem
            End If

            Dim colNQM As Microsoft.VisualBasic.Collection = GetRoomNQMList(doc, app, colData)
            If colNQM Is Nothing OrElse colNQM.Count = 0 Then
                Return listElem
            End If
            colSelectedNQM = colNQM

            Dim strRoomName As String = roomNode.Tag
            Dim wallGraphy As CadLib.GraphicsBlock = Nothing
            Dim roomTPGraphy As CadLib.GraphicsBlock = Nothing
            For Each col In colNQM
                For Each wallElem As Element In col
                    wallGraphy = GetWallGraphy(wallElem)
                    If wallGraphy Is Nothing Then
                        Continue For
                    End If
                    For Each tp In listTP
                        Graphics2DLib.Graphics2D.GetBoardGraphy(doc, app, tp, roomTPGraphy)
                        If roomTPGraphy Is Nothing Then
                            Continue For
                        End If
                        Dim overResult As CadLib.GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, roomTPGraphy, wallGraphy, overResult)
                        If overResult Is Nothing Then
                            Continue For
                        End If
                        listElem.Add(tp)

                    Next
                Next
            Next

            ' colNQM is keyed by room name in GetRoomNQMList, so the clicked node's Tag selects
            ' its own group of walls.
            If colNQM.Contains(strRoomName) Then
                Dim col As Collection = colNQM.Item(strRoomName)
                For Each wallElem As Element In col
                    wallGraphy = GetWallGraphy(wallElem)
                    If wallGraphy Is Nothing Then
                        Continue For
                    End If
                    For Each tp In listTP
                        Graphics2DLib.Graphics2D.GetBoardGraphy(doc, app, tp, roomTPGraphy)
                        If roomTPGraphy Is Nothing Then
                            Continue For
                        End If
                        Dim overResult As CadLib.GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, roomTPGraphy, wallGraphy, overResult)
                        If overResult Is Nothing Then
                            Continue For
                        End If
                        selectedTP = tp
                        Exit For
                    Next
                    If Not selectedTP Is Nothing Then
                        Exit For
                    End If
                Next


            End If
        Else
            ' In ceiling mode the node Tag holds an element id. Every element of every group is
            ' returned, and the element with that id becomes selectedTP.
            Dim tpId As Integer = roomNode.Tag
            For Each col1 In colData
                For Each elem As Element In col1
                    If elem.Id.IntegerValue = tpId Then
                        selectedTP = elem

                    End If
                    listElem.Add(elem)
                Next
            Next

            colSelectedNQM = GetTPNQM(doc, m_app, colData)

        End If
        Return listElem
    End Function
    ''' <summary>
    ''' For each room group, collects the "内墙面" elements on the first room's level whose offset
    ''' outline overlaps the room's boundary outline. A wall touching several rooms of one group is
    ''' added once per room.
    ''' </summary>
    Private Function GetRoomNQMList(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                    ByVal colData As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection

        Dim ColNQM As New Microsoft.VisualBasic.Collection


        Dim lvl As Level = CType(CType(colData.Item(1), Microsoft.VisualBasic.Collection).Item(1), Room).Level
        Dim listNQM As List(Of Element) = GetRevitElementClass.GetElementByClassName(doc, "内墙面", lvl)
        If listNQM Is Nothing OrElse listNQM.Count = 0 Then
            Return ColNQM
        End If
        Dim rmbc As CurveArray
        Dim rmbcCol As Collection
        Dim roomGraphy As CadLib.GraphicsBlock = Nothing
        Dim strRoomName As String = ""
        ' Rooms with an empty name are skipped, and the group is stored under the last non-empty
        ' name seen in the loop.
        For Each colRoom As Collection In colData
            Dim colNQMTemp As New Collection
            For Each roomItem As Room In colRoom
                strRoomName = roomItem.Parameter(BuiltInParameter.ROOM_NAME).AsString
                If strRoomName = "" Then
                    Continue For
                End If
                rmbc = rc.GetRoomBoundaryCurves(roomItem)
                rmbcCol = TransformCurveArrayToLineArcCollection(rmbc)
                ' The boundary is first reduced to lines and arcs, because the graphics library is
                ' fed from that collection.
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(rmbcCol, roomGraphy)
                If roomGraphy Is Nothing Then
                    Continue For
                End If
                Dim wallGraphy As CadLib.GraphicsBlock = Nothing

                For Each wallElem In listNQM
                    wallGraphy = GetWallGraphy(wallElem)
                    If wallGraphy Is Nothing Then
                        Continue For
                    End If
                    Dim overResult As CadLib.GraphicsBlock() = Nothing
                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, roomGraphy, wallGraphy, overResult)
                    If overResult Is Nothing Then
                        Continue For
                    End If
                    colNQMTemp.Add(wallElem)

                Next
            Next
            ColNQM.Add(colNQMTemp, strRoomName)
        Next

        Return ColNQM

    End Function
    ''' <summary>
    ''' Widens an element's location graphic into an area. For a Wall the width goes from feet to
    ''' millimetres and half of it is the offset; a width of about 0.656 ft gives 200 mm and an
    ''' offset of 100. Other elements use an offset of 0.
    ''' </summary>
    Private Function GetWallGraphy(ByVal elem As Element) As CadLib.GraphicsBlock
        Dim flGraphy As CadLib.GraphicsBlock = Nothing
        Graphics2DLib.Graphics2D.GetLocationGraphy(doc, m_app, elem, flGraphy)
        If flGraphy Is Nothing Then
            Return Nothing
        End If

        Dim offset As Double = 0
        If TypeOf elem Is Autodesk.Revit.DB.Wall Then
            Dim wallElem As Autodesk.Revit.DB.Wall = elem
            offset = wallElem.Width * 304.8
        End If
        Return GraphicsMathLib.LayerObjectClass.GetAreaObj(flGraphy, CInt(offset / 2))
    End Function
    ''' <summary>
    ''' Returns one positional, unkeyed Collection of overlapping "内墙面" elements per ceiling group,
    ''' in the same order as colTPData.
    ''' </summary>
    Private Function GetTPNQM(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                    ByVal colTPData As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection

        Dim ColNQM As New Microsoft.VisualBasic.Collection


        For Each colTP As Collection In colTPData
            ' The level always comes from the first element of the first group, whatever colTP is,
            ' and the cast requires that element to be a Floor.
            Dim lvl As Level = CType(doc.GetElement(CType(CType(colTPData.Item(1), Microsoft.VisualBasic.Collection).Item(1), Floor).LevelId), Level)
            Dim colNQMTemp As New Collection
            For Each tp As Element In colTP
                Dim tpGraphy As CadLib.GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetBoardGraphy(doc, app, tp, tpGraphy)
                If tpGraphy Is Nothing Then
                    Continue For
                End If
                ' The wall list is fetched again for each ceiling element, even though the level
                ' is the same each time.
                Dim listNQM As List(Of Element) = GetRevitElementClass.GetElementByClassName(doc, "内墙面", lvl)

                Dim wallGraphy As CadLib.GraphicsBlock = Nothing
                For Each wallElem In listNQM
                    wallGraphy = GetWallGraphy(wallElem)
                    If wallGraphy Is Nothing Then
                        Continue For
                    End If
                    Dim overResult As CadLib.GraphicsBlock() = Nothing
                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, tpGraphy, wallGraphy, overResult)
                    If overResult Is Nothing Then
                        Continue For
                    End If
                    colNQMTemp.Add(wallElem)

                Next
            Next
            ColNQM.Add(colNQMTemp)

        Next

        Return ColNQM

    End Function

    ''' <summary>
    ''' Takes the first non-empty "天棚吊顶高度" value in the list. An empty or Nothing list shows cbDc's
    ''' first item.
    ''' </summary>
    Private Sub BindTPAddDataList(ByVal doc As Document, ByVal listTP As List(Of Element))
        Dim dcValue As String = ""
        If listTP Is Nothing OrElse listTP.Count = 0 Then
            cbDc.Text = cbDc.Items(0).ToString
            Return
        End If
        For Each tp In listTP
            If dcValue = "" Then
                dcValue = RevitLibIxreVik.RevitDBOClass.GetProperValue(tp, doc, "天棚吊顶高度")
            End If
        Next
        Dim nqmClass As String = "内墙面"
        Dim tpClassName As String = ""
        Dim tpAddClass As String = ""
        cbDc.Text = dcValue
    End Sub
    ''' <summary>
    ''' Without an element, cbDc is cleared. Otherwise it shows that element's "天棚吊顶高度" value.
    ''' </summary>
    Private Sub BindTPSingleAddDataList(ByVal doc As Document, ByVal tpElem As Element)
        Dim dcValue As String = ""
        If tpElem Is Nothing Then
            cbDc.Text = dcValue
            Return
        End If
        If dcValue = "" Then
            dcValue = RevitLibIxreVik.RevitDBOClass.GetProperValue(tpElem, doc, "天棚吊顶高度")
        End If

        cbDc.Text = dcValue
    End Sub

    ''' <summary>
    ''' Keeps m_txtDc in step with every text change, including text set by code during binding.
    ''' </summary>
    Private Sub cbDc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDc.TextChanged
        m_txtDc = cbDc.Text
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Raise only queues the request; the handler runs when Revit next allows API calls, so this
    ''' returns before any picking happens.
    ''' </summary>
    Private Sub btnPick_Click(sender As Object, e As EventArgs) Handles btnPick.Click
        m_handler.m_FunName = "Pick"
        m_event.Raise()
    End Sub
    ''' <summary>
    ''' Replaces the room groups with rooms picked interactively, relabels the children, and swaps
    ''' colData. Unlike the selection fills, it does not expand the node.
    ''' </summary>
    Public Sub AddRoomNode(ByRef tvRoomNode As TreeNode)


        Dim listRoom As List(Of Room) = rc.PickRooms(doc, m_uiApp)

        Dim colRoom As Collection = rc.ExtractRoomName(listRoom)
        tvRoomNode.Nodes.Clear()
        If Not colRoom Is Nothing AndAlso colRoom.Count > 0 Then
            For Each col In colRoom
                Dim roomElem As Room = col.Item(1)
                Dim tn As New TreeNode
                tn.Tag = roomElem.Parameter(BuiltInParameter.ROOM_NAME).AsString
                tn.Text = roomElem.Parameter(BuiltInParameter.ROOM_NAME).AsString & "(" & col.Count.ToString & ")"
                tvRoomNode.Nodes.Add(tn)
            Next

        End If
        colData = colRoom

    End Sub
    ''' <summary>
    ''' Same as AddRoomNode, but for picked ceiling elements tagged by element id.
    ''' </summary>
    Public Sub AddTPNode(ByRef tvRoomNode As TreeNode)

        Dim listTP As List(Of Element) = m_tpClass.PickTPs(doc, m_uiApp)

        Dim colTP As Collection = m_tpClass.ExtractTPName(listTP)
        tvRoomNode.Nodes.Clear()
        If Not colTP Is Nothing AndAlso colTP.Count > 0 Then
            For Each col In colTP
                Dim tpElem As Element = col.Item(1)
                Dim tn As New TreeNode
                tn.Tag = tpElem.Id.IntegerValue
                tn.Text = tpElem.Parameter(BuiltInParameter.ELEM_TYPE_PARAM).AsValueString & "(" & col.Count.ToString & ")"
                tvRoomNode.Nodes.Add(tn)
            Next

        End If
        colData = colTP

    End Sub

    ''' <summary>
    ''' Merges the bounding boxes into a Z range: top and cut take the highest Max.Z, and bottom and
    ''' depth take the lowest Min.Z. Elements without a box are ignored, and an empty list leaves
    ''' all four outputs untouched.
    ''' </summary>
    Private Sub GetViewRangeOffset(doc As Document, type As String, listRoom As List(Of Element),
                                   ByRef topOffset As Double, ByRef cutOffset As Double,
                                   ByRef bottomOffset As Double, ByRef depthOffset As Double)


        If listRoom Is Nothing OrElse listRoom.Count = 0 Then
            Return
        End If
        Dim boundingBox As BoundingBoxXYZ = Nothing
        Dim boxMaxZ As Double = 0
        Dim boxMinZ As Double = 0
        Dim isOrigin = True
        For Each roomElem As Element In listRoom
            ' Bounding boxes are read in the element's owner view, or in the model for elements
            ' with no owner view (-1).
            If roomElem.OwnerViewId Is Nothing OrElse roomElem.OwnerViewId.IntegerValue = -1 Then
                boundingBox = roomElem.get_BoundingBox(Nothing)
            Else
                boundingBox = roomElem.get_BoundingBox(doc.GetElement(roomElem.OwnerViewId))
            End If

            '修改本函数，有时boundingBox为空，添加本判断
            If boundingBox Is Nothing Then
                Continue For
            End If
            boxMaxZ = boundingBox.Max.Z
            boxMinZ = boundingBox.Min.Z

            ' The first element with a box seeds all four values, and later boxes only widen the
            ' range.
            If isOrigin Then
                topOffset = boxMaxZ
                cutOffset = boxMaxZ
                bottomOffset = boxMinZ
                depthOffset = boxMinZ
                isOrigin = False

            Else

                If topOffset < boxMaxZ Then
                    topOffset = boxMaxZ
                End If
                If bottomOffset > boxMinZ Then
                    bottomOffset = boxMinZ

                End If
                If depthOffset > boxMinZ Then
                    depthOffset = boxMinZ

                End If
                If cutOffset < boxMaxZ Then
                    cutOffset = boxMaxZ
                End If

            End If


        Next
        ' Cut drops 1 mm (1/304.8 ft) below the top; boxes spanning Z 0 to 10 ft give top 10, cut
        ' about 9.9967, and bottom and depth 0.
        cutOffset = cutOffset - 1 / 304.8

    End Sub
    ''' <summary>
    ''' Gathers every non-type element shown in the view that can be hidden there, but never rooms,
    ''' room tags or walls.
    ''' </summary>
    Private Function GetHideElements(doc As Document, v As Autodesk.Revit.DB.View) As List(Of ElementId)
        Dim ele_collector = New FilteredElementCollector(doc, v.Id)
        Dim listElem As List(Of Element) = ele_collector.WhereElementIsNotElementType().ToElements()
        Dim listHideElemId As New List(Of ElementId)
        For Each elem As Element In listElem
            If TypeOf elem Is Room OrElse TypeOf elem Is RoomTag Then
                Continue For
            End If
            If TypeOf elem Is Autodesk.Revit.DB.Wall Then
                Continue For
            End If
            If Not elem.CanBeHidden(v) Then
                Continue For
            End If
            listHideElemId.Add(elem.Id)
        Next
        Return listHideElemId
    End Function

    ''' <summary>
    ''' Returns only the ids of the listed elements that are hidden in the view; a Nothing list
    ''' gives an empty list.
    ''' </summary>
    Private Function GetUnhideElemenets(ByVal doc As Document, v As Autodesk.Revit.DB.View, ByVal listElem As List(Of Element)) As List(Of ElementId)
        Dim listElemId As New List(Of ElementId)
        If listElem Is Nothing Then
            Return listElemId
        End If
        For Each elem As Element In listElem
            If elem.IsHidden(v) Then
                listElemId.Add(elem.Id)
            End If
        Next
        Return listElemId
    End Function


    ''' <summary>
    ''' Opens LDMSettingJQFrm modally and does nothing else.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        Dim qlFrm As New LDMSettingJQFrm
        qlFrm.ShowDialog()


    End Sub
    ''' <summary>
    ''' Pushes the bound state to the handler as a "Set" request. The message box appears right
    ''' after Raise, before the queued handler has run.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        m_handler.m_elem = m_elem
        m_handler.m_txtDc = m_txtDc
        m_handler.m_listElem = m_listElem
        m_handler.m_colNQM = m_colNQM
        ' With no selected node, the previous m_isSingleChange value is kept.
        If Not tvRoomName.SelectedNode Is Nothing Then
            If tvRoomName.SelectedNode.Nodes.Count = 0 Then
                m_isSingleChange = True
            Else
                m_isSingleChange = False

            End If
        End If
        m_handler.m_isSingleChange = m_isSingleChange
        m_handler.m_FunName = "Set"
        m_event.Raise()
        ' The message appears only for a non-empty height, and only when a leaf other than "已选类型"
        ' or "已选类型" with children is selected.
        If cbDc.Text IsNot Nothing AndAlso cbDc.Text <> "" Then
            If Not tvRoomName.SelectedNode Is Nothing Then
                If tvRoomName.SelectedNode.Text <> "已选类型" AndAlso tvRoomName.SelectedNode.Nodes.Count = 0 Then
                    MsgBox("设置成功，可用属性查看或单构件计算选择天棚查看设置结果", MsgBoxStyle.OkOnly, "提示")
                ElseIf tvRoomName.SelectedNode.Text = "已选类型" AndAlso tvRoomName.SelectedNode.Nodes.Count <> 0 Then
                    MsgBox("设置成功，可用属性查看或单构件计算选择天棚查看设置结果", MsgBoxStyle.OkOnly, "提示")
                End If
            End If
        End If
    End Sub

    Private Sub tvRoomName_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles tvRoomName.BeforeSelect
    End Sub

    ''' <summary>
    ''' The two radio buttons are kept exclusive by hand, and only the button becoming checked sets
    ''' m_selectedType.
    ''' </summary>
    Private Sub rbtnRoom_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnRoom.CheckedChanged
        If rbtnRoom.Checked Then
            rbtnTP.Checked = False
            m_selectedType = "房间"

        End If
    End Sub

    Private Sub rbtnTP_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnTP.CheckedChanged
        If rbtnTP.Checked Then
            rbtnRoom.Checked = False
            m_selectedType = "天棚"

        End If
    End Sub

    ''' <summary>
    ''' Clearing the shared instance lets InitForm create a new form after this one closes.
    ''' </summary>
    Private Sub NQMSettingFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        s_from = Nothing
    End Sub

    ''' <summary>
    ''' Room mode hides the view's other elements, unhides hidden rooms and fits the view range to
    ''' the rooms, then raises type 1. Ceiling mode works only in a ViewPlan and raises type 0.
    ''' </summary>
    Private Sub btnCtrl_Click(sender As Object, e As EventArgs) Handles btnCtrl.Click
        If m_selectedType = "房间" Then
            ' Outside a plan view, SelectFloorForm must close with OK before anything is queued.
            If Not TypeOf doc.ActiveView Is ViewPlan Then
                Dim frm As New SelectFloorForm
                frm.init(m_uiApp)
                frm.ShowDialog()
                If frm.DialogResult <> DialogResult.OK Then
                    Return
                End If


            End If

            m_hideRangeHandler.listHideElemId = GetHideElements(doc, doc.ActiveView)
            m_hideRangeHandler.lvId = doc.ActiveView.LevelId
            Dim listRoom As List(Of Element) = rc.GetLevelRooms(doc, doc.ActiveView.GenLevel.Id)
            m_hideRangeHandler.listUnhideElemId = GetUnhideElemenets(doc, doc.ActiveView, listRoom)

            GetViewRangeOffset(doc, m_selectedType, listRoom, m_hideRangeHandler.topOffset, m_hideRangeHandler.cutOffset, m_hideRangeHandler.bottomOffset, m_hideRangeHandler.depthOffset)
            m_hideRangeHandler.type = 1
            m_hideRangeEvent.Raise()
        ElseIf m_selectedType = "天棚" Then
            ' This branch does not assign listHideElemId, so the handler keeps whatever an earlier
            ' room-mode call left.
            If TypeOf doc.ActiveView Is ViewPlan Then
                Dim listTP As List(Of Element) = GetRevitElementClass.GetElementByClassName(doc, "天棚", doc.ActiveView.GenLevel)
                m_hideRangeHandler.listUnhideElemId = GetUnhideElemenets(doc, doc.ActiveView, listTP)
                GetViewRangeOffset(doc, m_selectedType, listTP, m_hideRangeHandler.topOffset, m_hideRangeHandler.cutOffset, m_hideRangeHandler.bottomOffset, m_hideRangeHandler.depthOffset)
                m_hideRangeHandler.type = 0
                m_hideRangeEvent.Raise()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Raises the hide-range event with type 2 whenever isInit is True.
    ''' </summary>
    Private Sub NQMSettingFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If isInit Then

            m_hideRangeHandler.type = 2
            m_hideRangeEvent.Raise()
        End If
    End Sub

    ''' <summary>
    ''' Painting the selected node gray keeps it visible after the pointer leaves; the next node
    ''' click repaints it white.
    ''' </summary>
    Private Sub tvRoomName_MouseLeave(sender As Object, e As EventArgs) Handles tvRoomName.MouseLeave
        If tvRoomName.SelectedNode Is Nothing Then
            Return
        End If
        tvRoomName.SelectedNode.BackColor = System.Drawing.Color.Gray
    End Sub
    ''' <summary>
    ''' A node with children binds its first child. An empty "已选类型" node binds itself. Any other
    ''' leaf binds itself under its parent. It stops when the resolved group node has no children or
    ''' colData is empty.
    ''' </summary>
    Public Sub BindLDMDataList1(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal nodeRoom As TreeNode, ByRef listTP As List(Of Element), ByRef selectedTP As Element, ByRef colSelectedNQM As Microsoft.VisualBasic.Collection)

        Dim roomNode As TreeNode = Nothing
        Dim eleNode As TreeNode = Nothing
        If nodeRoom.Nodes.Count > 0 Then
            roomNode = nodeRoom
            eleNode = nodeRoom.Nodes(0)
        Else
            If nodeRoom.Text = "已选类型" Then
                roomNode = nodeRoom
                eleNode = nodeRoom
            Else
                roomNode = nodeRoom.Parent
                eleNode = nodeRoom
            End If
        End If

        If roomNode Is Nothing OrElse roomNode.Nodes.Count = 0 Then

            Return
        End If
        If colData Is Nothing OrElse colData.Count = 0 Then
            Return
        End If


        ' GetRoomTPList1 always returns a list, and its ByRef arguments update the form fields
        ' passed by Init and the node click.
        listTP = GetRoomTPList1(doc, app, colData, eleNode, selectedTP, colSelectedNQM)
        If listTP Is Nothing Then
            cbDc.Text = ""
            Return
        End If
        BindTPSingleAddDataList1(doc, selectedTP)
    End Sub
    ''' <summary>
    ''' Room mode resolves ceilings from the room's stored "装饰ID集合" property instead of geometry.
    ''' Ceiling mode returns all grouped elements and picks the one whose id matches the node Tag.
    ''' selectedTP is assigned only on a match, so it otherwise keeps the value passed in.
    ''' </summary>
    Private Function GetRoomTPList1(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                   ByVal colData As Microsoft.VisualBasic.Collection, ByVal roomNode As TreeNode, ByRef selectedTP As Element, ByRef colSelectedNQM As Microsoft.VisualBasic.Collection) As List(Of Element)
        Dim listElem As New List(Of Element)
        If m_selectedType = "房间" Then
            For Each col In colData
                For Each elem As Element In col
                    ' Every room in every group whose name equals the node Tag contributes its
                    ' stored ids.
                    If roomNode.Tag = elem.Parameter(BuiltInParameter.ROOM_NAME).AsString Then
                        Dim tpIDJsonValue As String = RevitDBOClass.GetPropertyValue(elem, "装饰ID集合", doc)
                        If tpIDJsonValue Is Nothing OrElse tpIDJsonValue = "" Then
                            Continue For

                        End If
                        ' For example "101;205;" gives ids 101 and 205; empty parts are skipped,
                        ' and a part that is not an integer makes CInt throw.
                        Dim arrTPId As String() = tpIDJsonValue.Split(";"c)
                        For Each strTPId In arrTPId
                            If strTPId = "" Then
                                Continue For
                            End If
                            Dim tpId As New ElementId(CInt(strTPId))
                            Dim tp As Element = doc.GetElement(tpId)
                            If tp Is Nothing Then
                                Continue For
                            End If
                            If RevitDBOClass.GetPropertyValue(tp, "构件类型", doc) = "天棚" Then
                                listElem.Add(tp)
                                ' The last qualifying id wins, so cbDc shows the height of the
                                ' last "天棚" element listed.
                                selectedTP = tp
                            End If
                        Next

                    End If

                Next
            Next
        Else
            Dim tpId As Integer = roomNode.Tag
            For Each col1 In colData
                For Each elem As Element In col1
                    If elem.Id.IntegerValue = tpId Then
                        selectedTP = elem

                    End If
                    listElem.Add(elem)
                Next
            Next

        End If
        Return listElem
    End Function
    Private Sub BindTPSingleAddDataList1(ByVal doc As Document, ByVal tpElem As Element)
        Dim dcValue As String = ""
        If tpElem Is Nothing Then
            cbDc.Text = dcValue
            Return
        End If
        If dcValue = "" Then
            dcValue = RevitLibIxreVik.RevitDBOClass.GetProperValue(tpElem, doc, "天棚吊顶高度")
        End If

        cbDc.Text = dcValue
    End Sub

    Private Sub cbDc_MouseEnter(sender As Object, e As EventArgs) Handles cbDc.MouseEnter
    End Sub

    Private Sub cbDc_MouseLeave(sender As Object, e As EventArgs) Handles cbDc.MouseLeave
    End Sub

    ''' <summary>
    ''' Lets through only backspace, digits and '.', and blocks '0' or '.' as the first character of
    ''' an empty box. On an empty box, '0' is rejected and '5' is accepted.
    ''' </summary>
    Private Sub InputControlDouble(ByVal sender As Object, ByRef e As KeyPressEventArgs)
        Dim strValue As String = String.Empty
        If (sender IsNot Nothing) Then
            strValue = CType(sender, System.Windows.Forms.ComboBox).Text
        End If

        If e.KeyChar <> ControlChars.Back AndAlso Not (IsNumeric(e.KeyChar)) AndAlso e.KeyChar <> "."c Then
            e.Handled = True
        Else


            If strValue.Length = 0 Then
                If e.KeyChar = "0"c OrElse e.KeyChar = "."c Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    Private Sub cbDc_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cbDc.KeyPress
        InputControlDouble(sender, e)
    End Sub

    ''' <summary>
    ''' Skipped during code-driven binding. Otherwise, a choice differing from the value captured on
    ''' Enter raises a "Set" request at once.
    ''' </summary>
    Private Sub cbDc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDc.SelectedIndexChanged

        If m_clickNode Then
            Return
        End If
        ' m_initDDHeightValue is refreshed only on Enter, so a choice already sent here is sent
        ' again by cbDc_Leave.
        If m_initDDHeightValue <> cbDc.Text Then

            m_handler.m_elem = m_elem
            m_handler.m_txtDc = m_txtDc
            m_handler.m_listElem = m_listElem
            m_handler.m_colNQM = m_colNQM
            m_handler.m_FunName = "Set"
            If Not tvRoomName.SelectedNode Is Nothing Then
                If tvRoomName.SelectedNode.Nodes.Count = 0 Then
                    m_isSingleChange = True
                Else
                    m_isSingleChange = False

                End If
            End If
            m_handler.m_isSingleChange = m_isSingleChange

            m_event.Raise()

        End If

    End Sub

    ''' <summary>
    ''' Keeps only the Line and Arc members of the array in their original order, and drops every
    ''' other curve type. A Nothing or empty array gives an empty collection.
    ''' </summary>
    Private Function TransformCurveArrayToLineArcCollection(curveArr As CurveArray) As Microsoft.VisualBasic.Collection
        Dim resultCol As New Microsoft.VisualBasic.Collection
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then
            Return resultCol
        End If
        Dim lineElem As Autodesk.Revit.DB.Line = Nothing
        Dim arcElem As Autodesk.Revit.DB.Arc = Nothing
        For Each crv As Curve In curveArr
            If TypeOf crv Is Autodesk.Revit.DB.Line Then
                lineElem = crv
                resultCol.Add(lineElem)
            ElseIf TypeOf crv Is Autodesk.Revit.DB.Arc Then
                arcElem = crv
                resultCol.Add(arcElem)
            End If
        Next
        Return resultCol
    End Function

    ''' <summary>
    ''' Records the height text on entry so that Leave and SelectedIndexChanged can tell whether the
    ''' user changed it.
    ''' </summary>
    Private Sub cbDc_Enter(sender As Object, e As EventArgs) Handles cbDc.Enter
        m_initDDHeightValue = cbDc.Text
    End Sub

    ''' <summary>
    ''' Raises "Set" on leaving only when the text differs from the value recorded on Enter, using
    ''' the leaf test for the single-change flag.
    ''' </summary>
    Private Sub cbDc_Leave(sender As Object, e As EventArgs) Handles cbDc.Leave
        If m_initDDHeightValue <> cbDc.Text Then

            m_handler.m_elem = m_elem
            m_handler.m_txtDc = m_txtDc
            m_handler.m_listElem = m_listElem
            m_handler.m_colNQM = m_colNQM
            m_handler.m_FunName = "Set"
            If Not tvRoomName.SelectedNode Is Nothing Then
                If tvRoomName.SelectedNode.Nodes.Count = 0 Then
                    m_isSingleChange = True
                Else
                    m_isSingleChange = False

                End If
            End If
            m_handler.m_isSingleChange = m_isSingleChange

            m_event.Raise()

        End If
    End Sub
End Class
