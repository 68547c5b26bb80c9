' Opens the branch pipe cutting-material form through MethodClass.IsFormOpen. If a form with the
' same Name is already open, that form is raised to the top instead of showing another. Execute
' also stores the document and UI document in fields. The two helper methods read those fields, so
' Execute must run before either of them. PickPointOnElement lets the user pick pipes, ducts or
' cable trays, requires them to pass MEPCurveSupportBLL.CheckMEPCurve, and asks again until a
' valid pick is made or the pick is cancelled. RemoveOther narrows a reference list to the
' elements that carry a 直径 parameter.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Linq
Imports RevitDevHelper
Imports System.Collections.Generic
Imports System.Windows.Forms
<Transaction(TransactionMode.Manual)>
Public Class BranchPipeCuttingMaterialClass : Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        RevitData.Revit.InitData(commandData)
        ExterEventHandler.Register()
        Dim dia As BranchPipeCuttingMaterialForm = New BranchPipeCuttingMaterialForm(uiDoc)
        ' A new dialog is always constructed, but it is shown only when no open form shares its
        ' Name.
        If Not MethodClass.IsFormOpen(dia) Then
            dia.Show(New PeltaTia.WindowsHandler())
        End If
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Keeps the input order and drops each reference whose element has no parameter named exactly
    ''' 直径; an empty input gives an empty list.
    ''' </summary>
    Private Function RemoveOther(list As List(Of Reference)) As List(Of Reference)

        Dim resultList As New List(Of Reference)
        For Each r1 In list
            Dim ele = doc.GetElement(r1.ElementId)
            Dim dia = ele.LookupParameter("直径")

            If (dia Is Nothing) Then
                Continue For
            End If
            resultList.Add(r1)
        Next
        Return resultList
    End Function
    Public Function PickPointOnElement() As List(Of Reference)
        Dim selFilter As SelectFilter = New SelectFilter(New List(Of Type) From {GetType(Autodesk.Revit.DB.Plumbing.Pipe), GetType(Autodesk.Revit.DB.Mechanical.Duct), GetType(Autodesk.Revit.DB.Electrical.CableTray)})
        Dim pickPoints As IList(Of Reference) = Nothing
        Try
            ' Cancelling the multi-pick with Esc raises a Revit cancellation exception, which the
            ' Catch below turns into a Nothing result.
            pickPoints = uiDoc.Selection.PickObjects(ObjectType.Element, selFilter)
            If (pickPoints IsNot Nothing AndAlso pickPoints.Count > 0) Then
                Dim ptsrv = New MEPCurveSupportBLL(doc, pickPoints, Nothing)
                ' When the picked curves fail CheckMEPCurve, a message is shown, the selection is
                ' cleared, and the method calls itself, so the user keeps picking until a set
                ' passes or the pick is cancelled.
                If (ptsrv.CheckMEPCurve() = False) Then
                    System.Windows.Forms.MessageBox.Show("选择管线必须平行")
                    uiDoc.Selection.SetElementIds(New ElementId() {})
                    pickPoints = PickPointOnElement()
                Else
                    Return pickPoints
                End If
            Else
                MessageBox.Show("未选择管线")
                pickPoints = PickPointOnElement()
            End If
            ' Returns whatever the recursive pick produced, including Nothing when that later pick
            ' was cancelled.
            Return pickPoints
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
