Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitDBGJ = RevitLibIxreVik.RevitDBOClass
''' <summary>
''' 楼地面查找: the floor finishes (楼地面) that the floor-finish settings window (LDMSettingFrm) picks and lists by
''' name, as TPClass does for ceilings; the tree lacks the class, so it is written from that window's calls.
''' </summary>
Public Class LDMClass
    ''' <summary>The floors the user picks whose "构件类型" is "楼地面"; empty when the pick is cancelled.</summary>
    Public Function PickLDMs(ByVal doc As Autodesk.Revit.DB.Document, ByVal uiApp As Autodesk.Revit.UI.UIApplication) As List(Of Autodesk.Revit.DB.Element)
        Dim listLDM As New List(Of Autodesk.Revit.DB.Element)()
        Dim refs As IList(Of Reference)
        Try
            refs = uiApp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New FloorSelectFilter(), "选择楼地面")
        Catch ex As Exception
            Return listLDM
        End Try
        For Each r As Reference In refs
            Dim e As Element = doc.GetElement(r.ElementId)
            If e Is Nothing OrElse Not TypeOf e Is Floor Then Continue For
            Dim type As String = RevitDBGJ.GetProperValue(e, doc, "构件类型")
            If type Is Nothing OrElse type <> "楼地面" Then Continue For
            listLDM.Add(e)
        Next
        Return listLDM
    End Function

    ''' <summary>
    ''' The floor finishes grouped by name (their type's name), in a collection of collections keyed by the name;
    ''' those without a name are left out.
    ''' </summary>
    Public Function ExtractLDMName(listLDM As List(Of Element)) As Collection
        Dim c As New Collection
        If listLDM Is Nothing OrElse listLDM.Count = 0 Then Return c
        For Each e As Element In listLDM
            Dim name As String = e.Parameter(RevitDBGJ.FromChineseToBuiltInParam("楼地面.名称")).AsValueString
            If name = String.Empty Then Continue For
            Dim collItem As Collection
            If c.Contains(name) Then
                collItem = c(name)
            Else
                collItem = New Collection
                c.Add(collItem, name)
            End If
            collItem.Add(e)
        Next
        Return c
    End Function
End Class
