' Lists the Revit document's non-template plan views in a dialog and makes the one the user picks
' the active view. init must run before the form loads, because the Load handler collects ViewPlan
' elements from the document that init stores. Each entry's text is later split apart and matched
' back against the same collected elements. IsOpenBtn tells the caller whether a view was
' activated.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class FloorForm
    ''' <summary>
    ''' 标识列表的当前行是否打开
    ''' </summary>
    Public IsOpenBtn As Boolean = False
    Private doc As Document
    Private uiDoc As UIDocument
    Private elemList As IList(Of Element) = New List(Of Element)()
    Public Sub New()
        MyBase.New()
        '此调用是设计器所必需的
        InitializeComponent()
        '在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    Public Sub init(uiApp As UIApplication)
        uiDoc = uiApp.ActiveUIDocument
        doc = uiDoc.Document
    End Sub

    Private Sub FloorForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim collector As New FilteredElementCollector(doc)
        collector.OfClass(GetType(ViewPlan))
        elemList = collector.ToElements()
        ' Views without a ViewFamilyType, and templates, are skipped and never listed.
        For Each viewPlan As ViewPlan In elemList
            Dim family As ViewFamilyType = TryCast(doc.GetElement(viewPlan.GetTypeId()), ViewFamilyType)
            If family Is Nothing OrElse viewPlan.IsTemplate Then
                Continue For
            End If
            Dim strFamilyName As String = family.Name
            ListBox1.Items.Add(String.Format("{0}:{1}", strFamilyName, viewPlan.Name))
        Next
        If ListBox1.Items.Count > 0 Then
            ListBox1.SelectedIndex = 0
        End If

    End Sub

    Private Sub btnOpen_Click(sender As System.Object, e As System.EventArgs) Handles btnOpen.Click
        If ListBox1.Items.Count = 0 Then
            TaskDialog.Show("提示", "请选择楼层")
            Return
        End If
        ' An entry "Floor Plan:Level 1" gives kind "Floor Plan" and type "Level 1".
        Dim ret = ListBox1.Text.Split(":"c)
        Dim kind = ret(0)
        Dim type = ret(1)

        Dim viewPlan As ViewPlan = Nothing
        ' The loop applies the same filter as Load, so only views that were listed can match.
        For Each elem As ViewPlan In elemList
            Dim family As ViewFamilyType = TryCast(doc.GetElement(elem.GetTypeId()), ViewFamilyType)
            If family Is Nothing OrElse elem.IsTemplate Then
                Continue For
            End If
            Dim strFamilyName As String = family.Name
            If kind.Equals(strFamilyName) AndAlso type.Equals(elem.Name) Then
                viewPlan = elem
                Exit For
            End If
        Next
        If viewPlan IsNot Nothing Then
            uiDoc.ActiveView = viewPlan
            IsOpenBtn = True
        End If
        Me.Close()
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub ListBox1_DoubleClick(sender As Object, e As System.EventArgs) Handles ListBox1.DoubleClick
        ' A double-click runs the same open-and-close path as the Open button.
        btnOpen_Click(Nothing, Nothing)
    End Sub

End Class
