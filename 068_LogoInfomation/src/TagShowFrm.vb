' Lists element names with their string entries in a tree and, through a Revit external event,
' shows the picked entry in the model. On load the form copies its dictionaries into the handler,
' so callers must fill them before showing it. Each pick sets the handler's node and IsClose flag
' and then raises the event. Execute runs later in Revit's context: it first clears any temporary
' hide/isolate in the active view, then switches the view and isolates the entry's elements
' together with their linked ids.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Public Class TagShowFrm
    Private Sub TagShowFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The handler gets the same dictionary instances, so a dictionary replaced on the form
        ' after load is not seen by it.
        m_Handler = New TagShowEventHandler()
        m_Handler.ClassFloorInsDic = ClassFloorInsDic
        m_Handler.floorTagDic = floorTagDic
        m_Handler.viewDic = viewDic
        m_ExEvent = ExternalEvent.Create(m_Handler)

        Call ControlHelper.AppearanceSetting.SetTreeListAppearance(TreeList1)
        TreeList1.OptionsView.ShowCheckBoxes = False

        For Each kv As KeyValuePair(Of ElementId, List(Of String)) In checkDic
            ' Root nodes get no tag, so picking one only clears the isolation. Each child carries
            ' its parent's ElementId text as its tag, which Execute parses back with CInt.
            Dim node As TreeListNode = TreeList1.AppendNode(New Object() {doc.GetElement(kv.Key).Name}, -1)
            For Each columnname As String In kv.Value
                TreeList1.AppendNode(New Object() {columnname}, node, kv.Key.ToString)
            Next

        Next
        TreeList1.ExpandAll()


    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        TreeList1.ExpandAll()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Raising with IsClose set makes Execute only clear the temporary isolation before the
        ' form goes away.
        m_Handler.IsClose = True
        m_ExEvent.Raise()
        Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        For Each node As TreeListNode In TreeList1.Nodes
            node.Expanded = False
        Next
        Return
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' FocusedNode may be Nothing; Execute then returns right after clearing the isolation.
        m_Handler.node = TreeList1.FocusedNode
        m_Handler.IsClose = False
        m_ExEvent.Raise()
    End Sub

    Private Sub TreeList1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TreeList1.MouseDoubleClick
        m_Handler.node = TreeList1.FocusedNode
        m_Handler.IsClose = False
        m_ExEvent.Raise()
    End Sub

    Private Sub TagShowFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_Handler.IsClose = True
        m_ExEvent.Raise()
    End Sub

    Public m_Handler As New TagShowEventHandler
    Public m_ExEvent As ExternalEvent = Nothing
    ''' <summary>
    ''' Maps each root element id to the entry strings listed under it; doc must be set before load
    ''' so the root names can be read.
    ''' </summary>
    Public checkDic As New Dictionary(Of ElementId, List(Of String))
    Public viewDic As New Dictionary(Of String, View)
    Public floorTagDic As New Dictionary(Of ElementId, List(Of ElementId))
    Public doc As Document = Nothing
    Public ClassFloorInsDic As New Dictionary(Of String, Dictionary(Of ElementId, List(Of Element)))
End Class

Public Class TagShowEventHandler
    Implements Autodesk.Revit.UI.IExternalEventHandler

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function
    Public node As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
    Public viewDic As New Dictionary(Of String, View)
    Public ClassFloorInsDic As New Dictionary(Of String, Dictionary(Of ElementId, List(Of Element)))
    Public floorTagDic As New Dictionary(Of ElementId, List(Of ElementId))
    Public IsClose As Boolean = False

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document

        Dim tran As New Transaction(doc, "eventhing")
        Try
            tran.Start()
            ' Temporary hide/isolate is reset first, so each pick replaces the previous isolation
            ' instead of narrowing it further; a failure is rolled back and ignored.
            doc.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try


        If IsClose = True Then
            Return
        End If
        If (node Is Nothing OrElse node.Tag Is Nothing) Then
            Return

        End If
        ' The view key is the tag text joined to the node's string, e.g. tag "1234" and entry "A"
        ' give "1234A"; with no match the current view stays active.
        If viewDic.ContainsKey(node.Tag.ToString & node.GetValue(0)) Then
            app.ActiveUIDocument.ActiveView = viewDic(node.Tag.ToString & node.GetValue(0))
        Else

        End If

        ' Both lookups must succeed, first by the entry string and then by the ElementId rebuilt
        ' from the tag, or nothing is isolated.
        If ClassFloorInsDic.ContainsKey(node.GetValue(0)) Then

        Else

            Return

        End If
        If ClassFloorInsDic(node.GetValue(0)).ContainsKey(New ElementId(CInt(node.Tag.ToString()))) Then

        Else


            Return
        End If

        Dim insList As New List(Of ElementId)
        ' Each element's linked ids from floorTagDic are added along with the element itself, so
        ' both stay visible after isolation.
        For Each ele As Element In ClassFloorInsDic(node.GetValue(0))(New ElementId(CInt(node.Tag.ToString())))
            If floorTagDic.ContainsKey(ele.Id) Then
                insList.AddRange(floorTagDic(ele.Id))
            End If
            insList.Add(ele.Id)
        Next

        Try

            ' The same Transaction object is started again for this second change; a failure rolls
            ' it back and the view stays un-isolated.
            tran.Start()
            app.ActiveUIDocument.Document.ActiveView.IsolateElementsTemporary(insList)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try


    End Sub
End Class
