' A Revit form that lists floors in a tree, gathers pairs of cut options from grouped checkboxes,
' and hands both to an external event handler. On load it creates the ExternalEvent from m_Handler
' and adds one tree node per floor, each tagged with its element id. The select and clear buttons
' toggle either the tree checks or the checkboxes nested in GroupControl2's group boxes. OK turns
' checked nodes into levels and checked boxes into CutClass entries, then raises the event.
' Closing disposes the event. doc must be set before the form loads.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports DevExpress.XtraTreeList.Nodes
Imports FuncIxreVik
Public Class CutSetting
    Public m_Handler As CutEventHandler = New CutEventHandler
    Public m_ExEvent As Autodesk.Revit.UI.ExternalEvent
    Public doc As Autodesk.Revit.DB.Document

    Private Sub CutSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The event is created here so Ok_btn can raise it; Revit runs the handler later, outside
        ' the click.
        m_ExEvent = Autodesk.Revit.UI.ExternalEvent.Create(m_Handler)

        Dim floorList = RevitLibIxreVik.RevitDBOClass.GetRevitFloor(doc)
        For Each floor In floorList
            ' Builds the label as name plus elevation in parentheses, e.g. a floor "F1" at
            ' elevation 3000 shows "F1(3000)".
            Dim str = floor.mName & "(" & floor.mElevation.ToString & ")"
            ' A parent of -1 makes each node a root. The Tag keeps the element id so Ok_btn can
            ' fetch the element again.
            TreeList1.AppendNode(New Object() {str}, -1, floor.mElementId)
        Next
    End Sub

    Private Sub SelectAll_Click(sender As Object, e As EventArgs) Handles SelectAll.Click
        Dim cont As Object
        ' Only checkboxes sitting directly inside a GroupControl child are changed. Loose or
        ' deeper-nested ones are skipped.
        For Each cont In Me.GroupControl2.Controls
            If TypeOf cont Is DevExpress.XtraEditors.GroupControl Then
                Dim subCons As Object
                For Each subCons In CType(cont, DevExpress.XtraEditors.GroupControl).Controls
                    If TypeOf subCons Is DevExpress.XtraEditors.CheckEdit Then
                        CType(subCons, DevExpress.XtraEditors.CheckEdit).Checked = True
                    End If
                Next
            End If

        Next
    End Sub

    Private Sub NoSelectAll_Click(sender As Object, e As EventArgs) Handles NoSelectAll.Click
        Dim cont As Object
        For Each cont In Me.GroupControl2.Controls
            If TypeOf cont Is DevExpress.XtraEditors.GroupControl Then
                Dim subCons As Object
                For Each subCons In CType(cont, DevExpress.XtraEditors.GroupControl).Controls
                    If TypeOf subCons Is DevExpress.XtraEditors.CheckEdit Then
                        CType(subCons, DevExpress.XtraEditors.CheckEdit).Checked = False
                    End If
                Next
            End If

        Next
    End Sub

    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        Me.Close()
    End Sub

    Private Sub selAll_Click(sender As Object, e As EventArgs) Handles selAll.Click
        Me.TreeList1.CheckAll()
    End Sub

    Private Sub NoAll_Click(sender As Object, e As EventArgs) Handles NoAll.Click
        Me.TreeList1.UncheckAll()
    End Sub

    Private Sub Ok_btn_Click(sender As Object, e As EventArgs) Handles Ok_btn.Click
        Dim nodeList As List(Of TreeListNode) = Me.TreeList1.GetAllCheckedNodes
        Dim levelList As New List(Of Level)

        For Each node In nodeList
            ' The node's Tag is the element id stored on load.
            Dim v = doc.GetElement(node.Tag)
            levelList.Add(v)
        Next

        Dim cuts As New List(Of CutClass)

        Dim cont As Object
        For Each cont In Me.GroupControl2.Controls
            If TypeOf cont Is DevExpress.XtraEditors.GroupControl Then
                Dim subCons As Object
                For Each subCons In CType(cont, DevExpress.XtraEditors.GroupControl).Controls
                    If TypeOf subCons Is DevExpress.XtraEditors.CheckEdit Then
                        Dim ck = CType(subCons, DevExpress.XtraEditors.CheckEdit)
                        If ck.Checked = True Then
                            Dim cut As New CutClass
                            ' Each checked box adds one pair: the group's Tag is the first cut and
                            ' the box caption is the second. For example, two boxes checked in one
                            ' group give two entries with the same formerCut.
                            cut.formerCut = CType(cont, DevExpress.XtraEditors.GroupControl).Tag
                            cut.latterCut = ck.Text
                            cuts.Add(cut)
                        End If
                    End If
                Next
            End If

        Next

        ' If either list is empty, a warning is shown and the event is not raised.
        If levelList.Count = 0 Or cuts.Count = 0 Then
            MsgBox("请选择楼层或者连接的方式", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If

        ' The fields are set before Raise because the handler reads them when Revit runs it.
        Me.m_Handler.doc = Me.doc
        Me.m_Handler.lv = levelList
        Me.m_Handler.col = cuts

        Me.m_ExEvent.Raise()
    End Sub

    Private Sub CutSetting_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' RestoreData is called on the module-level handler, not on this form's m_Handler. The
        ' event is then disposed so it cannot be raised after the form closes.
        PubModule.m_Handler.RestoreData()
        If m_ExEvent IsNot Nothing Then
            m_ExEvent.Dispose()
            m_ExEvent = Nothing
        End If
    End Sub
End Class
