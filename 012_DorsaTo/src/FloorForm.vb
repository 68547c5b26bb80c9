''' <summary>
''' Lets the user pick a non-template plan view from a list and makes it Revit's active view. The
''' Load handler fills the list with "type:name" entries from each ViewPlan and its ViewFamilyType.
''' The open handler splits the selected entry and searches the same collected views in elemList for
''' a match. IsOpenBtn records whether a view was opened, so the caller can read it after the form
''' closes. Only the UIApplication constructor sets doc, which the Load handler needs.
''' </summary>
Public Class FloorForm

  Public IsOpenBtn As Boolean = False
  Dim doc As Autodesk.Revit.DB.Document
  Dim uiDoc As Autodesk.Revit.UI.UIDocument
  Dim elemList As IList(Of Autodesk.Revit.DB.Element) = New List(Of Autodesk.Revit.DB.Element)()

  Public Sub New()

    ' 此调用是设计器所必需的。
    InitializeComponent()
  End Sub

  Public Sub New(uiApp As Autodesk.Revit.UI.UIApplication)

    ' 此调用是设计器所必需的。
    InitializeComponent()
    uiDoc = uiApp.ActiveUIDocument
    doc = uiDoc.Document
    ' 在 InitializeComponent() 调用之后添加任何初始化。

  End Sub

  Private Sub FloorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    Dim collector As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(doc)
    collector.OfClass(GetType(Autodesk.Revit.DB.ViewPlan))
    elemList = collector.ToElements

    ' Views whose type is not a ViewFamilyType are skipped, as are view templates. The open
    ' handler applies the same filter, so every entry maps back to a view; type "Floor Plan" with
    ' view "Level 1" lists as "Floor Plan:Level 1".
    For Each i As Autodesk.Revit.DB.ViewPlan In elemList
      Dim Vtype As Autodesk.Revit.DB.ViewFamilyType = TryCast(doc.GetElement(i.GetTypeId()), Autodesk.Revit.DB.ViewFamilyType)
      If Vtype Is Nothing OrElse i.IsTemplate Then
        Continue For
      End If
      Dim TypeName As String = Vtype.Name
      Me.ListBox1.Items.Add(String.Format("{0}:{1}", TypeName, i.Name))

    Next

    If Me.ListBox1.Items.Count > 0 Then
      Me.ListBox1.SelectedIndex = 0
    End If

  End Sub

  Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
    If Me.ListBox1.Items.Count = 0 Then
      Autodesk.Revit.UI.TaskDialog.Show("提示", "请选择楼层")
      Return
    End If

    Dim nameArray As String() = Me.ListBox1.Text.Split(":")
    Dim vTypeName As String = nameArray(0)
    Dim vPlanName As String = nameArray(1)
    Dim vPlan As Autodesk.Revit.DB.ViewPlan = Nothing
    For Each i As Autodesk.Revit.DB.ViewPlan In elemList
      Dim Vtype As Autodesk.Revit.DB.ViewFamilyType = TryCast(doc.GetElement(i.GetTypeId()), Autodesk.Revit.DB.ViewFamilyType)
      If Vtype Is Nothing OrElse i.IsTemplate Then
        Continue For
      End If
      If vTypeName.Equals(Vtype.Name) AndAlso vPlanName.Equals(i.Name) Then
        vPlan = i
        Exit For
      End If
    Next

    ' If no view matches, IsOpenBtn stays False, but the form still closes.
    If vPlan IsNot Nothing Then
      uiDoc.ActiveView = vPlan
      IsOpenBtn = True
    End If

    Me.Close()

  End Sub

  Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
    Me.Close()
  End Sub

  Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
    ' A double-click on an entry acts the same as pressing the open button.
    Me.btnOpen_Click(Nothing, Nothing)
  End Sub
End Class
