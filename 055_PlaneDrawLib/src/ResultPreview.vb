' A Windows Forms dialog lists layout entries in a grid, lets the user tick one, and previews that
' entry's view of a Revit document. The caller sets doc, projectDic and key before showing it. On
' load, the entry matching key is flagged and its view's visibility is adjusted inside a
' transaction. Ticking a row in the first grid column clears every row's flag, rebuilds the
' preview on that row's view and hides unlisted family instances. ProjectClass holds each row's
' data.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Public Class ResultPreview

    ''' <summary>
    ''' Load reads doc, projectDic and key directly, so all three must be assigned before the form
    ''' is shown.
    ''' </summary>
    Public doc As Document
    Public projectDic As Dictionary(Of String, ProjectClass)
    Public key As String
    Public uiapp As Autodesk.Revit.UI.UIApplication


    ''' <summary>
    ''' Only the entry whose key equals key is flagged and has its view changed: _HideList is hidden
    ''' first, then _DzList is unhidden, so an id in both lists ends up visible. Every entry,
    ''' matched or not, goes to the grid in dictionary order. The first preview uses the document's
    ''' active view, not the matched entry's view.
    ''' </summary>
    Private Sub ResultPreview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim projectList As New List(Of ProjectClass)
        '添加关联
        Dim tr = New Transaction(doc, "hide")
        tr.Start("hide")
        For Each d In projectDic.Keys
            If d = key Then
                projectDic(d)._project = True
                '隐藏整砖族
                Dim firstView = projectDic(d)._view
                firstView.HideElements(projectDic(d)._HideList)
                If projectDic(d)._DzList.Count > 0 Then
                    firstView.UnhideElements(projectDic(d)._DzList)
                End If

            End If
            projectList.Add(projectDic(d))
        Next
        tr.Commit()
        Me.GridControl1.DataSource = projectList

        If Me.ElementHost1.Child IsNot Nothing Then
            Dim prev = CType(Me.ElementHost1.Child, Autodesk.Revit.UI.PreviewControl)
            prev.Dispose()
            Me.ElementHost1.Child = New Autodesk.Revit.UI.PreviewControl(doc, doc.ActiveView.Id)
        Else
            Me.ElementHost1.Child = New Autodesk.Revit.UI.PreviewControl(doc, doc.ActiveView.Id)
        End If
    End Sub

    ''' <summary>
    ''' The dialog does not close while no row is flagged. The first flagged row found ends the scan
    ''' and sets OK.
    ''' </summary>
    Private Sub Btn_PP_Click(sender As Object, e As EventArgs) Handles Btn_PP.Click
        Dim isChecke As Boolean = False
        For Each d In GridView1.DataSource
            Dim a = CType(d, ProjectClass)
            If a._project = True Then
                isChecke = True
                Exit For
            End If
        Next
        If isChecke = False Then
            Return
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Btn_re_Click(sender As Object, e As EventArgs) Handles Btn_re.Click
        Me.DialogResult = DialogResult.No
    End Sub

    ''' <summary>
    ''' Nothing happens unless the edited column is GridColumn1 and its new value is true, so
    ''' unticking a row changes neither flags nor views. The Object value v is converted to Boolean
    ''' by late binding.
    ''' </summary>
    Private Sub GridView1_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanging
        Dim d = e.Column
        Dim v = e.Value
        If d.Name = "GridColumn1" Then
            Dim selectProject As ProjectClass = CType(GridView1.GetRow(e.RowHandle), ProjectClass)
            If v Then

                ' Because v is true here, Not v writes False into every row, including the row
                ' being ticked.
                For Each a As ProjectClass In GridView1.DataSource
                    a._project = Not (v)
                Next

                ' The old preview control is disposed before its replacement is assigned, now
                ' bound to the selected row's view.
                If Me.ElementHost1.Child IsNot Nothing Then
                    Dim prev = CType(Me.ElementHost1.Child, Autodesk.Revit.UI.PreviewControl)
                    prev.Dispose()
                    Me.ElementHost1.Child = New Autodesk.Revit.UI.PreviewControl(doc, selectProject._view.Id)
                Else
                    Me.ElementHost1.Child = New Autodesk.Revit.UI.PreviewControl(doc, selectProject._view.Id)
                End If

                Dim tran = New Transaction(doc, "hide")
                tran.Start()

                '隐藏整砖族
                Dim selectView As View = doc.GetElement(selectProject._view.Id)
                ' Same order as in Load: hide first, then unhide, so ids in _DzList stay visible.
                selectView.HideElements(selectProject._HideList)
                If selectProject._DzList.Count > 0 Then
                    selectView.UnhideElements(selectProject._DzList)
                End If
                '隐藏多余的
                Dim collector As New FilteredElementCollector(doc)
                collector.OfClass(GetType(FamilyInstance))   '过滤实例
                Dim els As IList(Of Element) = collector.ToElements()
                '铺排的整砖
                Dim DzListAll As New List(Of ElementId)
                For Each elem As Element In els
                    ' An instance is kept only when its category id, as text, equals this constant
                    ' and its name contains "DZ".
                    If (elem.Category.Id.ToString = "-2000151") And elem.Name.Contains("DZ") Then
                        Dim _ele = elem.Id
                        DzListAll.Add(_ele)
                    End If
                Next
                '所需整砖
                Dim DzList = selectProject._DzList
                '不需要的砖
                Dim UnDZ As New List(Of ElementId)
                ' UnDZ is every collected id that is not in the row's _DzList, matched by
                ' IntegerValue. For example, collected {101, 102, 103} and _DzList {102} give UnDZ
                ' {101, 103}, which are then hidden.
                For Each del As ElementId In DzListAll
                    Dim _del As Boolean = True
                    For Each de As ElementId In DzList
                        If del.IntegerValue = de.IntegerValue Then
                            _del = False
                        End If
                    Next
                    If _del = True Then
                        UnDZ.Add(del)
                    End If
                Next
                If UnDZ.Count > 0 Then selectProject._view.HideElements(UnDZ)

                ' One commit applies the hide, unhide and hide-unneeded steps together.
                tran.Commit()
                ' Redraws the grid so the cleared flags on the other rows appear.
                GridView1.RefreshData()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Zooms the active UI view to the element's box in the active view, and returns quietly
    ''' when no view is open or the element has no box.
    ''' </summary>
    Public Shared Sub CenterInView(ByVal uiDoc As Autodesk.Revit.UI.UIDocument, ByVal elem As Autodesk.Revit.DB.Element)

        Dim doc As Autodesk.Revit.DB.Document = uiDoc.Document
        Dim activeViews As IList(Of Autodesk.Revit.UI.UIView) = uiDoc.GetOpenUIViews()
        If activeViews Is Nothing OrElse activeViews.Count = 0 Then Return
        ' A zero vector leaves Min and Max unchanged; a nonzero value would widen the zoom
        ' rectangle on every side.
        Dim shift As New XYZ(0, 0, 0)
        ' Picks the open UI view showing the document's active view, because that is the only view
        ' the box is measured in.
        Dim activeView As Autodesk.Revit.UI.UIView = activeViews.FirstOrDefault(Function(v) v.ViewId.Equals(doc.ActiveView.Id))
        If activeView Is Nothing Then Return
        Dim elemBndBox As BoundingBoxXYZ = elem.BoundingBox(doc.ActiveView)
        If elemBndBox Is Nothing Then Return
        elemBndBox.Min -= shift
        elemBndBox.Max += shift
        activeView.ZoomAndCenterRectangle(elemBndBox.Min, elemBndBox.Max)
    End Sub

End Class

''' <summary>
''' One grid row. The form reads and writes the public fields directly, while four properties expose
''' the fields that the grid can bind to. _view, _DzList and _HideList have no property.
''' </summary>
Public Class ProjectClass

    Public _project As Boolean
    Public _size As String
    Public _fullNum As String
    Public _cutNum As String
    Public _view As View
    Public _DzList As List(Of ElementId)   '砖块列表，点击时使用
    Public _HideList As List(Of ElementId)   '要隐藏的列表，每次都按照CutNum修改已适应修改后的


    ''' <summary>
    ''' The two lists are stored by reference, so later changes to them by the caller show up when
    ''' the form hides or unhides elements.
    ''' </summary>
    Public Sub New(ByVal Project As Boolean, ByVal Size As String, ByVal FullNum As String, ByVal CutNum As String, ByVal lineView As View, ByVal eleID As List(Of ElementId), ByVal HideList As List(Of ElementId))
        _project = Project
        _size = Size
        _fullNum = FullNum
        _cutNum = CutNum
        _view = lineView
        _DzList = eleID
        _HideList = HideList
    End Sub

    Public Property Project() As Boolean
        Get
            Return Me._project
        End Get
        Set(ByVal Value As Boolean)
            Me._project = Value
        End Set
    End Property

    Public Property Size() As String
        Get
            Return Me._size
        End Get
        Set(ByVal Value As String)
            Me._size = Value
        End Set
    End Property

    Public Property FullNum() As String
        Get
            Return Me._fullNum
        End Get
        Set(ByVal Value As String)
            Me._fullNum = Value
        End Set
    End Property
    Public Property CutNum() As String
        Get
            Return Me._cutNum
        End Get
        Set(ByVal Value As String)
            Me._cutNum = Value
        End Set
    End Property

End Class
