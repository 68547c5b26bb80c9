' Revit external command that collects elements whose types can be duplicated, groups their names
' by family name, and opens a ChangeE window listing them in a grid for renaming. Elements come
' from the current selection when it is non-empty; otherwise the user picks them through
' TJSelectFilter. The same id and CanBeCopied checks apply on both paths. The names are loaded
' into a DataTable with one checked row per distinct name. The window is then shown owned by the
' process's main window, and the command returns Succeeded without opening a transaction itself.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitLibIxreVik
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class UpdateTypeName
    Implements IExternalCommand


    Private m_revit As ExternalCommandData = Nothing

    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_uiDoc As UIDocument
    Private m_activeDoc As Document
    ''' <summary>
    ''' Handed unchanged to the ChangeE window; this command does not read these values itself.
    ''' </summary>
    Dim ints() As Integer = {-2000011, -2000151, -2000100, -2000126, -2000032, -2000120, -2000014, -2001300, -2001330, -2001320,
                    -2000023, -2000035, -2000180}
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Me.m_revit = commandData
        Me.m_app = commandData.Application.Application
        Me.m_uiDoc = commandData.Application.ActiveUIDocument
        Me.m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim changeFrm As New ChangeE
        changeFrm.m_activeDoc = Me.m_activeDoc
        changeFrm.ints = ints
        Dim typeElems As New List(Of Element)
        '1.选择需要设置的构件列表
        Dim elemList As List(Of Element) = RevitVersionClass.GetSelectElems(m_revit.Application.ActiveUIDocument)

        ' A non-empty current selection is used as it is, and only when it is empty is the user
        ' asked to pick.
        If elemList.Count > 0 Then
            For Each el As Element In elemList

                If el.GetTypeId Is Nothing Then
                    Continue For
                End If
                ' An id value of -1 is Revit's invalid element id, meaning the element has no
                ' type.
                If el.GetTypeId.IntegerValue = -1 Then
                    Continue For
                End If
                Dim zType As ElementType = m_activeDoc.GetElement(el.GetTypeId)
                ' Only elements whose type can be duplicated are kept, and the rest are skipped
                ' without notice.
                If zType.CanBeCopied = False Then
                    Continue For
                Else

                    typeElems.Add(el)
                End If
            Next

        Else
            Dim pecRefs As IList(Of Reference) = Nothing
            ' PickObjects throws when the user cancels the pick. That leaves pecRefs as Nothing,
            ' so the command ends with a message.
            Try

                pecRefs = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New TJSelectFilter, "选择构件")
            Catch ex As Exception

            End Try
            If pecRefs Is Nothing Then
                MsgBox("你没有选择任何可改名构件", MsgBoxStyle.OkOnly, "提示")
                Return Autodesk.Revit.UI.Result.Succeeded
            End If
            For i = 0 To pecRefs.Count - 1
                Dim el As Element = m_activeDoc.GetElement(pecRefs(i).ElementId)
                If el.GetTypeId Is Nothing Then
                    Continue For
                End If
                If el.GetTypeId.IntegerValue = -1 Then
                    Continue For
                End If
                Dim zType As ElementType = m_activeDoc.GetElement(el.GetTypeId)
                If zType.CanBeCopied = False Then
                    Continue For
                Else

                    typeElems.Add(el)
                End If
            Next

        End If
        ' The window receives the filtered list before the empty check, but it is shown only when
        ' the list has elements.
        changeFrm.list = typeElems
        If typeElems.Count = 0 Then
            MsgBox("你没有选择任何元素", MsgBoxStyle.OkOnly, "提示")
            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        Dim dic As New Dictionary(Of String, List(Of String))


        ' listn records every name already added under any family. A name met again under a second
        ' family is therefore dropped: if B1 appears first in family F1 and then in F2, only F1's
        ' list gets it.
        Dim listn As New List(Of String)
        For index = 0 To typeElems.Count - 1
            Dim elem = typeElems(index)
            If elem.GetType Is Nothing Then
                Continue For
            End If
            ' The dictionary key is the family name read from the element's type parameter.
            If dic.ContainsKey(m_activeDoc.GetElement(elem.GetTypeId).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString) = True Then
                If listn.Contains(elem.Name) = False Then
                    dic.Item(m_activeDoc.GetElement(elem.GetTypeId).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString).Add(elem.Name)
                    listn.Add(elem.Name)
                End If
            Else
                listn.Add(elem.Name)
                Dim namelist As New List(Of String)
                namelist.Add(elem.Name)
                dic.Add(m_activeDoc.GetElement(elem.GetTypeId).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString, namelist)
            End If
        Next

        changeFrm.GridControl1.DataSource = Nothing
        Dim dt As New DataTable
        ' XZ starts True so every row begins checked, and ChangeName starts empty for entry in the
        ' window.
        dt.Columns.Add("XZ").DataType = GetType(Boolean)
        dt.Columns.Add("ElemName")
        dt.Columns.Add("ChangeName")
        dt.Columns.Add("FamilyName")
        For Each kv In dic
            For i = 0 To kv.Value.Count - 1
                Dim row As DataRow = dt.NewRow
                row.Item("XZ") = True
                row.Item("ElemName") = kv.Value(i)
                row.Item("ChangeName") = ""
                row.Item("FamilyName") = kv.Key
                dt.Rows.Add(row)
            Next
        Next
        changeFrm.GridControl1.DataSource = dt
        changeFrm.StartPosition = FormStartPosition.CenterScreen
        Dim bb As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        ' Show is modeless, so Execute returns Succeeded while the window stays open.
        changeFrm.Show(System.Windows.Forms.Control.FromHandle(bb))

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
''' <summary>
''' Holds a single string in a settable Value property, set through the constructor.
''' </summary>
Public Class Repinfo
    Public Property Value() As String
    Public Sub New(ByVal _value As String)
        Value = _value
    End Sub
End Class
