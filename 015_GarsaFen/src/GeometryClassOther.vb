' Classifies Revit elements and collects model groups for a level. IsZQ and IsBase are shared
' predicates that first test an element's class, then test either a text parameter value or the
' element's category. The two GetGroup overloads pick the plan view generated by the level and
' briefly switch it into reveal-hidden mode inside a sub-transaction. They then collect groups
' from that view and roll the change back.
Imports Autodesk.Revit.DB

Public Class GeometryClassOther
    ''' <summary>
    ''' 是否为砖墙
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsZQ(ByVal doc As Document, ByVal elem As Element) As Boolean
        If TypeOf elem Is Wall Then
            Dim wall_buildmethod As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(elem, doc, "构件类型")
            ' A wall with no value, or an empty one, counts as a match. A wall whose value is any
            ' other text not in the list below returns False.
            If wall_buildmethod Is Nothing OrElse wall_buildmethod = "" Then
                Return True
            Else
                Dim buildmethod_list As New List(Of String)
                buildmethod_list.Add("砌体内墙")
                buildmethod_list.Add("砌体外墙")
                buildmethod_list.Add("砖基础")
                If buildmethod_list.Contains(wall_buildmethod) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' 是否为基础
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsBase(ByVal doc As Document, ByVal elem As Element) As Boolean
        If TypeOf elem Is FamilyInstance OrElse TypeOf elem Is Floor OrElse TypeOf elem Is WallFoundation Then
            ' The category id becomes its integer text, and the enum member added below is
            ' implicitly converted to its numeric text, so the two compare as the same category
            ' number.
            Dim elem_category As String = elem.Category.Id.ToString
            Dim base_category_list As New List(Of String)
            base_category_list.Add(BuiltInCategory.OST_StructuralFoundation)
            If base_category_list.Contains(elem_category) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 获取所有组
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetGroup(ByVal doc As Document, ByVal level As Level, ByVal ClassName As String) As List(Of Group)
        Dim ViewPs As List(Of ViewPlan) = RevitLibIxreVik.RevitFloorClass.GetFloorViewPs(doc)
        Dim ViewP As ViewPlan = Nothing
        ' If several plan views share the level, the last one wins. If none does, an empty
        ' list is returned.
        For Each vp As ViewPlan In ViewPs
            If vp.GenLevel.Id = level.Id Then
                ViewP = vp
            End If
        Next
        If ViewP Is Nothing Then
            Return New List(Of Group)
        End If
        ' A SubTransaction can only start inside an already open transaction, so callers must hold
        ' one.
        Dim SubT As New SubTransaction(doc)
        SubT.Start()
        ViewP.EnableRevealHiddenMode()
        ' ToElements fills the list before the rollback, so the returned groups survive after the
        ' view change is undone.
        Dim elems As IList(Of Element) = New FilteredElementCollector(doc, ViewP.Id).OfClass(GetType(Group)).ToElements
        SubT.RollBack()
        Return elems.Cast(Of Group).ToList()
    End Function

    ''' <summary>
    ''' 获取所有组
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetGroup(ByVal doc As Document, ByVal level As Level, ByVal pt As XYZ, ByVal tolerance As Double, ByVal ClassName As String) As List(Of Group)
        Dim ViewPs As List(Of ViewPlan) = RevitLibIxreVik.RevitFloorClass.GetFloorViewPs(doc)
        Dim ViewP As ViewPlan = Nothing
        ' View selection and the empty result when no plan matches the level work as in the
        ' overload above.
        For Each vp As ViewPlan In ViewPs
            If vp.GenLevel.Id = level.Id Then
                ViewP = vp
            End If
        Next
        If ViewP Is Nothing Then
            Return New List(Of Group)
        End If
        ' Keeps only groups whose bounding box contains pt within the given tolerance.
        Dim ff As New BoundingBoxContainsPointFilter(pt, tolerance)
        Dim SubT As New SubTransaction(doc)
        SubT.Start()
        ViewP.EnableRevealHiddenMode()
        Dim elems As IList(Of Element) = New FilteredElementCollector(doc, ViewP.Id).OfClass(GetType(Group)).WherePasses(ff).ToElements
        SubT.RollBack()
        Return elems.Cast(Of Group).ToList()
    End Function

End Class
