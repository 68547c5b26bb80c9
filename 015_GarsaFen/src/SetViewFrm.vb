' Lets the user pick a component type from a two-level tree and passes that choice, its related
' types and a grouping of elements by type to a Revit external event handler. init must run before
' the form loads: it reads the setview_info table into Col, which Load uses to add child nodes
' under the top-level nodes already in the tree, and it sets the document that Load and the click
' handler query. A click on a child node rebuilds the grouping in AllElemCol when the active view
' has changed, copies the result into the handler and raises the event. Closing the form raises
' the event once more with the close flag set.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports SqlDbOperating.SqlPublicModule

Public Class SetViewFrm
    ''' <summary>
    ''' Maps each "Type" value from setview_info to the list of its "TypeName" values; filled by
    ''' init and read by Load to create child nodes.
    ''' </summary>
    Private Col As New Collection
    Private m_Handler As SetTheView
    Private m_ExEvent As ExternalEvent
    Private doc As Document
    Private m_app As UIApplication
    ''' <summary>
    ''' Id of the view that AllElemCol was last built for; a click in the same view reuses the
    ''' cached grouping instead of collecting again.
    ''' </summary>
    Private oldView As Integer = 0
    ''' <summary>
    ''' Keyed by child node text plus "未分类", each value a List(Of Element); stays empty until the
    ''' first click, which FormClosing relies on.
    ''' </summary>
    Private AllElemCol As Collection = New Collection()
    Private AllNodeStr As New List(Of String)
    Private btnStr As String = "展开"
    ''' <summary>
    ''' Node types whose level is checked through the floor below their elevation level rather than
    ''' through the elevation level itself.
    ''' </summary>
    Private LastLevelStr() As String = New String(8) {"现浇板", "板加腋", "框架梁", "次梁", "独立梁", "楼梯梁", "梁加腋", "连梁", "暗梁"}
    Private listProjectLevel As New List(Of Level)
    Private allLevel As New List(Of Element)
    Private oldNode As TreeNode = Nothing
    ''' <summary>
    ''' Category ids whose elements are dropped entirely, placed in no group, not even "未分类".
    ''' </summary>
    Private mqElems() As Integer = New Integer(11) {-2000171, -2000170, -2000321, -2000127, -2000946, -2000128, -2000947, -2000950, -2000951, -2000132, -2000948, -2000949}

    Private Sub SetViewFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        m_Handler = New SetTheView()
        m_ExEvent = ExternalEvent.Create(m_Handler)


        ' Only top-level nodes whose text matches a "Type" key get children, so nodes with no
        ' database rows stay empty.
        For Each node As TreeNode In TreeView1.Nodes
            If Col.Contains(node.Text) Then
                Dim AllNode As List(Of String) = Col.Item(node.Text)
                For Each aNode In AllNode
                    node.Nodes.Add(aNode)
                Next
            End If
        Next

        Dim path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Resources\SetViewImage\"
        Dim imgList As New ImageList()   '节点的图像列表

        ' Images 1.png to 101.png are loaded in order, so list index i-1 holds file i.png.
        For i = 1 To 101
            imgList.Images.Add(System.Drawing.Image.FromFile(path + i.ToString + ".png"))
        Next
        TreeView1.ImageList = imgList

        ' A parent takes the index of its first child, and the index moves on after each child;
        ' for a parent with two children followed by a second parent, they get 0, 0, 1, then 2.
        Dim imageIndex As Integer = 1 '节点图片序号，从0开始
        For Each node As TreeNode In TreeView1.Nodes '遍历所有结点
            node.ImageIndex = imageIndex - 1 '节点显示的图片
            node.SelectedImageIndex = imageIndex - 1 '节点被选中时显示的图片
            For Each childNode As TreeNode In node.Nodes
                childNode.ImageIndex = imageIndex - 1
                childNode.SelectedImageIndex = imageIndex - 1
                imageIndex += 1
            Next
        Next

        Dim str As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Resources\SetViewImage\展开.png"
        Dim pic As System.Drawing.Image = System.Drawing.Image.FromFile(str)
        Button1.BackgroundImage = pic

        ' Both level lists are cached once per form and reused by every classification in the
        ' click handler.
        listProjectLevel = GetProjectFloorLevel(doc)
        allLevel = (New FilteredElementCollector(doc)).OfClass(GetType(Level)).OfCategory(BuiltInCategory.OST_Levels).ToElements().ToList

    End Sub

    ''' <summary>
    ''' Child node texts must be unique across the whole tree, because Collection.Add raises an
    ''' error on a repeated key.
    ''' </summary>
    Private Sub SetCol()
        For Each node As TreeNode In TreeView1.Nodes '遍历所有结点
            For Each childNode As TreeNode In node.Nodes '遍历所有子节点
                AllElemCol.Add(New List(Of Element), childNode.Text)
                m_Handler.m_AllNodeStr.Add(childNode.Text)
            Next
        Next
        AllElemCol.Add(New List(Of Element), "未分类")
        m_Handler.m_AllNodeStr.Add("未分类")
    End Sub

    ''' <summary>
    ''' Must be called before the form is shown, since Load reads Col and doc.
    ''' </summary>
    Public Sub init(m_app As UIApplication)

        Me.m_app = m_app
        doc = m_app.ActiveUIDocument.Document
        Col.Clear()

        ' Rows with the same Type are grouped in order of appearance, so the child node order
        ' follows the query result.
        Dim sqlstr As String = "select * from setview_info"
        Dim ds As New DataSet
        g_db.QueryInterfacePara(sqlstr, ds, Nothing)

        For Each row As DataRow In ds.Tables(0).Rows
            If Col.Contains(row("Type").ToString) Then
                Dim AllNode As List(Of String) = Col.Item(row("Type").ToString)
                AllNode.Add(row("TypeName").ToString)
            Else
                Dim AllNode As New List(Of String)
                AllNode.Add(row("TypeName").ToString)
                Col.Add(AllNode, row("Type").ToString)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the comma-separated ShowName of the first row matching the name, with the name
    ''' itself appended; for ShowName "A,B" and name "C" the result is A, B, C, and with no matching
    ''' row only C.
    ''' </summary>
    Public Function GetShowElem(str As String) As List(Of String)
        Dim List1 As New List(Of String)
        ' Single quotes are doubled so a name containing one still forms a valid SQL string
        ' literal.
        Dim sqlstr As String = "select * from setview_info where TypeName ='" + Replace(str, "'", "''") + "'"
        Dim ds As New DataSet
        g_db.QueryInterfacePara(sqlstr, ds, Nothing)

        If ds.Tables(0).Rows.Count > 0 Then
            Dim row As DataRow = ds.Tables(0).Rows(0)
            Dim strs As String = row("ShowName").ToString
            List1 = Split(strs, ",").ToList
        End If

        List1.Add(str)
        Return List1
    End Function

    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        ' Top-level category nodes do nothing; only child nodes (Level 1) act.
        If e.Node.Level <> 1 Then
            Exit Sub
        End If

        If oldNode IsNot Nothing Then
            oldNode.ForeColor = System.Drawing.Color.Black
            oldNode.BackColor = System.Drawing.Color.White
        End If
        e.Node.ForeColor = System.Drawing.Color.White
        e.Node.BackColor = System.Drawing.Color.FromArgb(51, 153, 255)
        oldNode = e.Node

        Dim Pinned As New List(Of String)
        Dim tempNode As TreeNode = e.Node.Parent

        ' True when the parent is "柱", "墙" or "梁": every sibling is then pinned, otherwise only
        ' the clicked node.
        If Not (tempNode.Text <> "柱" AndAlso tempNode.Text <> "墙") OrElse tempNode.Text = "梁" Then
            For Each node As TreeNode In tempNode.Nodes
                Pinned.Add(node.Text)
            Next
        Else
            Pinned.Add(e.Node.Text)
        End If
        m_Handler.m_Pinned = Pinned
        m_Handler.m_ShowElem = GetShowElem(e.Node.Text)
        m_Handler.m_SelNode = e.Node.Text

        ' Rebuilding is skipped when the view is unchanged, so elements added or changed since the
        ' last build are not picked up until the view changes.
        If doc.ActiveView.Id.IntegerValue <> oldView Then
            AllElemCol = New Collection
            m_Handler.m_AllNodeStr.Clear()
            SetCol()
            oldView = doc.ActiveView.Id.IntegerValue
            Dim tempLevel As Level = doc.ActiveView.GenLevel
            Dim LastLevel As Level = Nothing
            If tempLevel IsNot Nothing Then LastLevel = GetFloorLevel(doc, tempLevel, listProjectLevel)
            ' Without a generating level the Z band stays open, so the box spans the whole model
            ' height.
            Dim minZ As Double = Integer.MinValue
            Dim maxZ As Double = Integer.MaxValue
            If tempLevel IsNot Nothing Then
                Dim lastFloor As Element = Nothing
                Dim nextFloor As Element = Nothing
                lastFloor = GetLastFloorLevel(doc, tempLevel)
                nextFloor = GetNextFloorLevel(doc, tempLevel)
                ' Elevations are converted from feet to millimetres, rounded by CInt, widened by
                ' 3000 mm and converted back; an elevation of 3.0 ft gives 914.4 mm, then 914,
                ' then -2086 mm, so minZ is about -6.844 ft.
                minZ = (CInt(GetElemParameter(lastFloor, "立面").AsDouble * 304.8) - 3000) / 304.8
                maxZ = (CInt(GetElemParameter(nextFloor, "立面").AsDouble * 304.8) + 3000) / 304.8
            End If
            Dim minpt As New XYZ(Integer.MinValue, Integer.MinValue, minZ)
            Dim maxpt As New XYZ(Integer.MaxValue, Integer.MaxValue, maxZ)
            Dim bx As New BoundingBoxXYZ
            bx.Min = minpt
            bx.Max = maxpt
            Dim allelem As List(Of Element) = GetElementByBox(doc, bx).ToList
            For Each elemt As Element In allelem
                ' Elements without a category cannot be classified and go straight to "未分类".
                If elemt.Category Is Nothing Then
                    AllElemCol("未分类").Add(elemt)
                    Continue For
                End If

                If mqElems.Contains(elemt.Category.Id.IntegerValue) Then
                    Continue For
                End If

                Dim Nodestr As String = GetPropertyValue(elemt, "构件类型", doc)
                If Nodestr = "" Then
                    ' An element with no "构件类型" value is left out silently if its category is in
                    ' this list, otherwise it goes to "未分类".
                    Select Case elemt.Category.Id.IntegerValue
                        Case -2000220, -2000162, -2000161, -2000160, -2000260, -2000480, -2000530, -2000066
                        Case Else
                            AllElemCol("未分类").Add(elemt)
                    End Select
                Else
                    ' Level filtering applies only when the view has a floor level; an element
                    ' whose level lookup returns Nothing passes through unfiltered.
                    If LastLevel IsNot Nothing Then
                        If LastLevelStr.Contains(Nodestr) Then
                            Dim elevelt As Element = GetElemenetElevation(doc, elemt, allLevel, listProjectLevel)
                            Dim lastFloor As Level = GetLastFloorLevel(doc, elevelt, listProjectLevel)
                            If lastFloor IsNot Nothing Then
                                If lastFloor.Id.IntegerValue <> LastLevel.Id.IntegerValue Then
                                    AllElemCol("未分类").Add(elemt)
                                    Continue For
                                End If
                            End If
                        Else
                            Dim elevelt As Element = GetElemenetElevation(doc, elemt, allLevel, listProjectLevel)
                            If elevelt IsNot Nothing Then
                                If elevelt.Id.IntegerValue <> LastLevel.Id.IntegerValue Then
                                    AllElemCol("未分类").Add(elemt)
                                    Continue For
                                End If
                            End If
                        End If
                    End If


                    ' Exact node names are matched first; the Select below folds sub-types into a
                    ' parent node, and each target name must exist as a child node, because
                    ' indexing a Collection with a missing key raises an error.
                    If AllElemCol.Contains(Nodestr) Then
                        Dim objElem As List(Of Element) = AllElemCol(Nodestr)
                        objElem.Add(elemt)
                    Else
                        Select Case Nodestr
                            Case "板面筋", "板底筋", "跨板面筋", "板温度筋", "板马凳筋", "板拉筋", "板放射筋"
                                AllElemCol("板受力筋").Add(elemt)
                            Case "筏板面筋", "筏板底筋", "筏板中间层筋", "跨板受力筋", "筏板马凳筋", "筏板拉筋", "筏板放射筋"
                                AllElemCol("筏板主筋").Add(elemt)
                            Case "双挑板负筋", "单挑板负筋"
                                AllElemCol("板负筋").Add(elemt)
                            Case "单挑筏板负筋", "双挑筏板负筋"
                                AllElemCol("筏板负筋").Add(elemt)
                            Case "柱上板带", "跨中板带"
                                AllElemCol("楼层板带").Add(elemt)
                            Case "砌体墙载体"
                                AllElemCol("砌体拉结筋").Add(elemt)
                            Case "屋面起卷"
                                AllElemCol("屋面装饰").Add(elemt)
                            Case "楼地面起卷"
                                AllElemCol("楼地面").Add(elemt)
                            Case "栏杆"
                                AllElemCol("栏杆扶手").Add(elemt)
                            Case Else
                                AllElemCol("未分类").Add(elemt)
                        End Select
                    End If
                End If
            Next


            ' These groups are filled from the whole document rather than the height box, and only
            ' on a rebuild, so repeat clicks in the same view do not add duplicates.
            Dim alllevelt As List(Of Element) = AllElemCol("轴网")
            alllevelt.AddRange((New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_Grids).ToElements())
            Dim allbz As List(Of Element) = AllElemCol("尺寸标注")
            allbz.AddRange((New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_Dimensions).ToElements())
            Dim allplane As List(Of Element) = AllElemCol("参照平面")
            allplane.AddRange((New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_CLines).ToElements())
            Dim allfj As List(Of Element) = AllElemCol("房间")
            allfj.AddRange((New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_RoomTags).ToElements())
            allfj.AddRange((New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_Rooms).ToElements())
            allfj.AddRange((New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_RoomInteriorFill).ToElements())
            allfj.AddRange((New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_RoomReference).ToElements())
            allfj.AddRange((New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_RoomSeparationLines).ToElements())
        End If
        m_Handler.m_AllElem = AllElemCol
        ' The handler runs later, when Revit raises the external event, because a modeless form
        ' cannot change the model directly; its fields must therefore be set before Raise.
        m_ExEvent.Raise()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The previous image is disposed only after the new one is assigned, which frees the file
        ' and graphics resources it held.
        Dim oldImg As System.Drawing.Image = Button1.BackgroundImage
        If btnStr = "展开" Then
            Dim strs As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Resources\SetViewImage\收缩.png"
            Dim pics As System.Drawing.Image = System.Drawing.Image.FromFile(strs)
            Button1.BackgroundImage = pics
            btnStr = "收缩"
            TreeView1.ExpandAll()
        Else
            Dim str As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Resources\SetViewImage\展开.png"
            Dim pic As System.Drawing.Image = System.Drawing.Image.FromFile(str)
            Button1.BackgroundImage = pic
            btnStr = "展开"
            TreeView1.CollapseAll()
        End If
        If oldImg IsNot Nothing Then oldImg.Dispose()
    End Sub

    Private Sub SetViewFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' No click has built a grouping yet, so the handler has never been set up with data and is
        ' not raised.
        If AllElemCol.Count = 0 Then Exit Sub
        ' The close flag is set before Raise so that the queued handler run sees it.
        m_Handler.close = True
        m_ExEvent.Raise()
    End Sub
End Class
