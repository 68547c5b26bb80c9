' Collects plan views whose view family type has a fixed name, leaving out one view by name, and
' returns them ordered by their level's elevation, lowest first.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class Viewer

    Public Shared Function GetFloorViews(doc As Document) As List(Of ViewPlan)
        Dim FloorViews As New List(Of ViewPlan)
        Dim levelList As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).OfCategory(BuiltInCategory.OST_Views)
        Dim itor As FilteredElementIterator = levelList.GetElementIterator
        itor.Reset()
        Dim viewPlanCurr As ViewPlan = Nothing
        Do While (itor.MoveNext())

            viewPlanCurr = TryCast(itor.Current, ViewPlan)
            Dim planType As ViewFamilyType = TryCast(doc.GetElement(viewPlanCurr.GetTypeId), ViewFamilyType)
            ' Views whose type does not resolve to a ViewFamilyType are skipped.
            If Not (planType Is Nothing) AndAlso (planType.Name = "楼层平面") AndAlso (viewPlanCurr.Name <> "标高 1") Then
                '添加
                FloorViews.Add(viewPlanCurr)


            End If
        Loop


        ' Insertion sort by level elevation: only a strictly lower elevation inserts before an
        ' entry, so equal elevations keep collection order. Elevations 3, 0, 3 give 0, 3, 3.
        Dim sortList As New List(Of ViewPlan)
        Dim i As Integer = 0
        For Each vp As ViewPlan In FloorViews

            If i = 0 Then
                sortList.Add(vp)
                i += 1

            Else
                Dim j As Integer = 0
                For Each svp As ViewPlan In sortList
                    If vp.GenLevel.Elevation < svp.GenLevel.Elevation Then
                        ' Leaving the loop right after changing sortList keeps its enumerator from
                        ' advancing over the modified list.
                        sortList.Insert(j, vp)
                        Exit For
                    Else

                        ' Reaching the last entry without a higher elevation appends to the end.
                        If j = sortList.Count - 1 Then
                            sortList.Add(vp)
                            Exit For
                        End If

                    End If
                    j += 1
                Next
                i += 1

            End If

        Next


        Return sortList


    End Function
End Class
