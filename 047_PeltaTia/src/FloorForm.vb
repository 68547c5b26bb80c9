' Lets the user pick a floor-plan view from a list and makes it the active view in Revit. The load
' handler collects every ViewPlan into elemList and shows each non-template one as
' "TypeName:ViewName". The open button, or a double-click, splits the selected text back into
' those two names, searches elemList again for the matching plan, activates it and closes the
' form. IsOpenBtn tells the caller afterwards whether a view was actually opened.
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class FloorForm
    ''' <summary>
    ''' Set to True only after a view has been made active, so the caller can tell opening a view
    ''' from cancelling.
    ''' </summary>
    Public IsOpenBtn As Boolean = False
    Private doc As Document
    Private uiDoc As UIDocument
    Private elemList As IList(Of Element) = New List(Of Element)()

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The load handler reads doc, which only this constructor sets.
    ''' </summary>
    Public Sub New(uiApp As UIApplication)
        InitializeComponent()
        uiDoc = uiApp.ActiveUIDocument
        doc = uiDoc.Document
    End Sub

    Private Sub FloorForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim col As New FilteredElementCollector(doc)
        col.OfClass(GetType(ViewPlan))
        elemList = col.ToElements()
        ' Views whose type is not a ViewFamilyType, and view templates, are skipped, so list positions do not line up
        ' with elemList.
        For Each vPlan As ViewPlan In elemList
            Dim viewPlanType As ViewFamilyType = TryCast(doc.GetElement(vPlan.GetTypeId()), ViewFamilyType)
            If viewPlanType Is Nothing OrElse vPlan.IsTemplate Then
                Continue For
            End If
            Dim typeName As String = viewPlanType.Name
            ListBox1.Items.Add(String.Format("{0}:{1}", typeName, vPlan.Name))
        Next

        If ListBox1.Items.Count > 0 Then
            ' Selecting the first entry means ListBox1.Text is not empty when btnOpen_Click runs
            ' on a non-empty list.
            ListBox1.SelectedIndex = 0
        End If
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        If ListBox1.Items.Count = 0 Then
            TaskDialog.Show("提示", "可操作的视图为空!")
            Return
        End If

        ' The list text "TypeName:ViewName" is split at ":"; index 0 is the view family type name
        ' and index 1 the view name.
        Dim vLbItem As String() = ListBox1.Text.Split(":"c)
        Dim vpType As String = vLbItem(0)
        Dim vpName As String = vLbItem(1)
        Dim existVp As ViewPlan = Nothing
        For Each vPlan As ViewPlan In elemList
            Dim viewPlanType As ViewFamilyType = TryCast(doc.GetElement(vPlan.GetTypeId()), ViewFamilyType)
            If viewPlanType Is Nothing OrElse vPlan.IsTemplate Then
                Continue For
            End If

            If vpType.Equals(viewPlanType.Name) AndAlso vpName.Equals(vPlan.Name) Then
                existVp = vPlan
                Exit For
            End If
        Next

        ' If no plan matches, the form still closes and IsOpenBtn stays False.
        If existVp IsNot Nothing Then
            uiDoc.ActiveView = existVp
            IsOpenBtn = True
        End If

        Me.Close()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        ' A double-click reuses the open logic; that handler ignores its arguments, so Nothing is
        ' passed.
        btnOpen_Click(Nothing, Nothing)
    End Sub
End Class
