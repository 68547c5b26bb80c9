Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Element hide/show window (HideShowClass): one line per category of the model's elements that the active view can
''' hide, checked while any of them shows. Checking a line shows its elements in the view, clearing it hides them; 刷新
''' reads the view again. Written from its callers: the command (IsOpen, doc) and the window's external-event handler
''' HideClass (flag 0 hides or shows eleIdList, flag 1 calls Init), through which the modeless window changes the model.
''' </summary>
Public Class ElemetHideFrm
    ''' <summary>True while a window is open, so the command opens no second one.</summary>
    Public Shared IsOpen As Boolean = False
    Public doc As Document = Nothing
    ''' <summary>ExternalEvent.Create needs the handler, so this field must stay declared after m_Handler.</summary>
    Public m_Handler As New HideClass()
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    ''' <summary>The element ids of each line, by category name.</summary>
    Private categoryIds As New Dictionary(Of String, List(Of ElementId))
    ''' <summary>Set while Init fills the list, so that its checks raise no hide or show.</summary>
    Private filling As Boolean = False

    Private Sub ElemetHideFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IsOpen = True
        m_Handler.frm = Me
        Init(doc)
    End Sub

    ''' <summary>Reads the elements of the active view's document again and fills the list.</summary>
    Public Sub Init(doc As Document)
        Me.doc = doc
        Dim view As View = doc.ActiveView
        filling = True
        CheckedListBox1.Items.Clear()
        categoryIds.Clear()
        For Each ele As Element In New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements()
            If ele.Category Is Nothing OrElse TypeOf ele Is View OrElse Not ele.CanBeHidden(view) Then Continue For
            If ele.OwnerViewId <> ElementId.InvalidElementId AndAlso ele.OwnerViewId <> view.Id Then Continue For
            Dim name As String = ele.Category.Name
            If Not categoryIds.ContainsKey(name) Then categoryIds.Add(name, New List(Of ElementId))
            categoryIds(name).Add(ele.Id)
        Next
        For Each kv In categoryIds.OrderBy(Function(c) c.Key)
            Dim shown As Boolean = kv.Value.Any(Function(id) Not doc.GetElement(id).IsHidden(view))
            CheckedListBox1.Items.Add(kv.Key, shown)
        Next
        filling = False
    End Sub

    Private Sub CheckedListBox1_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        If filling Then Return
        Dim name As String = CheckedListBox1.Items(e.Index).ToString()
        m_Handler.eleIdList = New List(Of ElementId)(categoryIds(name))
        m_Handler.IsShow = (e.NewValue = CheckState.Checked)
        m_Handler.flag = 0
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnRefresh_Click(sender As Object, e As EventArgs) Handles BtnRefresh.Click
        m_Handler.flag = 1
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub ElemetHideFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        IsOpen = False
    End Sub
End Class
