' Collects several pipes, ducts or cable trays through one multi-pick. When confirmed, it passes
' them to MEPCurveSupportBLL. If CheckMEPCurve accepts them, the form opens LayoutElemSupportForm
' with that object and closes itself.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper.RevitData
Public Class PickMEPCurveForm

    Private doc As Document = Revit.Doc
    Private uiDoc As UIDocument = Revit.UIDoc

    Public ListReference As List(Of Reference) = New List(Of Reference)()

    Private Sub PickMEPCurveForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


    ''' <summary>
    ''' Replaces ListReference only when at least one element was picked. A cancelled pick throws,
    ''' is caught, and leaves the previous list intact.
    ''' </summary>
    Sub PickPointOnElement()
        Dim typeList As List(Of Type) = New List(Of Type)
        typeList.Add(GetType(Plumbing.Pipe))
        typeList.Add(GetType(Mechanical.Duct))
        typeList.Add(GetType(Electrical.CableTray))
        Dim filter As SelectFilter = New SelectFilter(typeList)
        Try
            Dim referencelist As IList(Of Reference) = uiDoc.Selection.PickObjects(ObjectType.Element, filter)
            If referencelist IsNot Nothing AndAlso referencelist.Count > 0 Then
                ListReference = referencelist
            End If
        Catch ex As Exception
            Return
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        RevitDevHelper.RevitData.SendEscToRevit()
        Dim mepbll As MEPCurveSupportBLL = New MEPCurveSupportBLL(doc, ListReference, Nothing)
        ' If the curves fail the check, a message is shown and this form stays open so the user
        ' can pick again.
        If mepbll.CheckMEPCurve() = False Then
            MessageBox.Show("选择管线必须平行")
        Else
            Dim supportForm As LayoutElemSupportForm = New LayoutElemSupportForm(mepbll)
            supportForm.Show(New PeltaTia.WindowsHandler())
            Me.Close()
        End If
    End Sub

    Private Sub btnPick_Click(sender As Object, e As EventArgs)
        PickPointOnElement()
    End Sub

    Private Sub PickMEPCurveForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        RevitDevHelper.RevitData.SendEscToRevit()
    End Sub
End Class
