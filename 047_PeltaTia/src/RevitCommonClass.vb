Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Exceptions
Public Class RevitCommonClass
    ''' <summary>
    ''' 选择的构件id列表 
    ''' </summary>
    Public Shared Function GetSelectElemIds(ByVal uiDoc As UIDocument) As List(Of ElementId)
        Dim elemIds As New List(Of ElementId)
        Dim ids As ICollection(Of ElementId) = uiDoc.Selection.GetElementIds()
        Return ids
    End Function

    ''' <summary>
    ''' 获取用户选择的构件
    ''' </summary>
    Public Shared Function GetSelectElems(ByVal uiDoc As UIDocument) As List(Of Element)
        Dim elems As New List(Of Element)

        ' Gives one entry per selected id, in the order the selection returns them.
        Dim list As List(Of ElementId) = GetSelectElemIds(uiDoc)
        For Each id As ElementId In list
            Dim elem As Element = uiDoc.Document.GetElement(id)
            elems.Add(elem)
        Next

        Return elems
    End Function

    ''' <summary>
    ''' 设置选择构件
    ''' </summary>
    ''' <param name="ids">构件ids集合</param>
    Public Shared Sub SetSelectElements(ByVal uiApp As UIApplication, ByVal ids As ICollection(Of ElementId))
        Dim sel As Selection = uiApp.ActiveUIDocument.Selection

        ' The view is zoomed to the elements before they become the selection.
        uiApp.ActiveUIDocument.ShowElements(ids)

        sel.SetElementIds(ids)
    End Sub

    ''' <summary>
    ''' 设置选择构件
    ''' </summary>
    ''' <param name="ids">构件ids集合</param>
    Public Shared Sub SetSelectElements(ByVal uiApp As UIApplication, ByVal ids As ICollection(Of Element))
        Dim sel As Selection = uiApp.ActiveUIDocument.Selection
        Dim selIds As ICollection(Of ElementId) = New List(Of ElementId)

        For Each e As Element In ids
            selIds.Add(e.Id)
        Next

        uiApp.ActiveUIDocument.ShowElements(selIds)
        sel.SetElementIds(selIds)
    End Sub

    ''' <summary>
    ''' 根据整数int ids设置选择构件
    ''' </summary>
    ''' <param name="ids">自定id：int ids</param>
    Public Shared Sub SetSelectElementIds(ByVal uiApp As UIApplication, ByVal ids As ICollection(Of Integer))
        Dim sel As Selection = uiApp.ActiveUIDocument.Selection
        Dim selIds As ICollection(Of ElementId) = New List(Of ElementId)
        Dim id As ElementId = Nothing
        For Each e As Integer In ids
            ' Each integer is taken as a raw element id value of the active document.
            id = New ElementId(e)
            selIds.Add(id)
        Next

        uiApp.ActiveUIDocument.ShowElements(selIds)
        sel.SetElementIds(selIds)
    End Sub

    ''' <summary>
    ''' 根据整数int ids设置选择构件
    ''' </summary>
    ''' <param name="ids">自定id：int ids</param>
    Public Shared Sub SetSelectElementIds(ByVal uiApp As UIApplication, ByVal ids As List(Of Integer))
        Dim sel As Selection = uiApp.ActiveUIDocument.Selection
        Dim selIds As ICollection(Of ElementId) = New List(Of ElementId)
        Dim id As ElementId = Nothing
        For Each e As Integer In ids
            id = New ElementId(e)
            selIds.Add(id)
        Next

        uiApp.ActiveUIDocument.ShowElements(selIds)
        sel.SetElementIds(selIds)
    End Sub

    ''' <summary>
    ''' 获取构件指定参数名称的参数（暂时根据参数名称搜寻）
    ''' </summary>
    Public Shared Function GetElemParameter(ByVal elem As Element, ByVal paramName As String) As Parameter
        Return elem.LookupParameter(paramName)
    End Function

    ''' <summary>
    ''' 将构件居中显示在窗口
    ''' </summary>
    ''' <param name="elem">构件</param>
    ''' <param name="Range">偏移量 默认单位米</param>
    Public Shared Sub CenterInView(ByVal uiDoc As UIDocument, ByVal elem As Element, Optional ByVal Range As Double = 5)
        Dim elemIds As New List(Of ElementId)
        elemIds.Add(elem.Id)
        uiDoc.Selection.GetElementIds().Clear()
        uiDoc.Selection.SetElementIds(elemIds)

        Dim doc As Document = uiDoc.Document
        Dim activeView As UIView = uiDoc.GetOpenUIViews().First(Function(v) v.ViewId.Equals(doc.ActiveView.Id))
        ' Range is added in Revit internal length units with no conversion, equally on all three
        ' axes.
        Dim offset As New XYZ(Range, Range, Range)
        ' The element must have a bounding box in the active view; otherwise box is Nothing and
        ' the next line fails.
        Dim box As BoundingBoxXYZ = elem.BoundingBox(doc.ActiveView)

        ' With Range 5, a box from (0,0,0) to (10,4,3) grows to (-5,-5,-5) to (15,9,8).
        box.Min -= offset
        box.Max += offset

        activeView.ZoomAndCenterRectangle(box.Min, box.Max)

    End Sub

    ''' <summary>
    ''' 将构件居中显示在窗口
    ''' </summary>
    ''' <param name="pt">点</param>
    ''' <param name="Range">偏移量 默认单位米</param>
    Public Shared Sub CenterInView(ByVal uiDoc As UIDocument, ByVal pt As XYZ, Optional ByVal Range As Double = 5)
        Dim doc As Document = uiDoc.Document
        Dim activeView As UIView = uiDoc.GetOpenUIViews().First(Function(v) v.ViewId.Equals(doc.ActiveView.Id))
        Dim offset As New XYZ(Range, Range, Range)
        Dim box As New BoundingBoxXYZ

        box.Min = pt - offset
        ' This builds a cube with side 2×Range around pt. For example, pt (10,20,0) with Range 5
        ' gives (5,15,-5) to (15,25,5).
        box.Max = pt + offset

        activeView.ZoomAndCenterRectangle(box.Min, box.Max)

    End Sub

    ''' <summary>
    ''' 弹窗选择2D还是3D平面
    ''' </summary>
    ''' <returns>是否2D楼层平面</returns>
    Public Shared Function ViewPlane2D(ByVal uiDoc As UIDocument) As Boolean
        Dim doc As Document = uiDoc.Document
        Dim activeView As UIView = uiDoc.GetOpenUIViews()(0)
        Dim isplan As Boolean = False
        ' When the active view is already a plan view, no form is shown and False is returned.
        ' Otherwise the result comes only from the form's IsOpenBtn.
        Dim view = TryCast(uiDoc.ActiveView, ViewPlan)

        If view Is Nothing Then
            ' 选择当前视图不是2D平面视图
            Dim fm As New FloorForm(uiDoc.Application)
            Dim rst = fm.ShowDialog()

            isplan = fm.IsOpenBtn
        End If

        Return isplan
    End Function

    ''' <summary>
    ''' 获取族的族类型列表
    ''' </summary>
    ''' <param name="fm">族</param>
    ''' <returns>族类型列表</returns>
    Public Shared Function GetFamilySymbols(ByVal fm As Family) As List(Of Element)
        Dim symbolList As New List(Of Element)

        Dim ids As IEnumerator(Of ElementId) = Nothing
        Try
            ' The order follows GetFamilySymbolIds. The enumerator is disposed in Finally even if
            ' GetElement throws.
            ids = fm.GetFamilySymbolIds().GetEnumerator()
            While ids.MoveNext
                Dim id As ElementId = ids.Current
                Dim ele As Element = fm.Document.GetElement(id)

                symbolList.Add(ele)
            End While
        Finally
            If ids IsNot Nothing Then
                ids.Dispose()
            End If
        End Try

        Return symbolList
    End Function

    ''' <summary>
    ''' 获取族的族类型id列表
    ''' </summary>
    ''' <param name="fm">族</param>
    ''' <returns>族类型列表</returns>
    Public Shared Function GetFamilySymbolIds(ByVal fm As Family) As List(Of ElementId)
        Dim symbolList As New List(Of ElementId)

        Dim ids As IEnumerator(Of ElementId) = Nothing
        Try
            ids = fm.GetFamilySymbolIds().GetEnumerator()
            While ids.MoveNext
                Dim id As ElementId = ids.Current

                symbolList.Add(id)
            End While
        Finally
            If ids IsNot Nothing Then
                ids.Dispose()
            End If
        End Try

        Return symbolList
    End Function

    ''' <summary>
    ''' 禁止撤销对话框或者警告的弹窗
    ''' </summary>
    ''' <param name="transaction">transaction</param>
    ''' <param name="doc">doc文档</param>
    ''' <param name="isDescribe">是否显示详情，true为显示，false为禁止显示（默认）</param>
    Public Shared Function ProhibitShowErrorOrWarning(ByVal transaction As Transaction, ByVal doc As Document, Optional ByVal isDescribe As Boolean = False) As FailureProcessorBaseObject

        Dim options As FailureHandlingOptions = transaction.GetFailureHandlingOptions()
        Dim processor As FailureProcessorBaseObject
        If isDescribe Then
            ' isDescribe chooses which preprocessor is installed. It is returned so the caller
            ' keeps a reference to it.
            processor = New FailureProcessorComplexObject
        Else
            processor = New FailureProcessorSimplenessObject
        End If

        options.SetFailuresPreprocessor(processor)

        ' active the transaction rollback  
        options.SetClearAfterRollback(True)

        ' The edited options take effect only once they are set back on the transaction.
        transaction.SetFailureHandlingOptions(options)

        Return processor
    End Function

End Class
