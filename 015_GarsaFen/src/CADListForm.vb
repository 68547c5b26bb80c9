' Lists the linked CAD instances of a Revit document in a three-level tree (level, CAD instance,
' subcategory) and lets the user hide or show them from that tree. Init fills the tree and wraps a
' HideCADs handler in an external event. After that, each click or button does two things: it
' changes node images, and for each request it writes ids, a hide flag and a mode string into that
' handler's fields before raising the event. Image index 0 marks a visible item and 1 a hidden
' one. Index 2 marks a level or CAD node whose children are mixed. CAD and subcategory node names
' hold element id integers, which CInt parses back when a request is built.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Public Class CADListForm

    ''' <summary>
    ''' Init sets this to False and the FormClosed handler sets it back to True, so it is False only
    ''' while an initialized list form is open.
    ''' </summary>
    Public Shared CadListShow As Boolean = True

    Dim doc As Document
    ''' <summary>
    ''' Single handler object that every request fills before raising m_ExEvent, so each request
    ''' replaces the field values left by the one before it.
    ''' </summary>
    Dim m_Handler As HideCADs
    Dim m_ExEvent As ExternalEvent
    ''' <summary>
    ''' Filled by InitElemNode from GetAllCAD and kept for the lifetime of the form.
    ''' </summary>
    Public AllCads As List(Of Element)

    ''' <summary>
    ''' Order matters here. doc must be stored before InitElemNode queries it, and the image list
    ''' must exist before nodes receive image indexes. ExternalEvent.Create needs a Revit API
    ''' context, so Init has to run inside one.
    ''' </summary>
    Public Sub Init(ByVal uiDoc As UIDocument)

        CadListShow = False
        Dim doc As Document = uiDoc.Document
        Me.doc = doc
        InitImageList()
        InitElemNode()
        m_Handler = New HideCADs()
        m_ExEvent = ExternalEvent.Create(m_Handler)

    End Sub
    Private Sub InitImageList()


        ' Images must stay in this add order, because every node state in the form is stored as
        ' index 0, 1 or 2 into this list.
        Dim myImageList As New ImageList()
        myImageList.Images.Add(My.Resources.Resources.CheckChecked)
        myImageList.Images.Add(My.Resources.Resources.CheckUnchecked)
        myImageList.Images.Add(My.Resources.Resources.CheckIndeterminate)
        TreeView1.ImageList = myImageList

    End Sub
    ''' <summary>
    ''' Collects every ImportInstance and keeps only those whose type element's runtime class is
    ''' CADLinkType. The result is in collector order.
    ''' </summary>
    Public Function GetAllCAD() As List(Of Element)

        Dim returnL As New List(Of Element)
        Dim A = New FilteredElementCollector(doc).OfClass(GetType(ImportInstance)).ToElements
        For Each oneE In A
            Dim T = oneE.GetTypeId
            ' Instances with no type id or the invalid id -1 are skipped, so GetElement below is
            ' never asked for a missing type.
            If T Is Nothing OrElse T = New ElementId(-1) Then
                Continue For
            End If
            ' Compares the full class name as a string, so only elements whose exact runtime type
            ' is CADLinkType pass; a subclass would not.
            If doc.GetElement(oneE.GetTypeId).[GetType].ToString = "Autodesk.Revit.DB.CADLinkType" Then
                returnL.Add(oneE)
            End If
        Next
        Return returnL

    End Function

    ''' <summary>
    ''' Rebuilds the whole tree from the document. Top node i is added in the same loop pass as
    ''' level i, after Clear, so TreeView1.Nodes(i) always matches allLevels(i).
    ''' </summary>
    Private Sub InitElemNode()


        TreeView1.Nodes.Clear()

        AllCads = GetAllCAD()
        Dim allLevels = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(doc)
        For i = 0 To allLevels.Count - 1

            TreeView1.Nodes.Add(allLevels(i).Name)

            Dim NodeON, NodeOFF As Integer
            NodeON = 0
            NodeOFF = 0

            For z = 0 To AllCads.Count - 1
                ' A CAD goes under this level when its LevelId matches, or when it is owned by a
                ' view whose name equals the level name. Otherwise it is skipped, so one CAD can
                ' appear under more than one level.
                If AllCads(z).LevelId.ToString <> allLevels(i).Id.ToString AndAlso
                    (AllCads(z).OwnerViewId Is Nothing OrElse AllCads(z).OwnerViewId.IntegerValue = -1 OrElse
                    doc.GetElement(AllCads(z).OwnerViewId).Name <> allLevels(i).Name) Then
                    Continue For
                End If

                ' Node text is the CAD type name, while the node key is the instance id that
                ' ChangeStatu later parses back.
                Dim Cadnode = TreeView1.Nodes(i).Nodes.Add(doc.GetElement(AllCads(z).GetTypeId).Name)
                Cadnode.Name = AllCads(z).Id.ToString

                ' With no category, no subcategory nodes are added and the CAD is counted in
                ' neither tally. It keeps its default image.
                If AllCads(z).Category Is Nothing Then
                    Continue For
                End If

                For Each bianji As Category In AllCads(z).Category.SubCategories

                    Dim BianjiNode = Cadnode.Nodes.Add(bianji.Name)
                    BianjiNode.Name = bianji.Id.ToString

                    ' A subcategory shows as hidden only when the active view allows visibility
                    ' control for it and reports it invisible; every other case shows as visible.
                    If bianji.AllowsVisibilityControl(doc.ActiveView) = True AndAlso bianji.Visible(doc.ActiveView) = False Then
                        BianjiNode.ImageIndex = 1
                    Else
                        BianjiNode.ImageIndex = 0
                    End If
                Next


                ' CAD node state and the level tallies come from IsHidden in the active view.
                If AllCads(z).IsHidden(doc.ActiveView) = True Then
                    Cadnode.ImageIndex = 1
                    NodeOFF += 1
                Else
                    Cadnode.ImageIndex = 0
                    NodeON += 1
                End If

            Next

            ' Example: two visible CADs and one hidden give NodeON 2 and NodeOFF 1, so the level
            ' gets index 2. A level with no CADs has NodeON 0 and therefore shows as hidden.
            If NodeON = 0 Then
                TreeView1.Nodes(i).ImageIndex = 1
                TreeView1.Nodes(i).SelectedImageIndex = 1
            ElseIf NodeOFF = 0 Then
                TreeView1.Nodes(i).ImageIndex = 0
                TreeView1.Nodes(i).SelectedImageIndex = 0
            Else
                TreeView1.Nodes(i).ImageIndex = 2
                TreeView1.Nodes(i).SelectedImageIndex = 2
            End If
        Next

    End Sub

    ''' <summary>
    ''' Set by expand and collapse, so the click that caused the expansion does not also toggle
    ''' visibility.
    ''' </summary>
    Dim m_bExpandNode1 As Boolean = False
    Dim m_bInit1 As Boolean = False


    ''' <summary>
    ''' Expanding or collapsing happens before NodeMouseClick fires. The flag swallows that one
    ''' click and is cleared, so the next ordinary click toggles again.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        If m_bExpandNode1 = False Then
            ChangeStatu(e.Node)
        Else
            m_bExpandNode1 = False
        End If

    End Sub


    Private Sub TreeView1_BeforeCollapse(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        m_bExpandNode1 = True
    End Sub


    Private Sub TreeView1_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        m_bExpandNode1 = True
    End Sub


    ''' <summary>
    ''' Toggles the clicked node and everything under it: a visible or mixed node becomes hidden, a
    ''' hidden one becomes visible, and one request is sent. Level 0 passes all its CAD ids and
    ''' their subcategory ids. Level 1 passes one CAD and its subcategories. Level 2 passes one
    ''' subcategory plus its parent CAD, using mode TC instead of TZ.
    ''' </summary>
    Public Sub ChangeStatu(Node As TreeNode)


        If Node.Level = 0 Then
            Dim newCadIds As List(Of ElementId) = New List(Of ElementId)()
            Dim newCadBJIds As List(Of ElementId) = New List(Of ElementId)()
            ' A mixed level counts as visible, so the first click on it hides everything below.
            If Node.ImageIndex = 0 OrElse Node.ImageIndex = 2 Then
                For i = 0 To Node.Nodes.Count - 1
                    ' Id 0 is never sent, but the node's image is still changed.
                    Dim PCE = CInt(Node.Nodes(i).Name)
                    If PCE <> 0 Then
                        newCadIds.Add(New ElementId(PCE))
                    End If

                    Node.Nodes(i).ImageIndex = 1
                    Node.Nodes(i).SelectedImageIndex = 1
                    For Each kkk As TreeNode In Node.Nodes(i).Nodes
                        Dim LPCE = CInt(kkk.Name)
                        If LPCE <> 0 Then
                            newCadBJIds.Add(New ElementId(LPCE))
                        End If
                        kkk.ImageIndex = 1
                        kkk.SelectedImageIndex = 1
                    Next
                Next
                Node.ImageIndex = 1
                Node.SelectedImageIndex = 1
                ' When the level holds no CADs, no request is raised, though the level image still
                ' flips.
                If newCadIds IsNot Nothing And newCadIds.Count <> 0 Then
                    m_Handler.m_CadElem = newCadIds
                    m_Handler.m_TcElem = newCadBJIds
                    m_Handler.m_HideOrShow = True
                    m_Handler.m_TZorTC = "TZ"
                    m_ExEvent.Raise()
                End If

            Else
                For i = 0 To Node.Nodes.Count - 1

                    Dim PCE = CInt(Node.Nodes(i).Name)
                    If PCE <> 0 Then
                        newCadIds.Add(New ElementId(PCE))
                    End If

                    Node.Nodes(i).ImageIndex = 0
                    Node.Nodes(i).SelectedImageIndex = 0
                    For Each kkk As TreeNode In Node.Nodes(i).Nodes
                        Dim LPCE = CInt(kkk.Name)
                        If LPCE <> 0 Then
                            newCadBJIds.Add(New ElementId(LPCE))
                        End If

                        kkk.ImageIndex = 0
                        kkk.SelectedImageIndex = 0
                    Next

                Next

                Node.ImageIndex = 0
                Node.SelectedImageIndex = 0
                If newCadIds IsNot Nothing And newCadIds.Count <> 0 Then
                    m_Handler.m_CadElem = newCadIds
                    m_Handler.m_TcElem = newCadBJIds
                    m_Handler.m_HideOrShow = False
                    m_Handler.m_TZorTC = "TZ"
                    m_ExEvent.Raise()
                End If

            End If

        ElseIf Node.Level = 1 Then

            Dim newCadIds As List(Of ElementId) = New List(Of ElementId)()
            Dim newCadBJIds As List(Of ElementId) = New List(Of ElementId)()
            ' As at level 0, a mixed CAD node is treated as visible and its first click hides it
            ' together with all its subcategories.
            If Node.ImageIndex = 0 OrElse Node.ImageIndex = 2 Then
                Node.ImageIndex = 1
                Node.SelectedImageIndex = 1
                Dim PCE = CInt(Node.Name)
                If PCE <> 0 Then
                    newCadIds.Add(New ElementId(PCE))
                End If

                For Each kkk As TreeNode In Node.Nodes
                    Dim LPCE = CInt(kkk.Name)
                    If LPCE <> 0 Then
                        newCadBJIds.Add(New ElementId(LPCE))
                    End If

                    kkk.ImageIndex = 1
                    kkk.SelectedImageIndex = 1
                Next
                If newCadIds IsNot Nothing And newCadIds.Count <> 0 Then
                    m_Handler.m_CadElem = newCadIds
                    m_Handler.m_TcElem = newCadBJIds
                    m_Handler.m_HideOrShow = True
                    m_Handler.m_TZorTC = "TZ"
                    m_ExEvent.Raise()
                End If

            Else
                Node.ImageIndex = 0
                Node.SelectedImageIndex = 0
                Dim PCE = CInt(Node.Name)
                If PCE <> 0 Then
                    newCadIds.Add(New ElementId(PCE))
                End If

                For Each kkk As TreeNode In Node.Nodes
                    Dim LPCE = CInt(kkk.Name)
                    If LPCE <> 0 Then
                        newCadBJIds.Add(New ElementId(LPCE))
                    End If
                    kkk.ImageIndex = 0
                    kkk.SelectedImageIndex = 0
                Next
                If newCadIds IsNot Nothing And newCadIds.Count <> 0 Then
                    m_Handler.m_CadElem = newCadIds
                    m_Handler.m_TcElem = newCadBJIds
                    m_Handler.m_HideOrShow = False
                    m_Handler.m_TZorTC = "TZ"
                    m_ExEvent.Raise()
                End If

            End If

            ' Recomputes the level node from its CAD children. For example, one of three CADs
            ' hidden gives index 2.
            ReFreshNode(Node)

        ElseIf Node.Level = 2 Then
            Dim newCadIds As List(Of ElementId) = New List(Of ElementId)()
            Dim newCadBJIds As List(Of ElementId) = New List(Of ElementId)()
            ' Subcategory nodes only ever get 0 or 1, so any non-zero index here means hidden and
            ' the click shows it.
            If Node.ImageIndex = 0 Then
                Node.ImageIndex = 1
                Node.SelectedImageIndex = 1
                ' Applies the new state to every subcategory node in the tree with the same id,
                ' not only the one clicked.
                ChangeTCImage(1, Node.Name)
                Dim LPCE = CInt(Node.Name)

                If LPCE <> 0 Then
                    newCadBJIds.Add(New ElementId(LPCE))
                End If


                Dim FLPCE = CInt(Node.Parent.Name)
                If FLPCE <> 0 Then
                    newCadIds.Add(New ElementId(FLPCE))
                End If


                ' A request goes out whenever the subcategory id is non-zero. The CAD list may
                ' then be empty if the parent name parsed to 0.
                If newCadBJIds IsNot Nothing And newCadBJIds.Count <> 0 Then
                    m_Handler.m_CadElem = newCadIds
                    m_Handler.m_TcElem = newCadBJIds
                    m_Handler.m_HideOrShow = True
                    m_Handler.m_TZorTC = "TC"
                    m_ExEvent.Raise()
                End If


            Else
                Node.ImageIndex = 0
                Node.SelectedImageIndex = 0
                ChangeTCImage(0, Node.Name)
                Dim LPCE = CInt(Node.Name)

                If LPCE <> 0 Then
                    newCadBJIds.Add(New ElementId(LPCE))
                End If


                Dim FLPCE = CInt(Node.Parent.Name)
                If FLPCE <> 0 Then
                    newCadIds.Add(New ElementId(FLPCE))
                End If

                If newCadBJIds IsNot Nothing And newCadBJIds.Count <> 0 Then
                    m_Handler.m_CadElem = newCadIds
                    m_Handler.m_TcElem = newCadBJIds
                    m_Handler.m_HideOrShow = False
                    m_Handler.m_TZorTC = "TC"
                    m_ExEvent.Raise()
                End If

            End If

            ' ReFreshNode looks only one level up, so this recomputes the CAD node from its
            ' subcategories; the level node keeps its image.
            ReFreshNode(Node)
        End If

    End Sub

    ''' <summary>
    ''' Walks level, CAD and subcategory nodes and matches on Name. Each match also refreshes its
    ''' own CAD node, so every CAD listing that subcategory reflects the change.
    ''' </summary>
    Private Sub ChangeTCImage(i As Integer, name As String)


        For Each lll As TreeNode In TreeView1.Nodes
            For Each oo As TreeNode In lll.Nodes

                For Each kkk As TreeNode In oo.Nodes
                    If kkk.Name = name Then
                        kkk.ImageIndex = i
                        kkk.SelectedImageIndex = i
                        ReFreshNode(kkk)
                    End If
                Next

            Next
        Next

    End Sub


    ''' <summary>
    ''' Counts hidden siblings, including Node itself, and sets the parent to match. Example: three
    ''' children with one hidden gives NodeON 1, which is neither 0 nor 3, so the parent gets index
    ''' 2.
    ''' </summary>
    Private Sub ReFreshNode(Node As TreeNode)

        Dim NodeON = 0

        For Each lll As TreeNode In Node.Parent.Nodes

            If lll.ImageIndex = 1 Then
                NodeON += 1
            End If

        Next

        If NodeON = 0 Then
            Node.Parent.ImageIndex = 0
            Node.Parent.SelectedImageIndex = 0
        ElseIf NodeON = Node.Parent.Nodes.Count Then
            Node.Parent.ImageIndex = 1
            Node.Parent.SelectedImageIndex = 1
        Else
            Node.Parent.ImageIndex = 2
            Node.Parent.SelectedImageIndex = 2
        End If

    End Sub


    Private Sub TreeView1_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick


    End Sub


    ''' <summary>
    ''' Marks every node visible and sends a single request with all CAD ids and all subcategory ids
    ''' and the hide flag False.
    ''' </summary>
    Private Sub BtnAll_Click(sender As Object, e As EventArgs) Handles BtnAll.Click

        Dim newList1 As List(Of ElementId) = New List(Of ElementId)()
        Dim newList2 As List(Of ElementId) = New List(Of ElementId)()
        For i = 0 To TreeView1.Nodes.Count - 1
            TreeView1.Nodes(i).ImageIndex = 0
            TreeView1.Nodes(i).SelectedImageIndex = 0

            For iii = 0 To TreeView1.Nodes(i).Nodes.Count - 1
                Dim PCE = CInt(TreeView1.Nodes(i).Nodes(iii).Name)
                If PCE <> 0 Then
                    newList1.Add(New ElementId(PCE))
                End If
                TreeView1.Nodes(i).Nodes(iii).ImageIndex = 0
                TreeView1.Nodes(i).Nodes(iii).SelectedImageIndex = 0

                For Each kkk As TreeNode In TreeView1.Nodes(i).Nodes(iii).Nodes
                    Dim LPCE = CInt(kkk.Name)


                    If LPCE <> 0 Then
                        newList2.Add(New ElementId(LPCE))
                    End If

                    kkk.ImageIndex = 0
                    kkk.SelectedImageIndex = 0
                Next

            Next
        Next
        ' An empty tree collects no CAD ids, so no request is raised.
        If newList1 IsNot Nothing And newList1.Count <> 0 Then
            m_Handler.m_CadElem = newList1
            m_Handler.m_TcElem = newList2
            m_Handler.m_HideOrShow = False
            m_Handler.m_TZorTC = "TZ"
            m_ExEvent.Raise()
        End If

    End Sub

    ''' <summary>
    ''' Mirror of BtnAll: every node is marked hidden and the request carries the hide flag True.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim newList1 As List(Of ElementId) = New List(Of ElementId)()
        Dim newList2 As List(Of ElementId) = New List(Of ElementId)()
        For i = 0 To TreeView1.Nodes.Count - 1
            TreeView1.Nodes(i).ImageIndex = 1
            TreeView1.Nodes(i).SelectedImageIndex = 1

            For iii = 0 To TreeView1.Nodes(i).Nodes.Count - 1

                Dim PCE = CInt(TreeView1.Nodes(i).Nodes(iii).Name)
                If PCE <> 0 Then
                    newList1.Add(New ElementId(PCE))
                End If

                TreeView1.Nodes(i).Nodes(iii).ImageIndex = 1
                TreeView1.Nodes(i).Nodes(iii).SelectedImageIndex = 1

                For Each kkk As TreeNode In TreeView1.Nodes(i).Nodes(iii).Nodes

                    Dim LPCE = CInt(kkk.Name)

                    If LPCE <> 0 Then
                        newList2.Add(New ElementId(LPCE))
                    End If


                    kkk.ImageIndex = 1
                    kkk.SelectedImageIndex = 1
                Next

            Next
        Next


        If newList1 IsNot Nothing And newList1.Count <> 0 Then
            m_Handler.m_CadElem = newList1
            m_Handler.m_TcElem = newList2
            m_Handler.m_HideOrShow = True
            m_Handler.m_TZorTC = "TZ"
            m_ExEvent.Raise()
        End If

    End Sub

    ''' <summary>
    ''' Hands the form's current size and location to the handler with mode SX, raises the event,
    ''' and then closes the form. Closing triggers FormClosed, which restores CadListShow.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        m_Handler.size = Me.Size
        m_Handler.formpt = Me.Location
        m_Handler.m_TZorTC = "SX"
        m_ExEvent.Raise()

        Me.Close()

    End Sub

    Private Sub CADListForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        CadListShow = True
    End Sub
End Class
