' Lists the electrical, piping and duct systems and the parameter and selection filters of one
' Revit document, and turns a chosen filter into the element ids it covers. Each list method
' builds a new FilteredElementCollector on the stored document, narrows it with OfClass and casts
' the results to the return type. A parameter filter is resolved by combining its categories with
' its element rules in one collector query. A selection filter just hands back its stored ids.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI

''' <summary>
''' 元素过滤类，提供具体的功能实现
''' </summary>
''' <remarks></remarks>
Public Class ElementsFilterBLL
    ''' <summary>
    ''' Document that every collector in this class queries; it is set once in the constructor.
    ''' </summary>
    Private doc As Document
    Public Sub New(ByVal doc As Document)
        Me.doc = doc
    End Sub

    ''' <summary>
    ''' 获取所有系统中的电气系统
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElecSystemElements() As List(Of MEPSystem)
        Dim elemCollector As New FilteredElementCollector(doc)
        elemCollector = elemCollector.OfClass(GetType(Electrical.ElectricalSystem))
        ' OfClass has already limited the collector to ElectricalSystem, which derives from
        ' MEPSystem, so each cast succeeds; the piping and duct methods rely on the same pattern.
        Dim eleLst = elemCollector.Select(Function(e) CType(e, MEPSystem)).ToList
        Return eleLst
    End Function

    ''' <summary>
    ''' 获取所有系统中的管道系统
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPipingSystemElements() As List(Of MEPSystem)
        Dim elemCollector As New FilteredElementCollector(doc)
        elemCollector = elemCollector.OfClass(GetType(Plumbing.PipingSystem))
        Dim eleLst = elemCollector.Select(Function(e) CType(e, MEPSystem)).ToList
        Return eleLst
    End Function

    ''' <summary>
    ''' 获取所有系统中的风管系统
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDuctSystemElements() As List(Of MEPSystem)
        Dim elemCollector As New FilteredElementCollector(doc)
        elemCollector = elemCollector.OfClass(GetType(Mechanical.MechanicalSystem))
        Dim eleLst = elemCollector.Select(Function(e) CType(e, MEPSystem)).ToList
        Return eleLst
    End Function

    ''' <summary>
    ''' 获取所有参数过滤器
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetParameterFilterElements() As List(Of ParameterFilterElement)
        Dim elemCollector As New FilteredElementCollector(doc)
        elemCollector = elemCollector.OfClass(GetType(ParameterFilterElement))
        Dim eleLst = elemCollector.Select(Function(e) CType(e, ParameterFilterElement)).ToList
        Return eleLst
    End Function


    ''' <summary>
    ''' 获取所有选择集过滤器
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectionFilterElements() As List(Of SelectionFilterElement)
        Dim elemCollector As New FilteredElementCollector(doc)
        elemCollector = elemCollector.OfClass(GetType(SelectionFilterElement))
        Dim eleLst = elemCollector.Select(Function(e) CType(e, SelectionFilterElement)).ToList
        Return eleLst
    End Function
    ''' <summary>
    ''' 获取过滤器参数下所有符合条件的元素
    ''' </summary>
    ''' <param name="parameterFilter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElementsByParamterFilter(ByVal parameterFilter As ParameterFilterElement) As List(Of ElementId)
        Dim catIdColl As ICollection(Of ElementId) = parameterFilter.GetCategories()
        Dim elemFilter As ElementFilter = RevitDevHelper.VesionHelper.GetElementFilterEx(parameterFilter)
        Dim eleIdList As New List(Of ElementId)
        ' An empty list is returned when the filter has no categories or no element filter was
        ' obtained, so the query never runs with a missing condition.
        If catIdColl IsNot Nothing AndAlso elemFilter IsNot Nothing AndAlso catIdColl.Count > 0 Then
            Dim filterList As New List(Of ElementFilter)

            ' 遍历catIdColl集合中的所有项，如果catIdColl集合中有多个元素，则用多个Or分割
            For Each catId As ElementId In catIdColl
                Dim catFilter As New ElementCategoryFilter(catId)
                filterList.Add(catFilter)
            Next
            ' The category filters are ORed so an element in any one category qualifies; for
            ' example, a filter on pipes and ducts matches pipes or ducts.
            Dim cateFilterOR As New LogicalOrFilter(filterList)

            ' Chained WherePasses calls are ANDed, so an element must be in one of the categories
            ' and also pass the filter's rules; WhereElementIsNotElementType drops types so only
            ' instances are returned.
            eleIdList = New FilteredElementCollector(doc).WherePasses(cateFilterOR).WherePasses(elemFilter).WhereElementIsNotElementType().ToElementIds.ToList
        End If
        Return eleIdList
    End Function

    ''' <summary>
    ''' 获取选择集过滤器下所有元素
    ''' </summary>
    ''' <param name="selectionFilter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetElementsBySelectionFilter(ByVal selectionFilter As SelectionFilterElement) As List(Of ElementId)
        ' Returns the ids stored explicitly in the selection filter, without any category or
        ' element type check.
        Dim eleIdLst As List(Of ElementId) = selectionFilter.GetElementIds.ToList
        Return eleIdLst
    End Function

End Class
