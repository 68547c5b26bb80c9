' Lets the user show or hide rebar in the active view by rebar number. A DevExpress tree lists one
' root node per distinct REbarID in data, and a node starts checked when a matching rebar on that
' host is visible. Checking or unchecking a node, by hand or through the two buttons, gathers the
' matching Rebar ids and hands them with an action code to rebartablejhandler through an
' ExternalEvent. doc, uidoc, data and host must be assigned before the control loads.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports DevExpress.XtraTreeList.Nodes

Public Class ctrlishide
    Public m_Handler As New rebartablejhandler()
    ''' <summary>
    ''' The handler's fields are written just before each Raise and read later, when Revit runs the
    ''' event, so the values assigned last before that run are the ones used.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    Public data As New List(Of RebarDataClass)()
    Public listrebar As New List(Of Element)
    Public doc As Autodesk.Revit.DB.Document, uidoc As UIDocument
    Public strlist As New List(Of String)
    Public host As New List(Of ElementId)

    Private Sub ctrlishide_Load(sender As Object, e As EventArgs) Handles Me.Load
        listrebar = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).ToElements
        BaseControlLib.ControlHelper.AppearanceSetting.SetTreeListAppearance(TreeList1)
        For Each dataitem In data
            ' strlist keeps one node per number, so a node's initial check reflects only the host
            ' of the first data item with that number.
            If strlist.Contains(dataitem.REbarID) Then Continue For
            ' The rebar number is stored as the node Tag, which the check handlers compare with
            ' the 钢筋编号 parameter.
            Dim node As TreeListNode = TreeList1.AppendNode(New Object() {"钢筋编号" & dataitem.REbarID & "(" & dataitem.RebarType & ")"}, -1, dataitem.REbarID)
            For Each item In listrebar
                Dim rebarItem As Rebar = CType(item, Rebar)
                Dim templist As List(Of Autodesk.Revit.DB.Parameter) = rebarItem.GetParameters("钢筋编号")
                If templist.Count > 0 Then
                    ' Host is compared with the string form of the host ElementId, and one visible
                    ' match is enough to check the node.
                    If templist(0).AsString = dataitem.REbarID And dataitem.Host = rebarItem.GetHostId.ToString Then
                        If Not rebarItem.IsHidden(uidoc.ActiveView) Then
                            node.Checked = True
                            Exit For
                        End If
                    End If
                End If
            Next
            strlist.Add(dataitem.REbarID)
        Next
        TreeList1.ExpandAll()

    End Sub
    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        Dim tempid As New List(Of ElementId)
        If e.Node.Checked = False Then
            For Each item In listrebar
                Dim rebarItem As Rebar = CType(item, Rebar)
                Dim templist As List(Of Autodesk.Revit.DB.Parameter) = rebarItem.GetParameters("钢筋编号")
                If templist.Count > 0 AndAlso templist(0).AsString = e.Node.Tag.ToString Then
                    ' Unlike Load, this host test uses membership in host, and the rebar must be
                    ' hideable in the active view for either action.
                    If item.CanBeHidden(uidoc.ActiveView) And host.Contains(rebarItem.GetHostId) Then
                        tempid.Add(item.Id)
                    End If
                End If
            Next
            ' An unchecked node sends the ids with dwg5; a checked node sends them with dwg6.
            m_Handler.enumDwg = enumDeleteDwg.dwg5
            m_Handler.elementlist = tempid
            m_Handler.uidoc = uidoc
            m_ExEvent.Raise()
        ElseIf e.Node.Checked = True Then
            For Each item In listrebar
                Dim rebarItem As Rebar = CType(item, Rebar)
                Dim templist As List(Of Autodesk.Revit.DB.Parameter) = rebarItem.GetParameters("钢筋编号")
                If templist.Count > 0 AndAlso templist(0).AsString = e.Node.Tag.ToString Then
                    If item.CanBeHidden(uidoc.ActiveView) And host.Contains(rebarItem.GetHostId) Then
                        tempid.Add(item.Id)
                    End If
                End If
            Next
            m_Handler.enumDwg = enumDeleteDwg.dwg6
            m_Handler.elementlist = tempid
            m_Handler.uidoc = uidoc
            m_ExEvent.Raise()

        End If
    End Sub
    ''' <summary>
    ''' Does the same selection and raise as AfterCheckNode for a given node, but appends the ids to
    ''' the caller's list instead of a new one.
    ''' </summary>
    Private Sub xy(node As TreeListNode, elementlist As List(Of ElementId))

        If node.Checked = False Then
            For Each item In listrebar
                Dim rebarItem As Rebar = CType(item, Rebar)
                Dim templist As List(Of Autodesk.Revit.DB.Parameter) = rebarItem.GetParameters("钢筋编号")
                If templist.Count > 0 AndAlso templist(0).AsString = node.Tag.ToString Then
                    If item.CanBeHidden(uidoc.ActiveView) And host.Contains(rebarItem.GetHostId) Then
                        elementlist.Add(item.Id)
                    End If
                End If

            Next
            m_Handler.enumDwg = enumDeleteDwg.dwg5
            m_Handler.elementlist = elementlist
            m_Handler.uidoc = uidoc
            m_ExEvent.Raise()
        ElseIf node.Checked = True Then
            For Each item In listrebar
                Dim rebarItem As Rebar = CType(item, Rebar)
                Dim templist As List(Of Autodesk.Revit.DB.Parameter) = rebarItem.GetParameters("钢筋编号")
                If templist.Count > 0 AndAlso templist(0).AsString = node.Tag.ToString Then
                    If item.CanBeHidden(uidoc.ActiveView) And host.Contains(rebarItem.GetHostId) Then
                        elementlist.Add(item.Id)
                    End If
                End If

            Next
            m_Handler.enumDwg = enumDeleteDwg.dwg6
            m_Handler.elementlist = elementlist
            m_Handler.uidoc = uidoc
            m_ExEvent.Raise()

        End If
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim tempid As New List(Of ElementId)
        ' tempid is shared across nodes. With two unchecked nodes matching 3 and 2 rebars, xy
        ' first raises with 3 ids, then with the same list grown to 5, and the handler holds that
        ' same list object.
        For Each item As TreeListNode In TreeList1.Nodes
            If item.Checked = False Then
                item.Checked = True
                xy(item, tempid)
            End If
        Next
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim tempid As New List(Of ElementId)
        ' Mirrors Button1: unchecks each checked root node and raises dwg5 through xy with one
        ' accumulating list.
        For Each item As TreeListNode In TreeList1.Nodes
            If item.Checked = True Then
                item.Checked = False
                xy(item, tempid)
            End If
        Next
    End Sub
End Class
