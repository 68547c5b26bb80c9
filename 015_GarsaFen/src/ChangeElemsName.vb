' Lets the user pick several elements, keeps those whose category id is in ints, and groups their
' ids by element type before passing the groups and the document to ChangeElemsNameFrm as a modal
' dialog. Grouping matches on the type's name plus its family name, so each TypeAndElems entry
' holds one type and every picked id of that type. A cancelled pick, an empty pick or a pick with
' no accepted category ends the command as Succeeded without showing the form.
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports System.Windows.Forms
Imports System.Windows


''' <summary>
''' 修改构件后缀名
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class ChangeElemsName
    Implements Autodesk.Revit.UI.IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    ''' <summary>
    ''' Category ids this command accepts; a picked element whose Category.Id.IntegerValue is not
    ''' one of these eleven values is skipped silently.
    ''' </summary>
    Private ints As Integer() = New Integer() {-2000011, -2000151, -2000100, -2000126, -2000032, -2000120, -2000014, -2001300, -2001330, -2001320, -2000023}

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim pickobjects As IList(Of Reference)
        Try
            ' Pressing Esc during the multi-pick makes PickObjects throw; the catch treats that as
            ' a normal end.
            pickobjects = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New TJSelectFilter, "选择构件")
        Catch ex As Exception
            Return Autodesk.Revit.UI.Result.Succeeded
        End Try

        If pickobjects Is Nothing OrElse pickobjects.Count = 0 Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        Dim lst As New List(Of TypeAndElems)
        For Each r In pickobjects
            Dim elem = m_activeDoc.GetElement(r.ElementId)
            If ints.Contains(elem.Category.Id.IntegerValue) Then
                If elem.GetType IsNot Nothing Then
                    Dim type = CType(m_activeDoc.GetElement(elem.GetTypeId()), ElementType)
                    Dim pd As Boolean
                    pd = True

                    ' Linear search over the groups built so far. Picking W1 (type A), W2 (type B)
                    ' and W3 (type A) gives two entries: A with [W1, W3] and B with [W2].
                    For Each t In lst
                        If t.TypeName.Name = type.Name AndAlso t.TypeName.FamilyName = type.FamilyName Then
                            t.Elems.Add(elem.Id)
                            pd = False
                            Exit For
                        End If
                    Next
                    If pd Then
                        Dim te As New TypeAndElems
                        te.TypeName = type
                        te.Elems.Add(elem.Id)
                        lst.Add(te)
                    End If
                End If
            End If
        Next
        If lst.Count = 0 Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        Dim frm As New ChangeElemsNameFrm
        frm.init(lst, m_activeDoc)
        frm.ShowDialog()
        Return Autodesk.Revit.UI.Result.Succeeded

    End Function

    ''' <summary>
    ''' One group holds an ElementType and the ids of the picked elements of that type; Elems starts
    ''' empty, so callers can Add to it at once.
    ''' </summary>
    Public Class TypeAndElems
        Public TypeName As ElementType
        Public Elems As List(Of ElementId) = New List(Of ElementId)
    End Class

End Class
