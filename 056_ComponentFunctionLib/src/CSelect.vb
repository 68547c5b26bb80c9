' Each class here is a Revit ISelectionFilter that limits an interactive pick to elements passing
' its AllowElement test. The tests check the category id, the .NET element type, the family name,
' or the value that RevitLibIxreVik.RevitDBOClass.GetPropertyValue returns for the property named
' 构件类型. Every AllowReference returns True, so any reference on an element that passes AllowElement
' is accepted. Some filters read Shared fields (FilDoc, SelectNames), the public rule array, or
' PubModule.doc. The caller must set these before the pick starts, because AllowElement reads them
' on each call. Most tests check Category for Nothing first, because Category.Id cannot be read on
' an element with no category.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Exceptions
Imports System.Collections.Generic
Imports FuncIxreVik

Public Class StructuralFoundationSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Accepts only FamilyInstance elements in the structural foundation category, so
    ''' WallFoundation and Floor elements of that same category fail the type test.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If elem.Category Is Nothing Then
            Return False
        ElseIf TypeOf elem Is FamilyInstance AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class FoundationBeamSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' No type test is made, so every element in the structural framing category passes, whatever
    ''' its class.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If elem.Category Is Nothing Then
            Return False
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class StripFoundationSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Only WallFoundation elements in the structural foundation category pass, so family-instance
    ''' foundations in that category are refused.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If elem.Category Is Nothing Then
            Return False
        ElseIf TypeOf elem Is Autodesk.Revit.DB.WallFoundation AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class FondationSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' AndAlso binds tighter than OrElse, so the condition has four alternatives: a WallFoundation
    ''' in the foundation category, any structural framing element, a FamilyInstance in the
    ''' foundation category, or a Floor in the foundation category. For example, a Floor in the
    ''' ordinary floors category fails all four, while a Floor in the foundation category passes the
    ''' last one.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If elem.Category Is Nothing Then
            Return False
        ElseIf TypeOf elem Is Autodesk.Revit.DB.WallFoundation AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation OrElse
            elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming OrElse (TypeOf elem Is FamilyInstance AndAlso
            elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation) OrElse (TypeOf elem Is Floor AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation) Then

            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class RoofSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Only FootPrintRoof passes, so other roof classes are refused. Category is never read, so no
    ''' Nothing check is needed.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If TypeOf elem Is FootPrintRoof Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class



Public Class OpeningSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Accepts doors, windows, and rectangular straight and arc wall openings. The Try/Catch turns
    ''' any exception raised during the test into a refusal instead of letting it escape into the
    ''' pick.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        Try
            If elem.Category Is Nothing Then
                Return False
            ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows OrElse
                elem.Category.Id.IntegerValue = BuiltInCategory.OST_SWallRectOpening OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_ArcWallRectOpening Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class OpeningSelectFilter1
    Implements ISelectionFilter
    ''' <summary>
    ''' Same test as OpeningSelectFilter but without the doors category. A door returns False here
    ''' and True there.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        Try
            If elem.Category Is Nothing Then
                Return False
            ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_SWallRectOpening OrElse
                elem.Category.Id.IntegerValue = BuiltInCategory.OST_ArcWallRectOpening Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class


''楼梯扶手的选择
Public Class StairsRailingSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Accepts only elements in the stairs railing category, and treats any exception as a refusal.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        Try
            If elem.Category Is Nothing Then
                Return False
            ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_StairsRailing Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class


Public Class StreerLampSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' The element's type is looked up by id in PubModule.doc, so that field must hold the document
    ''' being picked in. Only a FamilySymbol type whose Family is present can lead to True.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        Try
            If elem.Category Is Nothing Then
                Return False
            Else
                ' When no type element is found for the id, the check on the next line refuses the
                ' element.
                Dim eletype = PubModule.doc.GetElement(elem.GetTypeId)
                If eletype Is Nothing Then
                    Return False
                End If
                ' Types that are not FamilySymbol skip this block and reach the final Return
                ' False.
                If TypeOf eletype Is FamilySymbol Then
                    Dim ftype = TryCast(eletype, FamilySymbol)
                    If ftype.Family Is Nothing Then
                        Return False
                    End If
                    Dim fam = ftype.Family
                    ' Both conditions must hold. A generic model whose family name contains 路灯
                    ' passes, but a family with that name in another category fails. The substring
                    ' test is case-sensitive.
                    If elem.Category.Id.IntegerValue = BuiltInCategory.OST_GenericModel AndAlso fam.Name.Contains("路灯") Then
                        Return True
                    Else
                        Return False
                    End If
                End If
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class


Public Class AxeSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Accepts only elements in the grids category.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If elem.Category Is Nothing Then
            Return False
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Grids Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class


