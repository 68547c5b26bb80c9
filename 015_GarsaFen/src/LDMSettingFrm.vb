' Drives a Revit dialog for setting the "垫层" and "回填土" values of elements whose "构件类型" is "楼地面",
' reached either directly or through rooms. Init builds a tree of grouped elements from the
' selection, loads database defaults into colAddValue, and fills the two combo boxes from element
' parameters or those defaults. Tree clicks and combo edits copy the current element, element list
' and texts into LDMEventHandler and raise its ExternalEvent with "Set" or "Pick", so that work
' runs later inside Revit's API context. A second handler, raised from Button1 and on closing,
' receives ids to hide and unhide plus view-range offsets. The form is one shared instance reached
' through InitForm.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
''' <summary>
''' Callers set doc, m_app, m_uiApp and m_listSelectIds before calling Init, because Init reads
''' doc.ActiveView and the id list at once. tvRoomName must already hold a root node at index 0,
''' since every tree-filling method writes under it.
''' </summary>
Public Class LDMSettingFrm
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public doc As Document
    Public m_uiApp As UIApplication
    Public m_listSelectIds As List(Of ElementId)
    Public m_handler As LDMEventHandler
    Public m_event As ExternalEvent
    Public m_elem As Element
    Public m_listElem As List(Of Element)
    Public m_txtDc As String
    Public m_txtHtt As String
    ''' <summary>
    ''' Mode string, either "房间" or "楼地面". It decides how tree nodes are built, how GetRoomLDMList
    ''' and BindLDMData resolve elements, and what Button1 sends to the hide handler. The radio
    ''' buttons and GetSelElems keep it in step.
    ''' </summary>
    Public m_selectedType As String

    ''' <summary>
    ''' Groups behind the tree's child nodes: a Collection of Collections, one inner Collection per
    ''' node in the same order, with the node's element first. Each tree-building method replaces
    ''' it, and BindLDMDataList reads all of it.
    ''' </summary>
    Private colData As Collection
    Private rc As New RoomClass
    Private ldmClass As New LDMClass
    ''' <summary>
    ''' Defaults from GetAddStr, keyed "typename_countitem_name". BindLDMAddData and
    ''' BindLDMAddDataList look up two "楼地面" keys here when an element has no value of its own.
    ''' </summary>
    Private colAddValue As Collection
    ''' <summary>
    ''' Both combo texts are captured when either combo gains focus. Leave and SelectedIndexChanged
    ''' raise "Set" only if m_txtDc or m_txtHtt now differ from these.
    ''' </summary>
    Dim m_initDcValue As String
    Dim m_initHTTValue As String
    Public m_hideRangeHandler As DecorateHideViewRangeHandler
    Public m_hideRangeEvent As ExternalEvent
    Dim isInit As Boolean = True
    Public m_isSingleChange As Boolean
    ''' <summary>
    ''' True while code fills the combos, so the SelectedIndexChanged handlers return instead of
    ''' raising "Set" for text the user did not choose.
    ''' </summary>
    Public m_clickNode As Boolean = False

    ''' <summary>
    ''' FormClosed sets this back to Nothing, so the next InitForm builds a fresh form instead of
    ''' returning a closed one.
    ''' </summary>
    Public Shared s_from As LDMSettingFrm
    Public Shared Function InitForm() As LDMSettingFrm
        If (s_from Is Nothing) Then
            s_from = New LDMSettingFrm()
        End If
        Return s_from
    End Function

    ''' <summary>
    ''' Order matters. The tree is first filled from m_listSelectIds, then GetSelElems may rebuild
    ''' it from the live selection. GetAddStr must run before BindLDMDataList, because the fallback
    ''' texts read colAddValue.
    ''' </summary>
    Public Sub Init()
        If rbtnLDM.Checked Then
            m_selectedType = "楼地面"
        Else
            m_selectedType = "房间"
        End If
        ' Both handlers and their ExternalEvents are created here, so every button or combo
        ' handler that raises them needs Init to have run first.
        m_hideRangeHandler = New DecorateHideViewRangeHandler
        m_hideRangeEvent = ExternalEvent.Create(m_hideRangeHandler)

        m_handler = New LDMEventHandler
        m_event = ExternalEvent.Create(m_handler)

        m_handler.m_ViewPlan = doc.ActiveView
        m_handler.ldmFrm = Me
        Dim tvRoomNode As TreeNode = tvRoomName.Nodes(0)
        If m_selectedType = "房间" Then
            AddSelectedRoomNode(doc, m_listSelectIds, tvRoomNode)
        Else
            AddSelectedLDMNode(doc, m_listSelectIds, tvRoomNode)
        End If
        GetSelElems()
        GetAddStr()
        ' Set around the initial binding so that writing the combo texts does not trigger a "Set"
        ' request.
        m_clickNode = True
        BindLDMDataList(doc, m_app, tvRoomNode, m_listElem)
        m_clickNode = False
    End Sub

    ''' <summary>
    ''' Reads the current Revit selection. Rooms win over "楼地面" elements: selecting one room and
    ''' five such elements gives room mode and a tree of the room only. With neither kind selected
    ''' it returns at once and leaves the tree built by Init.
    ''' </summary>
    Public Sub GetSelElems()
        Dim listElem As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetSelectElems(m_uiApp.ActiveUIDocument)
        Dim listFloor As New List(Of Element)
        Dim listRooms As New List(Of Room)
        For Each e As Element In listElem
            If TypeOf e Is Room Then
                listRooms.Add(e)
            Else
                If RevitLibIxreVik.RevitDBOClass.GetProperValue(e, doc, "构件类型") = "楼地面" Then
                    listFloor.Add(e)
                End If
            End If
        Next
        If listRooms.Count > 0 Then
            m_selectedType = "房间"
        ElseIf listFloor.Count > 0 Then
            m_selectedType = "楼地面"
        Else
            Return
        End If
        Dim tvRoomNode As TreeNode = tvRoomName.Nodes.Item(0)
        If m_selectedType = "楼地面" Then
            ' Checking the button also fires rbtnLDM_CheckedChanged, which unchecks the room
            ' button and sets the same mode string.
            rbtnLDM.Checked = True
            Dim listLDM As List(Of Element) = listFloor
            Dim rName As Collection = ldmClass.ExtractLDMName(listLDM)

            tvRoomNode.Nodes.Clear()
            If Not rName Is Nothing AndAlso rName.Count > 0 Then
                For Each de As Collection In rName
                    Dim rL As Element = de(1)
                    Dim nodeRoom As New TreeNode
                    ' Each child node stands for one group: Tag holds the first element's integer
                    ' id, and Text shows its type name plus the group size, so a group of three
                    ' reads like "TypeName(3)".
                    nodeRoom.Tag = rL.Id.IntegerValue
                    nodeRoom.Text = rL.Parameter(Autodesk.Revit.DB.BuiltInParameter.ELEM_TYPE_PARAM).AsValueString & "(" & de.Count.ToString & ")"
                    tvRoomNode.Nodes.Add(nodeRoom)
                Next
            End If
            colData = rName

        Else
            rbtnRoom.Checked = True
            Dim listRoom As List(Of Room) = listRooms
            Dim rName As Collection = rc.ExtractRoomName(listRoom)
            tvRoomNode.Nodes.Clear()
            If Not rName Is Nothing AndAlso rName.Count > 0 Then
                For Each de As Collection In rName
                    Dim rL As Room = de(1)
                    Dim nodeRoom As New TreeNode
                    nodeRoom.Tag = rL.Id.IntegerValue
                    nodeRoom.Text = rL.Parameter(Autodesk.Revit.DB.BuiltInParameter.ROOM_NUMBER).AsString & "(" & de.Count.ToString & ")"
                    tvRoomNode.Nodes.Add(nodeRoom)
                Next
            End If
            colData = rName
        End If
        tvRoomNode.ExpandAll()
        ' With no groups, the combos fall back to their first items; this needs both combo boxes
        ' to hold at least one item.
        If tvRoomNode.Nodes.Count = 0 Then
            cbDc.Text = cbDc.Items(0).ToString()
            cbHtt.Text = cbHtt.Items(0).ToString()
        End If
    End Sub

    ''' <summary>
    ''' Loads defaults from three joined tables. A row is skipped if typename, id, countitem or name
    ''' is missing or empty, and a missing or non-numeric value becomes 0. A row with typename
    ''' "楼地面", countitem "垫层体积" and name "垫层厚度" is what the "垫层" fallback later finds. If the query
    ''' fails or returns no rows, the collection stays empty and the fallbacks show 0.
    ''' </summary>
    Private Sub GetAddStr()
        colAddValue = New Collection
        Dim ds As DataSet = Nothing
        Dim sqlcmd As String = ""
        sqlcmd = "Select b.typename,a.countitem,a.id,c.name,c.value from sys_cpt_zdy_detail a ,pub_cpt_class b,sys_cpt_zdy_detail_add c where a.pid=b.id And a.id=c.pid"
        ' Clears any parameters left on the shared g_db object, since this query takes none.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlcmd, ds, "") Then
            If ds IsNot Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim typename As String = String.Empty
                    Dim cItem As String = String.Empty
                    Dim addName As String = String.Empty
                    Dim CptClassId As Integer = 0
                    Dim addValue As Double = 0
                    For Each dr As DataRow In ds.Tables(0).Rows
                        If dr("typename") Is Nothing OrElse IsDBNull(dr("typename")) OrElse CStr(dr("typename")).Length = 0 Then
                            Continue For
                        Else
                            If dr("id") Is Nothing OrElse CStr(dr("id")).Length = 0 Then
                                Continue For
                            Else
                                CptClassId = CLng(dr("id"))
                            End If
                            typename = CStr(dr("typename"))
                        End If
                        If dr("countitem") Is Nothing OrElse IsDBNull(dr("countitem")) OrElse CStr(dr("countitem")).Length = 0 Then
                            Continue For
                        Else
                            cItem = CStr(dr("countitem"))
                        End If
                        If dr("name") Is Nothing OrElse IsDBNull(dr("name")) OrElse CStr(dr("name")).Length = 0 Then
                            Continue For
                        Else
                            addName = CStr(dr("name"))
                        End If
                        addValue = 0
                        If Not dr("value") Is Nothing Then
                            If IsNumeric(dr("value")) Then
                                addValue = dr("value")
                            End If
                        End If
                        ' Only the first row per key is kept; adding a duplicate key to a VB
                        ' Collection would throw.
                        If colAddValue.Contains(typename & "_" & cItem & "_" & addName) Then
                            Continue For
                        End If
                        Dim key As String = typename & "_" & cItem & "_" & addName
                        colAddValue.Add(addValue, key)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the room-mode tree from the ids given to the form, ignoring ids whose element is not
    ''' a Room. Node text is the room number of each group's first room plus the group size, for
    ''' example "101(2)".
    ''' </summary>
    Private Sub AddSelectedRoomNode(doc As Document, listElemIds As List(Of ElementId), ByRef tvRoomNode As TreeNode)
        Dim listRoom As New List(Of Room)
        If Not listElemIds Is Nothing AndAlso listElemIds.Count > 0 Then
            For Each ei As ElementId In listElemIds
                Dim tmpE As Element = doc.GetElement(ei)
                If TypeOf tmpE Is Room Then
                    listRoom.Add(tmpE)
                End If
            Next
        End If
        Dim rName As Collection = rc.ExtractRoomName(listRoom)
        tvRoomNode.Nodes.Clear()
        If Not rName Is Nothing AndAlso rName.Count > 0 Then
            For Each de As Collection In rName
                Dim rL As Room = de(1)
                Dim nodeRoom As New TreeNode
                nodeRoom.Text = rL.Parameter(Autodesk.Revit.DB.BuiltInParameter.ROOM_NUMBER).AsString & "(" & de.Count.ToString & ")"
                nodeRoom.Tag = rL.Id.IntegerValue
                tvRoomNode.Nodes.Add(nodeRoom)
            Next
        End If
        colData = rName
        tvRoomNode.ExpandAll()
    End Sub

    ''' <summary>
    ''' Floor-mode counterpart: keeps only Floor elements whose "构件类型" reads "楼地面", groups them with
    ''' ExtractLDMName, and labels each node with type name and group size.
    ''' </summary>
    Private Sub AddSelectedLDMNode(doc As Document, listElemIds As List(Of ElementId), ByRef tvRoomNode As TreeNode)
        Dim listSelLDM As New List(Of Element)
        Dim ldmType As String
        If Not listElemIds Is Nothing AndAlso listElemIds.Count > 0 Then
            ldmType = ""
            For Each ei As ElementId In listElemIds
                Dim tmpE As Element = doc.GetElement(ei)
                If tmpE Is Nothing OrElse Not TypeOf tmpE Is Floor Then Continue For
                ldmType = RevitLibIxreVik.RevitDBOClass.GetProperValue(tmpE, doc, "构件类型")
                If ldmType Is Nothing OrElse Not ldmType = "楼地面" Then Continue For
                listSelLDM.Add(tmpE)
            Next
        End If
        Dim rName As Collection = ldmClass.ExtractLDMName(listSelLDM)
        tvRoomNode.Nodes.Clear()
        If Not rName Is Nothing AndAlso rName.Count > 0 Then
            For Each de As Collection In rName
                Dim rL As Element = de(1)
                Dim nodeRoom As New TreeNode
                nodeRoom.Text = rL.Parameter(Autodesk.Revit.DB.BuiltInParameter.ELEM_TYPE_PARAM).AsValueString & "(" & de.Count.ToString & ")"
                nodeRoom.Tag = rL.Id.IntegerValue
                tvRoomNode.Nodes.Add(nodeRoom)
            Next
        End If
        colData = rName
        tvRoomNode.ExpandAll()
    End Sub

    ''' <summary>
    ''' 房间树状列表选择
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tvRoomName_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvRoomName.NodeMouseClick
        m_clickNode = True


        ' Clears the highlight on every root and child node except those whose text equals the
        ' clicked node's, so nodes sharing that text keep their colour. MouseLeave paints the
        ' selected node gray, so together these keep a visible highlight.
        Dim tnode As TreeNode = e.Node
        For Each node As TreeNode In tvRoomName.Nodes
            If node.Text <> tnode.Text Then node.BackColor = System.Drawing.Color.White
            If node.Nodes.Count > 0 Then
                For Each n As TreeNode In node.Nodes
                    If n.Text <> tnode.Text Then n.BackColor = System.Drawing.Color.White

                Next
            End If

        Next

        ' A leaf is one group and binds a single element into m_elem. A node with children binds
        ' every element in colData into m_listElem. The choice is stored for later "Set" requests.
        If tnode.Nodes.Count = 0 Then
            m_isSingleChange = True
        Else
            m_isSingleChange = False
        End If
        If m_isSingleChange Then
            BindLDMData(doc, m_app, tnode, m_elem)
        Else
            BindLDMDataList(doc, m_app, tnode, m_listElem)
        End If
        m_clickNode = False
    End Sub

    ''' <summary>
    ''' Accepts a parent node or a leaf, climbing from the leaf to its parent. It returns without
    ''' touching the combos if that node has no children or colData is empty. The list always covers
    ''' all groups in colData, not only the clicked group, and is written back through listLDM into
    ''' the caller's variable.
    ''' </summary>
    Public Sub BindLDMDataList(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, nodeRoom As TreeNode, ByRef listLDM As List(Of Element))
        Dim node As TreeNode = Nothing
        If nodeRoom.Nodes.Count > 0 Then
            node = nodeRoom
        Else
            node = nodeRoom.Parent
        End If
        If node Is Nothing OrElse node.Nodes.Count = 0 Then
            Return
        End If
        If colData Is Nothing OrElse colData.Count = 0 Then
            Return
        End If
        listLDM = GetRoomLDMList(doc, app, colData)
        If listLDM Is Nothing Then
            cbDc.Text = ""
            cbHtt.Text = ""
        Else
            BindLDMAddDataList(doc, listLDM)
        End If
    End Sub
    ''' <summary>
    ''' In room mode, each room's "装饰ID集合" text is split on ";" into integer ids. Only existing
    ''' elements whose "构件类型" is "楼地面" are kept, so "12;34;" yields ids 12 and 34, with the empty
    ''' last piece skipped. A piece that is not an integer makes CInt throw. In floor mode the
    ''' groups are flattened unchanged. The result is never Nothing but may be empty.
    ''' </summary>
    Private Function GetRoomLDMList(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, colData As Collection) As List(Of Element)
        Dim listLDM As New List(Of Element)
        If m_selectedType = "房间" Then
            For Each de As Collection In colData
                For Each r As Room In de
                    Dim ldmStr As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(r, "装饰ID集合", doc)
                    If ldmStr Is Nothing OrElse ldmStr = "" Then
                        Continue For
                    End If
                    Dim tStr() As String = ldmStr.Split(";")
                    For Each s As String In tStr
                        If s = "" Then Continue For
                        Dim tId As New ElementId(CInt(s))
                        Dim tmpE As Element = doc.GetElement(tId)
                        If tmpE Is Nothing Then Continue For
                        Dim tType As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(tmpE, "构件类型", doc)
                        If tType = "楼地面" Then
                            listLDM.Add(tmpE)
                        End If
                    Next
                Next
            Next
        Else
            For Each de As Collection In colData
                For Each e As Element In de
                    listLDM.Add(e)
                Next
            Next
        End If


        Return listLDM
    End Function

    ''' <summary>
    ''' Each combo takes the first non-empty value among the elements, searched separately. If
    ''' element A has only "垫层" "100" and element B has only "回填土" "50", the combos show "100" and
    ''' "50". An empty list resets both combos to their first items.
    ''' </summary>
    Private Sub BindLDMAddDataList(doc As Document, listLDM As List(Of Element))
        m_clickNode = True
        Dim dValue As String = ""
        Dim hValue As String = ""
        If listLDM Is Nothing OrElse listLDM.Count = 0 Then
            cbDc.Text = cbDc.Items(0).ToString()
            cbHtt.Text = cbHtt.Items(0).ToString

        Else
            For Each ele As Element In listLDM
                If dValue = "" Then
                    dValue = RevitLibIxreVik.RevitDBOClass.GetProperValue(ele, doc, "垫层")
                End If
                If hValue = "" Then
                    hValue = RevitLibIxreVik.RevitDBOClass.GetProperValue(ele, doc, "回填土")
                End If
            Next

            Dim typeName As String = "楼地面"
            Dim cItem As String = ""
            Dim aName As String = ""

            ' With no element value, the combo shows "随附加尺寸(x)". Here x is the default under key
            ' "楼地面_垫层体积_垫层厚度", or "0" if that key is absent, so a default of 150 gives
            ' "随附加尺寸(150)".
            If dValue = "" Then
                cItem = "垫层体积"
                aName = "垫层厚度"
                If colAddValue.Contains(typeName & "_" & cItem & "_" & aName) Then
                    dValue = CStr(colAddValue.Item(typeName & "_" & cItem & "_" & aName))
                Else
                    dValue = "0"
                End If
                cbDc.Text = "随附加尺寸" & "(" & dValue & ")"
            Else
                cbDc.Text = dValue
            End If
            If hValue = "" Then
                cItem = "室内回填土"
                aName = "回填土厚度"
                If colAddValue.Contains(typeName & "_" & cItem & "_" & aName) Then
                    hValue = CStr(colAddValue.Item(typeName & "_" & cItem & "_" & aName))
                Else
                    hValue = "0"
                End If
                cbHtt.Text = "随附加尺寸" & "(" & hValue & ")"
            Else
                cbHtt.Text = hValue
            End If
            ' Cleared only on the non-empty branch; Init and the click handler clear the flag
            ' themselves afterwards.
            m_clickNode = False
        End If
    End Sub

    ''' <summary>
    ''' Acts only on leaf nodes. In floor mode the node's Tag gives the group's first element
    ''' directly. In room mode the Tag gives the room, and GetRoomLDM picks its first linked "楼地面"
    ''' element. When no element is found, both combos are cleared.
    ''' </summary>
    Public Sub BindLDMData(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, nodeRoom As TreeNode, ByRef ldmElem As Element)

        If nodeRoom.Nodes.Count > 0 Then
            Return
        End If
        If m_selectedType = "楼地面" Then
            ldmElem = doc.GetElement(New ElementId(CInt(nodeRoom.Tag)))
        Else
            Dim r As Room = doc.GetElement(New ElementId(CInt(nodeRoom.Tag)))

            ldmElem = GetRoomLDM(doc, app, r)
        End If
        If ldmElem Is Nothing Then
            cbDc.Text = ""
            cbHtt.Text = ""
        Else
            BindLDMAddData(doc, ldmElem)
        End If
    End Sub

    ''' <summary>
    ''' Same parsing as GetRoomLDMList, but returns the first match in id order. It returns Nothing
    ''' when the property is empty or no listed id resolves to a "楼地面" element.
    ''' </summary>
    Private Function GetRoomLDM(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, r As Room) As Element
        Dim ldmStr As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(r, "装饰ID集合", doc)
        If ldmStr Is Nothing OrElse ldmStr = "" Then
            Return Nothing
        End If
        Dim tStr() As String = ldmStr.Split(";")
        For Each s As String In tStr
            If s = "" Then Continue For
            Dim tId As New ElementId(CInt(s))
            Dim tmpE As Element = doc.GetElement(tId)
            If tmpE Is Nothing Then Continue For
            Dim tType As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(tmpE, "构件类型", doc)
            If tType = "楼地面" Then
                Return tmpE
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Single-element version of BindLDMAddDataList. The element's own "垫层" and "回填土" values are
    ''' shown as they are, and each empty one becomes the "随附加尺寸(x)" text with the database default,
    ''' or 0 when the key is missing.
    ''' </summary>
    Private Sub BindLDMAddData(doc As Document, ldm As Element)
        Dim dValue As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(ldm, doc, "垫层")
        Dim hValue As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(ldm, doc, "回填土")
        Dim typeName As String = "楼地面"
        Dim cItem As String = ""
        Dim aName As String = ""
        If dValue = "" Then
            cItem = "垫层体积"
            aName = "垫层厚度"
            If colAddValue.Contains(typeName & "_" & cItem & "_" & aName) Then
                dValue = CStr(colAddValue.Item(typeName & "_" & cItem & "_" & aName))
            Else
                dValue = "0"
            End If
            cbDc.Text = "随附加尺寸" & "(" & dValue & ")"
        Else
            cbDc.Text = dValue
        End If
        If hValue = "" Then
            cItem = "室内回填土"
            aName = "回填土厚度"
            If colAddValue.Contains(typeName & "_" & cItem & "_" & aName) Then
                hValue = CStr(colAddValue.Item(typeName & "_" & cItem & "_" & aName))
            Else
                hValue = "0"
            End If
            cbHtt.Text = "随附加尺寸" & "(" & hValue & ")"
        Else
            cbHtt.Text = hValue
        End If
    End Sub
    ''' <summary>
    ''' 点击取消按钮回调函数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        ' Closing runs FormClosing, which raises the view-range handler with type 2, and then
        ' FormClosed, which releases the shared instance.
        Me.Close()
    End Sub

    ''' <summary>
    ''' 提取
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPick_Click(sender As Object, e As System.EventArgs) Handles btnPick.Click
        ' Raise only queues the request and returns at once; the handler runs later, when Revit
        ' accepts API calls.
        m_handler.m_FunName = "Pick"
        m_event.Raise()
    End Sub

    ''' <summary>
    ''' Rebuilds the room tree from the rooms returned by rc.PickRooms and replaces colData. Unlike
    ''' AddSelectedRoomNode, it neither expands the root nor rebinds the combos.
    ''' </summary>
    Public Sub AddRoomNode(ByRef tvRoomNode As TreeNode)
        Dim listRoom As List(Of Room) = rc.PickRooms(doc, m_uiApp)
        Dim rName As Collection = rc.ExtractRoomName(listRoom)
        tvRoomNode.Nodes.Clear()
        If Not rName Is Nothing AndAlso rName.Count > 0 Then
            For Each de As Collection In rName
                Dim rL As Room = de(1)
                Dim nodeRoom As New TreeNode
                nodeRoom.Tag = rL.Id.IntegerValue
                nodeRoom.Text = rL.Parameter(Autodesk.Revit.DB.BuiltInParameter.ROOM_NUMBER).AsString & "(" & de.Count.ToString & ")"
                tvRoomNode.Nodes.Add(nodeRoom)
            Next
        End If
        colData = rName
    End Sub

    ''' <summary>
    ''' Floor-mode counterpart of AddRoomNode, using ldmClass.PickLDMs and labelling nodes by type
    ''' name and group size.
    ''' </summary>
    Public Sub AddLDMNode(ByRef tvRoomNode As TreeNode)
        Dim listLDM As List(Of Element) = ldmClass.PickLDMs(doc, m_uiApp)
        Dim rName As Collection = ldmClass.ExtractLDMName(listLDM)
        tvRoomNode.Nodes.Clear()
        If Not rName Is Nothing AndAlso rName.Count > 0 Then
            For Each de As Collection In rName
                Dim rL As Element = de(1)
                Dim nodeRoom As New TreeNode
                nodeRoom.Tag = rL.Id.IntegerValue
                nodeRoom.Text = rL.Parameter(Autodesk.Revit.DB.BuiltInParameter.ELEM_TYPE_PARAM).AsValueString & "(" & de.Count.ToString & ")"
                tvRoomNode.Nodes.Add(nodeRoom)
            Next
        End If
        colData = rName
    End Sub

    ''' <summary>
    ''' Collects the vertical extent of the given elements for the plan view range, in Revit
    ''' internal feet. Top and cut take the highest Max.Z, bottom and depth the lowest Min.Z.
    ''' Elements without a bounding box, in their owner view or else in the model, are skipped. If none
    ''' qualify, the outputs keep their incoming values apart from the adjustments at the end.
    ''' </summary>
    Private Sub GetViewRangeOffset(doc As Document, type As String, listRoom As List(Of Element), ByRef topOffset As Double, ByRef cutOffset As Double, ByRef bottomOffset As Double, ByRef depthOffset As Double)
        If listRoom Is Nothing OrElse listRoom.Count = 0 Then
            Return
        End If
        Dim bb1 As Autodesk.Revit.DB.BoundingBoxXYZ = Nothing
        Dim maxZ As Double = 0
        Dim minZ As Double = 0
        Dim tag As Boolean = True
        For Each r As Element In listRoom

            ' An OwnerViewId of -1 marks an element that is not view-specific, so its model
            ' bounding box is used. A view-specific element is measured in its owner view.
            If r.OwnerViewId Is Nothing OrElse r.OwnerViewId.IntegerValue = -1 Then
                bb1 = r.BoundingBox(Nothing)
            Else
                bb1 = r.BoundingBox(doc.GetElement(r.OwnerViewId))
            End If
            If bb1 Is Nothing Then
                Continue For
            End If
            maxZ = bb1.Max.Z
            minZ = bb1.Min.Z
            If tag Then
                topOffset = maxZ
                cutOffset = maxZ
                bottomOffset = minZ
                depthOffset = minZ
                tag = False
            Else
                If (topOffset < maxZ) Then
                    topOffset = maxZ
                End If

                If (bottomOffset > minZ) Then
                    bottomOffset = minZ
                End If
                If depthOffset > minZ Then
                    depthOffset = minZ
                End If
                If cutOffset < maxZ Then
                    cutOffset = maxZ
                End If
            End If


        Next
        ' When the highest top is below zero, the range is widened by 100 mm each way. Here 100 /
        ' 304.8 converts millimetres to feet, about 0.328 ft.
        If topOffset < 0 Then

            topOffset += 100 / 304.8
            cutOffset += 100 / 304.8
            bottomOffset += -100 / 304.8
            depthOffset += -100 / 304.8

        End If
        ' Lowers the cut by 0.01 mm (1 / 304.8 / 100 ft), so it ends just below the top offset. A
        ' top of 3.0 ft gives a cut of about 2.99997 ft.
        cutOffset += -1 / 304.8 / 100


    End Sub

    ''' <summary>
    ''' Collects every non-type element the view shows, except rooms, room tags, walls and elements
    ''' the view cannot hide. The hide handler receives these ids.
    ''' </summary>
    Private Function GetHideElements(doc As Document, v As Autodesk.Revit.DB.View) As List(Of ElementId)
        Dim elemF As New FilteredElementCollector(doc, v.Id)
        Dim listE As List(Of Element) = elemF.WhereElementIsNotElementType.ToElements
        Dim listElemID As New List(Of ElementId)
        For Each e As Element In listE
            If TypeOf e Is Room OrElse TypeOf e Is RoomTag OrElse TypeOf e Is Wall Then
                Continue For
            End If
            If Not e.CanBeHidden(v) Then
                Continue For
            End If
            listElemID.Add(e.Id)
        Next
        Return listElemID
    End Function

    ''' <summary>
    ''' Returns the ids from listElem that are currently hidden in v; a Nothing list gives an empty
    ''' result.
    ''' </summary>
    Private Function GetUnhideElemenets(doc As Document, v As Autodesk.Revit.DB.View, listElem As List(Of Element)) As List(Of ElementId)
        Dim listElemId As New List(Of ElementId)
        If listElem Is Nothing Then
            Return listElemId
        End If
        
        For Each e As Element In listElem
            If e.IsHidden(v) = True Then
                listElemId.Add(e.Id)
            End If
        Next
        Return listElemId
    End Function



    ''' <summary>
    ''' 点击应用按钮回调函数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnApply_Click(sender As Object, e As System.EventArgs) Handles btnApply.Click
        ' Copies the current element, list and combo texts into the handler and raises "Set". The
        ' single-or-list choice follows the selected node if there is one; otherwise it keeps the
        ' value left by the last click.
        m_handler.m_elem = m_elem


        m_handler.m_txtDc = m_txtDc
        m_handler.m_txtHtt = m_txtHtt
        m_handler.m_listElem = m_listElem
        If tvRoomName.SelectedNode IsNot Nothing Then
            If tvRoomName.SelectedNode.Nodes.Count = 0 Then
                m_isSingleChange = True
            Else
                m_isSingleChange = False
            End If
        End If
        m_handler.m_isSingleChange = m_isSingleChange
        m_handler.m_FunName = "Set"


        m_event.Raise()

        ' The message appears as soon as Raise returns, before the handler has run. It needs both
        ' combos filled, and either a leaf not titled "已选类型" or the "已选类型" node with children; any
        ' other selection shows nothing.
        If (Not cbDc.Text Is Nothing AndAlso cbDc.Text <> "") AndAlso (Not cbHtt.Text Is Nothing AndAlso cbHtt.Text <> "") Then
            If tvRoomName.SelectedNode IsNot Nothing Then

                If tvRoomName.SelectedNode.Text <> "已选类型" AndAlso tvRoomName.SelectedNode.Nodes.Count = 0 Then
                    MsgBox("设置成功，可用属性查看或单构件计算选择楼地面查看设置结果", MsgBoxStyle.OkOnly, "提示")

                ElseIf tvRoomName.SelectedNode.Text = "已选类型" AndAlso tvRoomName.SelectedNode.Nodes.Count <> 0 Then
                    MsgBox("设置成功，可用属性查看或单构件计算选择楼地面查看设置结果", MsgBoxStyle.OkOnly, "提示")
                End If
            End If

        End If
   


    End Sub

    ''' <summary>
    ''' 点击确认按钮回调函数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click

        ' OK sends nothing itself; values go out only through earlier "Set" requests from Apply or
        ' the combo handlers.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps m_txtDc in step with every text change, including those made by code, so the handler
    ''' copies always match the displayed text.
    ''' </summary>
    Private Sub cbDc_TextChanged(sender As Object, e As System.EventArgs) Handles cbDc.TextChanged
        m_txtDc = cbDc.Text
    End Sub

    Private Sub cbHtt_TextChanged(sender As Object, e As System.EventArgs) Handles cbHtt.TextChanged
        m_txtHtt = cbHtt.Text
    End Sub

    ''' <summary>
    ''' Each radio handler unchecks the other button and sets the mode string. Unchecking fires the
    ''' other handler, which does nothing because its button is no longer checked.
    ''' </summary>
    Private Sub rbtnLDM_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbtnLDM.CheckedChanged
        If rbtnLDM.Checked Then
            rbtnRoom.Checked = False
            m_selectedType = "楼地面"
        End If
    End Sub

    Private Sub rbtnRoom_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbtnRoom.CheckedChanged
        If rbtnRoom.Checked Then
            rbtnLDM.Checked = False
            m_selectedType = "房间"
        End If
    End Sub

    Private Sub tvRoomName_BeforeSelect(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvRoomName.BeforeSelect

    End Sub

    Private Sub LDMSettingFrm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        s_from = Nothing
    End Sub

    ''' <summary>
    ''' In room mode, a non-plan active view first needs SelectFloorForm to close with OK. It then
    ''' sends every hideable element of the view, the level's rooms that are currently hidden, and
    ''' those rooms' vertical range, with type 1. In floor mode it acts only in a plan view. There
    ''' it sends the hidden elements from GetElementByClassName for "楼地面" on the view's level and
    ''' their range, with type 0, and leaves listHideElemId as last set.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        If m_selectedType = "房间" Then
            Dim listRoom As List(Of Element)
            If Not TypeOf doc.ActiveView Is ViewPlan Then
                Dim tmpSFF As New SelectFloorForm
                tmpSFF.init(m_uiApp)
                tmpSFF.ShowDialog()
                If (Not tmpSFF.DialogResult = Windows.Forms.DialogResult.OK) Then
                    Return
                End If
            End If
            m_hideRangeHandler.listHideElemId = GetHideElements(doc, doc.ActiveView)
            m_hideRangeHandler.lvId = doc.ActiveView.LevelId
            Dim floorId As ElementId = doc.ActiveView.GenLevel.Id
            listRoom = rc.GetLevelRooms(doc, floorId)
            m_hideRangeHandler.listUnhideElemId = GetUnhideElemenets(doc, doc.ActiveView, listRoom)
            ' The four offsets are passed ByRef into the handler's fields. With no measurable
            ' elements they keep the handler's earlier values, apart from the final adjustments.
            GetViewRangeOffset(doc, m_selectedType, listRoom, m_hideRangeHandler.topOffset, m_hideRangeHandler.cutOffset, m_hideRangeHandler.bottomOffset, m_hideRangeHandler.depthOffset)
            m_hideRangeHandler.type = 1
            m_hideRangeEvent.Raise()
        ElseIf m_selectedType = "楼地面" Then
            If TypeOf doc.ActiveView Is ViewPlan Then
                Dim ldms As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "楼地面", doc.ActiveView.GenLevel)
                m_hideRangeHandler.listUnhideElemId = GetUnhideElemenets(doc, doc.ActiveView, ldms)
                GetViewRangeOffset(doc, m_selectedType, ldms, m_hideRangeHandler.topOffset, m_hideRangeHandler.cutOffset, m_hideRangeHandler.bottomOffset, m_hideRangeHandler.depthOffset)
                m_hideRangeHandler.type = 0
                m_hideRangeEvent.Raise()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Raises the handler with type 2 on every close, since isInit starts True and nothing here
    ''' changes it.
    ''' </summary>
    Private Sub LDMSettingFrm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If isInit Then
            m_hideRangeHandler.type = 2
            m_hideRangeEvent.Raise()
        End If

    End Sub

    Private Sub tvRoomName_MouseLeave(sender As Object, e As System.EventArgs) Handles tvRoomName.MouseLeave
        If tvRoomName.SelectedNode Is Nothing Then Exit Sub
        tvRoomName.SelectedNode.BackColor = System.Drawing.Color.Gray
    End Sub

    ''' <summary>
    ''' Filters keystrokes for both combos: anything other than backspace, a digit or "." is
    ''' swallowed, and in an empty box a leading "0" or "." is swallowed too. The test reads the
    ''' text before the key lands, so "0" is refused in an empty box but accepted after "1", giving
    ''' "10".
    ''' </summary>
    Private Sub InputControlDouble(sender As Object, ByRef e As KeyPressEventArgs)
        Dim sTxt As String = String.Empty
        If Not sender Is Nothing Then
            sTxt = CType(sender, ComboBox).Text
        End If
        If e.KeyChar <> vbBack AndAlso Not IsNumeric(e.KeyChar) AndAlso e.KeyChar <> "." Then
            e.Handled = True
        Else
            If sTxt.Length = 0 Then
                If e.KeyChar = "0" OrElse e.KeyChar = "." Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub
    Private Sub cbDc_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cbDc.KeyPress
        InputControlDouble(sender, e)
    End Sub
    Private Sub cbHtt_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cbHtt.KeyPress
        InputControlDouble(sender, e)
    End Sub

    ''' <summary>
    ''' Ignored while code fills the combos. Otherwise, a list choice that changed either text since
    ''' the last Enter raises "Set" at once, with the single-or-list mode taken from the selected
    ''' node.
    ''' </summary>
    Private Sub cbDc_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbDc.SelectedIndexChanged
        If m_clickNode Then Exit Sub
        If m_initDcValue <> m_txtDc OrElse m_initHTTValue <> m_txtHtt Then
            m_handler.m_elem = m_elem
            m_handler.m_txtDc = m_txtDc
            m_handler.m_txtHtt = m_txtHtt
            m_handler.m_listElem = m_listElem

            m_handler.m_FunName = "Set"
            If tvRoomName.SelectedNode IsNot Nothing Then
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
    ''' Mirrors cbDc_SelectedIndexChanged; either combo compares both texts with the Enter snapshot.
    ''' </summary>
    Private Sub cbHtt_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbHtt.SelectedIndexChanged
        If m_clickNode Then Exit Sub
        If m_initDcValue <> m_txtDc OrElse m_initHTTValue <> m_txtHtt Then
            m_handler.m_elem = m_elem
            m_handler.m_txtDc = m_txtDc
            m_handler.m_txtHtt = m_txtHtt
            m_handler.m_listElem = m_listElem
            m_handler.m_FunName = "Set"
            If tvRoomName.SelectedNode IsNot Nothing Then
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
    ''' Keeps only Line and Arc curves, in their original order, and drops any other curve type. A
    ''' Nothing or empty array gives an empty Collection.
    ''' </summary>
    Private Function TransformCurveArrayToLineArcCollection(ByVal curveArr As CurveArray) As Collection
        Dim retCol As New Collection
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return retCol
        Dim tmpLine As Line = Nothing
        Dim tmpArc As Arc = Nothing
        For Each curve As Curve In curveArr
            If TypeOf curve Is Line Then
                tmpLine = curve
                retCol.Add(tmpLine)
            ElseIf TypeOf curve Is Arc Then
                tmpArc = curve
                retCol.Add(tmpArc)
            End If
        Next
        Return retCol
    End Function

    ''' <summary>
    ''' Both texts are captured on entering either combo, so the change test covers the pair.
    ''' </summary>
    Private Sub cbDc_Enter(sender As Object, e As System.EventArgs) Handles cbDc.Enter
        m_initDcValue = cbDc.Text
        m_initHTTValue = cbHtt.Text
    End Sub

    Private Sub cbHtt_Enter(sender As Object, e As System.EventArgs) Handles cbHtt.Enter
        m_initDcValue = cbDc.Text
        m_initHTTValue = cbHtt.Text
    End Sub

    ''' <summary>
    ''' Leaving a combo after editing raises "Set" once if either text differs from the Enter
    ''' snapshot; unchanged texts send nothing.
    ''' </summary>
    Private Sub cbDc_Leave(sender As Object, e As System.EventArgs) Handles cbDc.Leave
        If m_initDcValue <> m_txtDc OrElse m_initHTTValue <> m_txtHtt Then
            m_handler.m_elem = m_elem
            m_handler.m_txtDc = m_txtDc
            m_handler.m_txtHtt = m_txtHtt
            m_handler.m_listElem = m_listElem
            m_handler.m_FunName = "Set"
            If tvRoomName.SelectedNode IsNot Nothing Then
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
    ''' Mirrors cbDc_Leave for the "回填土" combo.
    ''' </summary>
    Private Sub cbHtt_Leave(sender As Object, e As System.EventArgs) Handles cbHtt.Leave
        If m_initDcValue <> m_txtDc OrElse m_initHTTValue <> m_txtHtt Then
            m_handler.m_elem = m_elem
            m_handler.m_txtDc = m_txtDc
            m_handler.m_txtHtt = m_txtHtt
            m_handler.m_listElem = m_listElem
            m_handler.m_FunName = "Set"
            If tvRoomName.SelectedNode IsNot Nothing Then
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
