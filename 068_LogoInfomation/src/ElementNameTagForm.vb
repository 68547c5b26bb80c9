' Lets the user add or remove category-specific tags for the elements of a Revit view, shown in a
' tree grouped by category and element type. On load the form fills the size, arrow and distance
' choices. It then builds the tree from the active view and the categories listed in an XML config
' file, and sets each node's check state from the tags already present. Checking or unchecking a
' node collects the element ids under it and passes ExterEventHandler a transaction that creates
' positioned, recolored tags or deletes matching ones. The view, the element dictionary and the
' tree are shared state, rebuilt whenever another view of the same document is activated.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports RevitDevHelper.Log4Net
Imports RevitDevHelper.SqliteDbInterop

Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports RevitLib
Imports System.Xml
Imports ProjectXmlAndImge
Imports System.Reflection
Imports System.IO
Imports BaseControlLib.ControlHelper
Imports Autodesk.Revit.UI
Imports RevitDevHelper
Imports RevitExtension
Public Class ElementNameTagForm
    Private doc As Document
    Private targetView As View
    ''' <summary>
    ''' Config file read by InitTreeData, located in a PropertyConfig folder next to the running
    ''' assembly.
    ''' </summary>
    Private configPath As String = IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) & "\PropertyConfig\ShowHiddenSet.xml"
    Private tagFamilyPath As String
    ''' <summary>
    ''' Maps each tree leaf's Tag, an element type id as a string, to the view's elements of that
    ''' type. The check-state pass and GetListId both find elements through it.
    ''' </summary>
    Private DicClassNameList As Dictionary(Of String, List(Of Element)) = New Dictionary(Of String, List(Of Element))
    Private listTreeNodes As List(Of TreeNodeItem) = New List(Of TreeNodeItem)
    Private listTargetIds As List(Of ElementId) = New List(Of ElementId)
    ''' <summary>
    ''' Only categories named here get a tree node, even if the config file lists more.
    ''' </summary>
    Private needTagTypes As String() = New String() {"结构基础", "墙", "结构柱", "常规模型", "楼板", "天花板", "屋顶", "楼梯", "结构框架", "结构加强板",
                                                     "结构连接", "结构钢筋"}
    ''' <summary>
    ''' The first entry has Id 0 and stays first, so selecting value 0 on load picks it.
    ''' </summary>
    Private listArrow As List(Of TreeNodeItem) = New List(Of TreeNodeItem) From {New TreeNodeItem(0, -1, "无", 0)}
    Public Sub New(doc As Document)
        InitializeComponent()
        Me.doc = doc
        Me.targetView = doc.ActiveView
        ' Tag families are loaded from an RFA subfolder named after the running Revit version
        ' number.
        Me.tagFamilyPath = IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber & "\"
    End Sub

    ''' <summary>
    ''' Runs on every view activation in the application. Events from other documents are ignored;
    ''' otherwise the tree is rebuilt for the newly active view.
    ''' </summary>
    Private Sub ViewActived(sender As Object, e As Autodesk.Revit.UI.Events.ViewActivatedEventArgs)
        If Not e.Document.Equals(Me.doc) Then Return
        Me.targetView = e.CurrentActiveView
        InitTreeData()
    End Sub

    Private Sub ElementNameTagForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        cbxSize.Items.Add("3mm")
        cbxSize.Items.Add("6mm")
        cbxSize.Items.Add("9mm")
        cbxSize.SelectedItem = "3mm"
        Dim fec As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(ElementType))
        ' Every element type whose family is named "箭头" becomes an arrow choice. Its integer id is
        ' later written into the tag type's "引线箭头" parameter.
        For Each arrowElem As Element In From t As ElementType In fec Where t.FamilyName.Equals("箭头")
            listArrow.Add(New TreeNodeItem(arrowElem.Id.IntegerValue, -1, arrowElem.Name, 0))
        Next

        cbxArrow.DataSource = listArrow
        cbxArrow.DisplayMember = "Text"
        cbxArrow.ValueMember = "Id"
        cbxArrow.SelectedValue = 0
        ' The distance is a paper size in millimetres, converted to model units in
        ' CreateElementTag.
        cbxDistance.Items.Add(5)
        cbxDistance.Items.Add(6)
        cbxDistance.Items.Add(7)
        cbxDistance.SelectedItem = 5
        InitTreeData()
        ' Subscribed after the first tree build. The matching RemoveHandler in FormClosed keeps
        ' the application event from reaching a closed form.
        AddHandler RevitDevHelper.RevitData.Revit.UIApp.ViewActivated, AddressOf ViewActived
    End Sub

    Private Sub ElementNameTagForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler RevitDevHelper.RevitData.Revit.UIApp.ViewActivated, AddressOf ViewActived
    End Sub


    ''' <summary>
    ''' Clears and rebuilds the tree and DicClassNameList. Elements of the view are grouped by
    ''' category name, and a node is added for each configured category in the file's order, with
    ''' one child per distinct type. Check states are then derived from existing tags.
    ''' </summary>
    Private Sub InitTreeData()
        treeElementType.Nodes.Clear()
        DicClassNameList.Clear()
        Dim XmlClass As docConfigLib
        XmlClass = New docConfigLib()
        Dim xdoc As XmlDocument
        xdoc = XmlClass.loadNewXml(configPath)
        treeElementType.BeginInit()
        ' Only the children of the type element whose value is "按Revit类型" are used; if it is
        ' absent the tree stays empty.
        Dim configNode As XmlNode = xdoc.SelectSingleNode("//type[@value='按Revit类型']")
        If configNode IsNot Nothing Then
            Dim listElems As List(Of Element) = New FilteredElementCollector(doc, Me.doc.ActiveView.Id).ToElements()
            Dim dicTreeList As Dictionary(Of String, List(Of Element)) = New Dictionary(Of String, List(Of Element))
            For Each elem As Element In listElems
                If elem.Category Is Nothing Then Continue For
                Dim CategoryName As String = elem.Category.Name
                If Not dicTreeList.ContainsKey(CategoryName) Then dicTreeList.Add(CategoryName, New List(Of Element))
                dicTreeList(CategoryName).Add(elem)
            Next

            For Each elmentNode As XmlElement In configNode.ChildNodes
                ' The "Value" attribute must match the category name exactly, since it is both the
                ' filter against needTagTypes and the key into dicTreeList.
                Dim typeValue As String = elmentNode.GetAttribute("Value")
                If Not needTagTypes.Contains(typeValue) Then Continue For
                Dim treeNode As TreeListNode = treeElementType.AppendNode(New Object() {typeValue}, -1)
                Dim listNodeElems As List(Of Element) = New List(Of Element)
                If dicTreeList.ContainsKey(typeValue) Then
                    listNodeElems = dicTreeList(typeValue)
                End If

                If typeValue = "轴网" OrElse typeValue = "参照平面" OrElse typeValue = "尺寸标注" Then
                    treeNode.Tag = typeValue
                    If Not DicClassNameList.ContainsKey(typeValue) Then DicClassNameList.Add(typeValue, New List(Of Element))
                    DicClassNameList(typeValue).AddRange(listNodeElems)
                Else
                    For i As Integer = 0 To listNodeElems.Count - 1
                        ' The type id string is both the dictionary key and the child node's Tag.
                        ' The first element of a type creates a child named after that element;
                        ' later elements only join its list.
                        If Not DicClassNameList.ContainsKey(listNodeElems(i).GetTypeId().ToString()) Then
                            treeNode.Nodes.Add(New Object() {listNodeElems(i).Name.ToString()}).Tag = listNodeElems(i).GetTypeId().ToString()
                            DicClassNameList.Add(listNodeElems(i).GetTypeId().ToString(), New List(Of Element))
                        End If
                        DicClassNameList(listNodeElems(i).GetTypeId().ToString()).Add(listNodeElems(i))
                    Next

                    ' Categories with no elements in the view are dropped from the tree.
                    If treeNode.Nodes.Count = 0 Then treeElementType.Nodes.Remove(treeNode)
                End If
            Next
        End If

        treeElementType.EndInit()
        '//初始化节点选择态
        For i As Integer = 0 To treeElementType.Nodes.Count - 1
            ' Check states are set after EndInit, once every node exists, because each leaf pushes
            ' its state up to its parent.
            SetTreeListChcked(treeElementType.Nodes(i), doc)
        Next
    End Sub

    ''' <summary>
    ''' Recurses down to the leaves and tests each element for a tag of the family
    ''' GetTagSymbolNameByCategory picks for its category. A leaf is checked if all its elements are
    ''' tagged, unchecked if none are, and indeterminate if mixed. Its state is then pushed to its
    ''' children and parents.
    ''' </summary>
    Private Sub SetTreeListChcked(node As TreeListNode, doc As Document)
        If node.Nodes.Count > 0 Then
            For i As Integer = 0 To node.Nodes.Count - 1
                SetTreeListChcked(node.Nodes(i), doc)
            Next
        ElseIf node.Nodes.Count = 0 Then
            If node.Tag Is Nothing Then Return
            Dim nodeName As String = node.Tag.ToString()
            If DicClassNameList.ContainsKey(nodeName) Then
                Dim listHasTag As List(Of String) = New List(Of String)
                For Each elem As Element In DicClassNameList(nodeName)
                    Dim categoryName As String = elem.Category?.Name
                    Dim targetTagName As String = GetTagSymbolNameByCategory(categoryName)
                    ' A tag counts only if it is in the target view, refers to this element and
                    ' has a type from the expected tag family.
                    Dim tagList As IEnumerable(Of Element) = From e As IndependentTag In New FilteredElementCollector(doc, Me.targetView.Id).OfClass(GetType(IndependentTag)) Where RevitLib.RevitVersionClass.TaggedLoaclElementid(e) = elem.Id AndAlso (CType(doc.GetElement(e.GetTypeId()), FamilySymbol)?.FamilyName = targetTagName)
                    Dim tempFlag As Boolean = tagList.Any()
                    ' Storing the result as text keeps at most two distinct entries, "True" and
                    ' "False".
                    If Not listHasTag.Contains(tempFlag.ToString) Then listHasTag.Add(tempFlag.ToString)
                Next

                ' Two entries means the leaf has both tagged and untagged elements. An empty
                ' element list gives a count of zero and leaves the node's state unchanged before
                ' propagation.
                If listHasTag.Count = 2 Then
                    node.CheckState = CheckState.Indeterminate
                End If

                If listHasTag.Count = 1 Then
                    If listHasTag(0).ToUpper = "TRUE" Then
                        node.CheckState = CheckState.Checked
                    Else
                        node.CheckState = CheckState.Unchecked
                    End If
                End If

                BaseControlLib.ControlHelper.TreeTool.SetCheckedChildNodes(node, node.CheckState)
                BaseControlLib.ControlHelper.TreeTool.SetCheckedParentNodes(node, node.CheckState)
            End If
        End If
    End Sub



    ''' <summary>
    ''' The new state is propagated through the tree, then every element under the node is tagged or
    ''' untagged to match it.
    ''' </summary>
    Private Sub treeElementType_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles treeElementType.AfterCheckNode
        BaseControlLib.ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        BaseControlLib.ControlHelper.TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
        listTargetIds.Clear()
        GetListId(e.Node, listTargetIds)
        If listTargetIds.Count = 0 Then Return
        ' A copy is passed so that clearing listTargetIds on the next check cannot change the list
        ' the transaction function iterates.
        CreateElementTag(New List(Of ElementId)(listTargetIds), e.Node.Checked)
    End Sub

    ''' <summary>
    ''' Collects element ids from every leaf under the node. Each leaf contributes all elements
    ''' listed for its Tag in DicClassNameList.
    ''' </summary>
    Private Sub GetListId(node As TreeListNode, ByRef listId As List(Of ElementId))
        If node.Nodes.Count > 0 Then
            For i As Integer = 0 To node.Nodes.Count - 1
                GetListId(node.Nodes(i), listId)
            Next
        ElseIf node.Nodes.Count = 0 Then
            If node.Tag Is Nothing Then Return
            Dim nodeName As String = node.Tag.ToString()
            If DicClassNameList.ContainsKey(nodeName) Then
                Dim listHasTag As List(Of String) = New List(Of String)
                For Each elem As Element In DicClassNameList(nodeName)
                    listId.Add(elem.Id)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes all tag changes in one transaction inside the function given to
    ''' ExterEventHandler.Raise. Control values are read inside that function, so they are the ones
    ''' current when it runs.
    ''' </summary>
    Private Sub CreateElementTag(listIds As List(Of ElementId), isChecked As Boolean)
        ExterEventHandler.Raise(Function(uiapp As UIApplication)
                                    Using trans As New Transaction(Me.doc)
                                        trans.Start("new element tag")
                                        Dim tagPosition As XYZ = New XYZ()
                                        Dim ArrowType As Integer = cbxArrow.SelectedValue
                                        Dim SetLeader As Boolean = chbLeader.Checked
                                        Dim tagDistance As Integer
                                        ' Returning here or below leaves the Using block without
                                        ' Commit, so the disposed transaction keeps none of this
                                        ' run's changes.
                                        If Not Integer.TryParse(cbxDistance.Text, tagDistance) Then Return Nothing
                                        ' Converts millimetres at paper size to model feet. With a
                                        ' 1:100 view and 5 mm, 100 * 5 / 304.8 ≈ 1.64 ft.
                                        Dim scale As Double = Me.targetView.Scale * tagDistance / 304.8
                                        Dim nameTagSize As String = cbxSize.SelectedItem.ToString()
                                        Dim fSymbol As FamilySymbol = Nothing
                                        Dim listLeaderChangeIds As List(Of ElementId) = New List(Of ElementId)
                                        For Each elemId As ElementId In listIds
                                            Dim elem As Element = Me.doc.GetElement(elemId)
                                            If elem Is Nothing OrElse Not elem.IsValidObject Then Continue For
                                            ' The tag type is resolved from the first valid
                                            ' element and reused for every remaining id; the arrow
                                            ' parameter is set only at that point. Resolving may
                                            ' load a family, which the open transaction allows.
                                            If fSymbol Is Nothing Then
                                                Dim tagFamilyName As String = GetTagSymbolNameByCategory(elem.Category?.Name)
                                                fSymbol = GetSymbolFromFamilyName(tagFamilyName, nameTagSize)
                                                If fSymbol Is Nothing Then
                                                    Return Nothing
                                                End If
                                                Dim arrParam As Parameter = fSymbol.LookupParameter("引线箭头")
                                                If arrParam IsNot Nothing Then arrParam.Set(New ElementId(ArrowType))
                                            End If

                                            ' Unchecking also needs fSymbol, because deletion
                                            ' matches tags by its family name.
                                            If isChecked Then
                                                Dim newTag As IndependentTag = RevitLib.RevitVersionClass.IndependentTagCreate(Me.doc, Me.targetView, elem, tagPosition)

                                                ' The tag is created at the origin and then moved,
                                                ' changing only X and Y. If no position can be
                                                ' computed, it stays at the origin.
                                                Dim pos As XYZ = CalcTagPosition(newTag, elem, scale)
                                                If pos IsNot Nothing Then newTag.TagHeadPosition = New XYZ(pos.X, pos.Y, newTag.TagHeadPosition.Z)
                                                ' The type is changed after placement, so the tag
                                                ' takes the size and arrow variant picked in the
                                                ' form.
                                                newTag.ChangeTypeId(fSymbol.Id)
                                                Dim leaderParam As Parameter = newTag.LookupParameter("引线")
                                                If leaderParam IsNot Nothing Then leaderParam.Set(IIf(SetLeader, 1, 0))
                                                listLeaderChangeIds.Add(newTag.Id)
                                            Else
                                                ' Deletes only tags in the target view that refer to
                                                ' this element and belong to fSymbol's family.
                                                Dim listTagIds As IEnumerable(Of Element) = From e As IndependentTag In New FilteredElementCollector(Me.doc, Me.targetView.Id).OfClass(GetType(IndependentTag)) Where CType(Me.doc.GetElement(e.GetTypeId()), FamilySymbol)?.FamilyName = fSymbol.FamilyName AndAlso RevitLib.RevitVersionClass.TaggedLoaclElementid(e) = elemId
                                                Dim removeTagIds As List(Of ElementId) = listTagIds.Select(Function(el) el.Id).ToList()
                                                Me.doc.Delete(removeTagIds)
                                            End If
                                        Next

                                        ' Only tags created in this run are recolored red in the
                                        ' target view.
                                        If listLeaderChangeIds.Count > 0 Then

                                            Dim elemSetting As ElementViewSettingBLL = New ElementViewSettingBLL(Me.doc, listLeaderChangeIds, Me.targetView)
                                            elemSetting.ApplyNewSetting(New Color(CType(255, Byte), CType(0, Byte), CType(0, Byte)), False)
                                        End If

                                        trans.Commit()
                                    End Using
                                    Return Nothing
                                End Function)

    End Sub

    ''' <summary>
    ''' For an element located by a curve, returns the curve's midpoint offset by distance along a
    ''' horizontal perpendicular. For other elements it offsets the view bounding box's Max corner
    ''' diagonally. Returns Nothing when neither applies.
    ''' </summary>
    Private Function CalcTagPosition(tag As IndependentTag, elem As Element, distance As Double) As XYZ
        Dim tagPosition As XYZ = Nothing
        If TypeOf elem.Location Is LocationCurve Then
            Dim curve As Curve = CType(elem.Location, LocationCurve).Curve
            ' Normalized parameter 0.5 is the curve midpoint. Origin is that point and BasisX the
            ' tangent, flattened onto the XY plane below.
            Dim transf As Transform = curve.ComputeDerivatives(0.5, True)
            Dim tagFomPoint As XYZ = New XYZ(transf.BasisX.X, transf.BasisX.Y, 0)
            Dim tagDirec As XYZ = New XYZ(1, -1, 0)
            ' The Z of (1,-1,0) × (tx,ty,0) is tx + ty. Tangent (1,0) gives 1 and is rotated +90°
            ' to (0,1). Tangent (-1,0) gives -1 and is rotated -90°, also to (0,1). So the tag
            ' lands on the same side whichever way the curve runs.
            Dim crossZ As XYZ = tagDirec.CrossProduct(tagFomPoint)
            If crossZ.Z >= 0 Then
                Dim rotation90 As Transform = Transform.CreateRotation(XYZ.BasisZ, Math.PI / 2)
                Dim tagDirection As XYZ = rotation90.OfVector(tagFomPoint).Normalize()
                tagPosition = transf.Origin + distance * tagDirection
            Else
                Dim rotionMinus90 As Transform = Transform.CreateRotation(-XYZ.BasisZ, Math.PI / 2)
                Dim tagDirection As XYZ = rotionMinus90.OfVector(tagFomPoint).Normalize()
                tagPosition = transf.Origin + distance * tagDirection
            End If
        Else
            Dim bounding As BoundingBoxXYZ = elem.BoundingBox(Me.targetView)
            If bounding IsNot Nothing Then
                ' Each axis is offset by the square root of the distance, so 1.64 ft becomes about
                ' 1.28 ft in X and in Y.
                tagPosition = bounding.Max + New XYZ(Math.Sqrt(distance), Math.Sqrt(distance), 0)
            End If
        End If

        Return tagPosition
    End Function


    ''' <summary>
    ''' Any category not listed, including Nothing, returns an empty string, which matches no tag
    ''' family.
    ''' </summary>
    Private Function GetTagSymbolNameByCategory(categoryName As String) As String
        Dim tagFamily As FamilySymbol = Nothing
        Dim nameTagName As String = String.Empty
        Select Case categoryName
            Case "结构基础" : nameTagName = "CX_结构基础标记"
            Case "结构柱" : nameTagName = "CX_结构柱标记"
            Case "墙" : nameTagName = "CX_墙标记"
            Case "结构框架" : nameTagName = "CX_梁标记"
            Case "楼板" : nameTagName = "CX_楼板标记"
            Case "天花板" : nameTagName = "CX_天花板标记"
            Case "屋顶" : nameTagName = "CX_屋顶标记"
            Case "楼梯" : nameTagName = "CX_楼梯标记"
            Case "常规模型" : nameTagName = "CX_常规模型标记"
            Case "结构加强板" : nameTagName = "CX_结构加强板标记"
            Case "结构连接" : nameTagName = "CX_结构连接标记"
        End Select

        Return nameTagName
    End Function

    ''' <summary>
    ''' Looks in the document for a type of the named family whose name ends with the size text,
    ''' such as "3mm". Failing that, it loads the family file from tagFamilyPath and scans that
    ''' family's types. The chosen type is activated before it is returned.
    ''' </summary>
    Private Function GetSymbolFromFamilyName(familyName As String, size As String) As FamilySymbol
        Dim symbol As Element = New FilteredElementCollector(Me.doc).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(s) CType(s, FamilySymbol).FamilyName.Equals(familyName) AndAlso s.Name.EndsWith(size))
        If symbol IsNot Nothing Then
            CType(symbol, FamilySymbol).Activate()
            Return symbol
        Else
            Dim fFamily As Family = Nothing
            ' When LoadFamily returns False, or no loaded type matches the size, the function
            ' returns Nothing.
            If Me.doc.LoadFamily(tagFamilyPath & familyName & ".rfa", fFamily) Then
                Dim listSymbolIds As ISet(Of ElementId) = fFamily.GetFamilySymbolIds
                If (listSymbolIds IsNot Nothing) AndAlso (listSymbolIds.Count > 0) Then
                    For Each symbolId As ElementId In listSymbolIds
                        Dim fSymbol As FamilySymbol = Me.doc.GetElement(symbolId)
                        If fSymbol.Name.EndsWith(size) Then
                            fSymbol.Activate()
                            Return fSymbol
                        End If
                    Next
                End If
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Only digits and backspace get through, so typed text cannot contain letters or signs.
    ''' </summary>
    Private Sub cbxDistance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbxDistance.KeyPress
        If (e.KeyChar < "0" OrElse e.KeyChar > "9") AndAlso e.KeyChar <> vbBack Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Warns on empty or non-integer text but leaves the text as it is. Since typing allows only
    ''' digits, a non-integer comes from pasting or from a value too large for Integer, such as
    ''' "99999999999". CreateElementTag does nothing when it cannot parse the text.
    ''' </summary>
    Private Sub cbxDistance_TextChanged(sender As Object, e As EventArgs) Handles cbxDistance.TextChanged
        Dim distance As String = cbxDistance.Text
        If String.IsNullOrEmpty(distance) Then
            MessageBox.Show("输入不能为空！", "提示")
            cbxDistance.Focus()
            Return
        End If

        Dim resultDistance As Integer
        If Not Integer.TryParse(distance, resultDistance) Then
            MessageBox.Show("输入格式不正确！", "提示")
            cbxDistance.Focus()
            Return
        End If


    End Sub
End Class