Public Class TJSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Inverse test: only Rebar is refused, so every other element passes, including elements with
    ''' no category.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If TypeOf elem Is Autodesk.Revit.DB.Structure.Rebar Then
            Return False
        Else
            Return True
        End If

    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class ModelCurveSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Accepts ModelCurve and its subclasses. Curves that do not derive from ModelCurve, such as
    ''' detail curves, are refused.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If TypeOf elem Is ModelCurve Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class LDMSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Shared by all instances and passed to GetPropertyValue on each call, so it must be assigned
    ''' before the pick starts.
    ''' </summary>
    Public Shared FilDoc As Document
    ''' <summary>
    ''' Accepts an element only when the returned value equals 楼地面 as a whole string. No category
    ''' test is made, so any element carrying that value passes.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", FilDoc) = "楼地面" Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class LDMQJSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Shared like LDMSelectFilter.FilDoc but is a separate field, so each class needs its own
    ''' assignment.
    ''' </summary>
    Public Shared FilDoc As Document
    ''' <summary>
    ''' The comparison matches whole strings, so an element valued 楼地面 passes LDMSelectFilter but
    ''' not this filter, and one valued 楼地面起卷 passes only this one.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", FilDoc) = "楼地面起卷" Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class ClassNameSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Only Wall instances pass, whatever their category or type.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If TypeOf elem Is Wall Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class


Public Class ClassNameOrTypeSelectFilter
    Implements ISelectionFilter
    Public Shared FilDoc As Document
    ''' <summary>
    ''' Read first on every call, so it must be assigned before picking.
    ''' </summary>
    Public Shared SelectNames As List(Of String)
    ''' <summary>
    ''' Two routes lead to True. For example, with SelectNames = {"X"}, a floor whose property value
    ''' is X passes the first branch, and a wall valued Y still passes the second. The property
    ''' lookup runs for every element, including those with no category.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If SelectNames.Contains(RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", FilDoc)) Then
            Return True
        ElseIf (elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) OrElse TypeOf elem Is Wall Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
''''选择梁族或者墙体
Public Class ClassNameOrTypeSelectFilter2
    Implements ISelectionFilter
    ''' <summary>
    ''' Keywords that switch on the beam and wall tests below. The array must be assigned before
    ''' picking, since AllowElement calls Contains on it first.
    ''' </summary>
    Public rule() As String
    ''' <summary>
    ''' elem.Category is read only when rule has the keyword and the element has a category.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If rule.Contains("梁族") AndAlso elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
            Return True
        End If
        ' With rule = {"梁族"} a wall returns False here while a framing element returned True
        ' above. Both keywords must be present to accept both kinds.
        If rule.Contains("墙族") And TypeOf elem Is Wall Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

'选择 '"梁族", "墙族", "独立基础(桩承台)"
Public Class ClassNameOrTypeSelectFilter3
    Implements ISelectionFilter
    ''' <summary>
    ''' Same keyword array as in ClassNameOrTypeSelectFilter2, with a third keyword for foundations.
    ''' It must be assigned before picking.
    ''' </summary>
    Public rule() As String
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If rule.Contains("梁族") AndAlso elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
            Return True
        End If
        If rule.Contains("墙族") And TypeOf elem Is Wall Then
            Return True
        End If
        ' Any element in the structural foundation category passes once the keyword is present,
        ' including WallFoundation and Floor elements, not only family instances.
        If rule.Contains("独立基础(桩承台)") AndAlso elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            Return True
        End If

        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

'''' 选择板
Public Class TPSelectFilter
    Implements ISelectionFilter
    Public Shared FilDoc As Document
    ''' <summary>
    ''' Accepts any Floor instance with no category test, so floors in the structural foundation
    ''' category pass too.
    ''' </summary>
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element
        If TypeOf elem Is Floor Then
            Return True
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

Public Class ZhuangSelectFilter
    Implements ISelectionFilter
    ''' <summary>
    ''' Passed to GetPropertyValue, so it must be set before picking.
    ''' </summary>
    Public Shared FilDoc As Document
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Validate element

        If elem.Category Is Nothing Then
            Return False
        End If
        ' The category is tested first, so GetPropertyValue is called only for structural
        ' foundation elements.
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            ' Exact membership test of the returned value against these four literals. A
            ' foundation valued 沉管灌注桩 returns True. A foundation with any other value, or a
            ' non-foundation element with one of these values, returns False.
            Dim names As String() = {"预制桩", "冲(钻)孔灌注桩", "沉管灌注桩", "人工挖孔灌注桩"}
            If names.Contains(RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", FilDoc)) Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Function AllowReference(ByVal refe As Reference, ByVal point As XYZ) As Boolean _
             Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
