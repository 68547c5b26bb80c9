' Records each element's current graphic overrides in a view at construction, then recolors those
' elements with a solid fill and line color, and can put the recorded overrides back for all
' elements or for one. The constructor must run before any recoloring so that the dictionary keeps
' the pre-change baseline that both Reset overloads rely on.
Imports Autodesk.Revit.DB
Imports RevitDevHelper.VesionHelper


''' <summary>
''' 元素视图设置
''' </summary>
Public Class ElementViewSettingBLL
    Dim doc As Document
    Dim _view As View
    Dim _listElemIds As New List(Of ElementId)
    Dim _dicOriginSettings As New Dictionary(Of ElementId, OverrideGraphicSettings)
    ''' <summary>
    ''' 元素内置视图设置
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listElemIds"></param>
    ''' <param name="view"></param>
    Sub New(ByVal doc As Document, ByVal listElemIds As List(Of ElementId), ByVal view As View)
        Me.doc = doc
        _listElemIds = listElemIds
        _view = view
        InitData()
    End Sub
    Private Sub InitData()
        For Each itemEId In _listElemIds
            ' Dictionary.Add throws if the input list holds the same id twice.
            _dicOriginSettings.Add(itemEId, _view.GetElementOverrides(itemEId))
        Next
    End Sub

    Public Sub ApplyNewSetting(ByVal color As Color, Optional ByVal isOnlyApplyToLine As Boolean = False)
        For Each item In _dicOriginSettings
            ' Builds on the view's current overrides rather than the stored originals, so other
            ' override settings already on the element are kept.
            Dim settingN As New OverrideGraphicSettings(_view.GetElementOverrides(item.Key))
            ' Takes the first solid fill pattern found; if the document has none, the patterns are
            ' left as they are but the colors are still set.
            Dim fillFill As Element = (New FilteredElementCollector(doc).
                               OfClass(GetType(FillPatternElement))).
                               FirstOrDefault(Function(e As FillPatternElement) e.GetFillPattern.IsSolidFill)
            If Not fillFill Is Nothing Then
                '表面填充
                settingN.SetProjectionFillPatternIdEx(doc, fillFill.Id)
                '截面填充
                settingN.SetCutFillPatternIdEx(doc, fillFill.Id)
            End If
            ' With isOnlyApplyToLine True, only line colors change, while the solid pattern above
            ' is still applied.
            If Not isOnlyApplyToLine Then
                '填充颜色
                settingN.SetProjectionFillColorEx(doc, color)
                settingN.SetCutFillColorEx(doc, color)
            End If

            '线样式
            settingN.SetProjectionLineColor(color)
            settingN.SetCutLineColor(color)
            _view.SetElementOverrides(item.Key, settingN)
        Next
    End Sub
    Public Sub Reset()
        For Each item In _dicOriginSettings
            _view.SetElementOverrides(item.Key, item.Value)
        Next
    End Sub
    Public Sub Reset(elementId As ElementId)
        ' FirstOrDefault on a dictionary yields a default pair whose Key is Nothing when no id
        ' matches, so unknown ids do nothing.
        Dim hasItem = _dicOriginSettings.FirstOrDefault(Function(i) i.Key.IntegerValue = elementId.IntegerValue)
        If hasItem.Key IsNot Nothing Then
            Dim origionSetting As OverrideGraphicSettings = _dicOriginSettings(hasItem.Key)
            _view.SetElementOverrides(elementId, origionSetting)
        End If

    End Sub
End Class
