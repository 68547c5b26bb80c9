' Reports the outcome of a beam replacement run held by the BeamReplaceBLL passed to the
' constructor. On load it counts all beams and the distinct beams touched by result items. It then
' binds a flat list to a tree: two root entries, for unused annotations and for unadjusted beam
' names, each with child entries for the matching elements. Focusing a child entry selects and
' shows that element in the Revit document read from RevitData when the form was created.
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib
Imports RevitDevHelper

Public Class BeamReplaceReportForm
#Region "Fields"

    Private _replaceBll As BeamReplaceBLL

    Private doc As Document = RevitData.Revit.Doc

#End Region

    ''' <summary>
    ''' Initialises a new instance of the <see cref="BeamReplaceReportForm"/> class.
    ''' </summary>
    Public Sub New(ByVal beamReplaceBll As BeamReplaceBLL)
        ' 此调用是设计器所必需的。

        InitializeComponent()

        _replaceBll = beamReplaceBll
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

#Region "Methods"

    Private Sub BeamReplaceReportForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        '已修改的梁Id
        Dim lstChanged As New List(Of ElementId)

        For Each item As BeamReplaceItem In _replaceBll.ListResultItems
            For Each id As ElementId In item.ListBeam

                ' Comparing by IntegerValue means a beam listed in several result items counts
                ' once; items holding beams {5,7} and {7} give a changed count of 2.
                If Not lstChanged.Exists(Function(i) i.IntegerValue = id.IntegerValue) Then
                    lstChanged.Add(id)
                End If
            Next
        Next

        '显示梁的数量
        lblBeamCount.Text = "共有梁数量：" & _replaceBll.ListBeamIds.Count.ToString() & "个"
        '显示已修改梁的数量
        lblChangedCount.Text = "已修改梁名称：" & lstChanged.Count.ToString() & "个"

        '绑定树控件
        Dim lstReports As New List(Of TreeNodeItem)

        Dim typeAnno As Integer = -1
        Dim typeTago As Integer = -2

        ' The root entries use -1 and -2 as their ID with -10 as the second argument; children
        ' pass their root's ID as the second argument, which places them under that root.
        lstReports.Add(New TreeNodeItem(typeAnno, -10, "未使用的标注", 0))
        lstReports.Add(New TreeNodeItem(-2, -10, "未调整梁名称", 0))

        '添加未修改的标注
        Dim lstAnnoTag As New List(Of Element)

        '筛选已修改的标注

        lstAnnoTag.AddRange(_replaceBll.AnnotationList)
        lstAnnoTag.AddRange(_replaceBll.TagList)
        lstAnnoTag.AddRange(_replaceBll.TextNoteList)

        ' An annotation, tag or text note counts as used when some result item has its Id; only
        ' the rest are listed.
        Dim query = From el In lstAnnoTag Where Not _replaceBll.ListResultItems.Exists(Function(i) i.Id.IntegerValue = el.Id.IntegerValue)
        For Each item In query
            Dim New_item = New TreeNodeItem(item.Id.IntegerValue, typeAnno, item.Name, 0)
            New_item.Tag = item.Id.IntegerValue.ToString
            lstReports.Add(New_item)
        Next

        '添加未修改的梁名称
        Dim query2 = From Id In _replaceBll.ListBeamIds Where Not lstChanged.Exists(Function(i) i.IntegerValue = Id.IntegerValue)

        Dim query3 = From C In lstChanged Where Not _replaceBll.ListBeamIds.Exists(Function(bid) bid.IntegerValue = C.IntegerValue)

        For Each item In query3
            Dim changedElement = doc.GetElement(item)
        Next

        ' Beams that appear in no result item's beam list become children of the -2 root.
        For Each item In query2
            Dim in_e = doc.GetElement(item)

            Dim New_item = New TreeNodeItem(item.IntegerValue, typeTago, in_e.Name, 0)
            New_item.Tag = item.IntegerValue.ToString
            lstReports.Add(New_item)
        Next

        treeReport.DataSource = lstReports

        treeReport.ExpandAll()

    End Sub

#End Region

    Private Sub treeReport_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles treeReport.FocusedNodeChanged

        ' Level 0 holds the two root entries, whose negative IDs are not elements, so only child
        ' nodes lead to selection.
        If e.Node.Level > 0 Then
            Dim idata As TreeNodeItem = CType(treeReport.GetDataRecordByNode(e.Node), TreeNodeItem)

            Dim elem As Element = doc.GetElement(New ElementId(idata.ID))

            If elem IsNot Nothing Then
                RevitData.Revit.UIDoc.Selection.SetElementIds(New ElementId() {elem.Id})

                RevitData.Revit.UIDoc.ShowElements(New ElementId() {elem.Id})
            End If

        End If
    End Sub
End Class
