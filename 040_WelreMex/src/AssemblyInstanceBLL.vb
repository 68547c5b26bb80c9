' Manages Revit assembly instances and types: it orders elements by position, finds the highest
' number used after a name prefix, renames assembly types with sequential numbers, closes gaps in
' that numbering and creates assembly views. GetMaxNumber supplies the starting point that
' RenameInstances counts on from. RenameInstances and CreateViews change the document without
' starting a transaction, so they need one opened by the caller. ReorderAssemblyType opens and
' commits its own transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper

Public Class AssemblyInstanceBLL
    Public ReadOnly doc As Document
    Public ReadOnly uiDoc As UIDocument
    Public IsSingleMode As Boolean = True
    ''' <summary>
    ''' Default prefix; the methods below take their prefix as a parameter rather than reading this
    ''' field.
    ''' </summary>
    Public Prefix As String = "部件"
    Sub New(doc As Document)
        Me.doc = doc
        Me.uiDoc = RevitDevHelper.RevitData.Revit.UIDoc
    End Sub
    ''' <summary>
    ''' Sorts by the minimum corner of each element's bounding box in the active view, comparing X,
    ''' then Y, then Z; e.g. minima (1,5,0) and (1,2,0) tie on X, so the second comes first because
    ''' 2 &lt; 5.
    ''' </summary>
    Public Function OrderElements(listElems As List(Of Element)) As List(Of KeyValuePair(Of XYZ, Element))
        Dim listV As New List(Of KeyValuePair(Of XYZ, Element))
        For Each e In listElems
            Dim v = e.BoundingBox(doc.ActiveView).Min
            Dim kv As New KeyValuePair(Of XYZ, Element)(v, e)
            listV.Add(kv)
        Next

        Dim list As List(Of KeyValuePair(Of XYZ, Element)) = listV.OrderBy(Function(kv) kv.Key.X).ThenBy(Function(kv1) kv1.Key.Y).ThenBy(Function(kv2) kv2.Key.Z).ToList
        Return list
    End Function

    ''' <summary>
    ''' Returns 0 when no assembly name starts with the prefix or none of the remainders parse as an
    ''' integer.
    ''' </summary>
    Public Function GetMaxNumber(prefix As String) As Integer
        Dim max As Integer = 0
        Dim list = (New FilteredElementCollector(doc).OfClass(GetType(AssemblyInstance))).ToList

        Dim query = list?.Where(Function(a) a.Name.StartsWith(prefix))
        If query IsNot Nothing AndAlso query.Count > 0 Then
            For Each a In query
                ' TrimStart removes any leading characters found in the prefix, not the prefix as
                ' a whole string; e.g. prefix "AB" and name "AB 012" give " 012", then "012",
                ' which parses to 12.
                Dim str_num As String = a.Name.TrimStart(prefix.ToCharArray).TrimStart()
                Dim num As Integer
                If Integer.TryParse(str_num, num) Then
                    max = Math.Max(max, num)
                End If
            Next
        End If

        Return max
    End Function
    ''' <summary>重新排序部件</summary>
    Public Sub RenameInstances(listInstances As List(Of AssemblyInstance), prefix As String, maxNumInDoc As Integer)
        ' Temporary suffix that marks types until the loop below either gives them a final name or
        ' restores the old one.
        Dim temp As String = "temp"

        Dim listIns As New List(Of AssemblyInstance)
        listIns.AddRange(listInstances)

        ' Each distinct type gets the suffix once, because instances of one type share a single
        ' type name and renaming through every instance would append it repeatedly.
        For Each assemblyInstance In listIns.GroupBy(Function(a) a.GetTypeId).Select(Function(g) g.First)
            assemblyInstance.AssemblyTypeName &= temp
        Next

        Dim listAllIns = (New FilteredElementCollector(doc).OfClass(GetType(AssemblyInstance))).ToList

        ' New numbers continue after the document's highest; e.g. maxNumInDoc 7 makes the first
        ' new name "prefix 008".
        Dim lastNum As Integer = maxNumInDoc + 1
        While listIns.Count > 0
            Dim instance As AssemblyInstance = listIns(0)
            Dim sameNameIns As AssemblyInstance() = listIns.Where(Function(e) e.GetTypeId = instance.GetTypeId).ToArray
            Dim existInstances As Element() = listAllIns.Where(Function(e) e.GetTypeId = instance.GetTypeId).ToArray
            ' When every instance of this type in the document is in the list, the type gets a
            ' fresh number; otherwise it is still used by instances outside the list, so only the
            ' temporary suffix is removed.
            If existInstances.Count <= sameNameIns.Count Then
                instance.AssemblyTypeName = prefix & " " & lastNum.ToString("000")
                lastNum += 1
            Else
                If instance.AssemblyTypeName.EndsWith(temp) Then
                    instance.AssemblyTypeName = instance.AssemblyTypeName.Substring(0, instance.AssemblyTypeName.Length - temp.Length)
                End If
            End If
            ' Removing every instance of the processed type handles each type once and ends the
            ' loop, because at least listIns(0) is removed on each pass.
            For Each e In sameNameIns
                listIns.Remove(e)
            Next
        End While


    End Sub

    ''' <summary>按编号重新排序部件类型，使之没有间号</summary>
    Public Sub ReorderAssemblyType()
        Dim list = (New FilteredElementCollector(doc).OfClass(GetType(AssemblyType))).ToElements
        If list Is Nothing OrElse list.Count <= 0 Then Return
        ' Groups types by the text before the first space, so each prefix is renumbered
        ' separately.
        Dim groups = list.GroupBy(Function(e)
                                      Dim strs As String() = e.Name.Split(" "c)
                                      Return strs(0)
                                  End Function)

        Using tran = New Transaction(doc)
            tran.Start("reorder")
            For Each g In groups
                Dim typeGroup = g
                ' Names that do not split into exactly two parts, or whose second part is not an
                ' integer, sort as 0.
                Dim typesOrder = typeGroup.OrderBy(Function(e)
                                                       Dim strs As String() = e.Name.Split(" "c)
                                                       Dim num = 0
                                                       If strs.Length = 2 Then Integer.TryParse(strs.Last, num)
                                                       Return num
                                                   End Function)

                Dim newNum As Integer = 0

                For Each t In typesOrder
                    Dim strs As String() = t.Name.Split(" "c)
                    Dim num = 0
                    If strs.Length = 2 Then Integer.TryParse(strs.Last, num)
                    ' Unnumbered types keep their names; the rest are renumbered from 1 in
                    ' ascending order, e.g. "P 003", "P 007", "P 010" become "P 001", "P 002", "P
                    ' 003".
                    If num <= 0 Then Continue For
                    newNum += 1
                    t.Name = strs(0) & " " & newNum.ToString("000")
                Next
            Next

            tran.Commit()
        End Using
    End Sub

    Public Sub CreateViews(listAssembly As List(Of AssemblyInstance))
        Dim instanceGroup As IEnumerable(Of IGrouping(Of ElementId, AssemblyInstance)) = listAssembly.GroupBy(Function(a) a.GetTypeId)
        ' Collects all assembly views so that types which already have one are skipped.
        Dim listViews = (New FilteredElementCollector(doc).OfClass(GetType(View))).Where(Function(a) DirectCast(a, View).IsAssemblyView).Select(Function(v As View) v).ToList

        For Each g In instanceGroup
            Dim groupElement = g
            Dim v As View = Nothing
            Try
                ' A view counts for this group when its assembly instance has the same type as the
                ' group key.
                v = listViews.FirstOrDefault(Function(s)
                                                 Dim assembly As Element = doc.GetElement(DirectCast(s, View).AssociatedAssemblyInstanceId)
                                                 Return assembly.GetTypeId = groupElement.Key
                                             End Function)
                If v Is Nothing Then
                    Dim views As New List(Of View)
                    ' Views are created from the group's first instance, giving each type one 3D
                    ' orthographic view and nine detail sections.
                    views.Add(AssemblyViewUtils.Create3DOrthographic(doc, groupElement.ElementAtOrDefault(0).Id))
                    views.Add(AssemblyViewUtils.CreateDetailSection(doc, groupElement.ElementAtOrDefault(0).Id, AssemblyDetailViewOrientation.ElevationBottom))
                    views.Add(AssemblyViewUtils.CreateDetailSection(doc, groupElement.ElementAtOrDefault(0).Id, AssemblyDetailViewOrientation.ElevationLeft))
                    views.Add(AssemblyViewUtils.CreateDetailSection(doc, groupElement.ElementAtOrDefault(0).Id, AssemblyDetailViewOrientation.HorizontalDetail))
                    views.Add(AssemblyViewUtils.CreateDetailSection(doc, groupElement.ElementAtOrDefault(0).Id, AssemblyDetailViewOrientation.ElevationFront))
                    views.Add(AssemblyViewUtils.CreateDetailSection(doc, groupElement.ElementAtOrDefault(0).Id, AssemblyDetailViewOrientation.DetailSectionB))
                    views.Add(AssemblyViewUtils.CreateDetailSection(doc, groupElement.ElementAtOrDefault(0).Id, AssemblyDetailViewOrientation.ElevationBack))
                    views.Add(AssemblyViewUtils.CreateDetailSection(doc, groupElement.ElementAtOrDefault(0).Id, AssemblyDetailViewOrientation.DetailSectionA))
                    views.Add(AssemblyViewUtils.CreateDetailSection(doc, groupElement.ElementAtOrDefault(0).Id, AssemblyDetailViewOrientation.ElevationRight))
                    views.Add(AssemblyViewUtils.CreateDetailSection(doc, groupElement.ElementAtOrDefault(0).Id, AssemblyDetailViewOrientation.ElevationTop))

                    For Each view In views
                        view.DetailLevel = ViewDetailLevel.Coarse
                    Next
                End If
            Catch ex As Exception
                TaskDialog.Show("提示", ex.Message)
                Continue For
            End Try
        Next
    End Sub
End Class
