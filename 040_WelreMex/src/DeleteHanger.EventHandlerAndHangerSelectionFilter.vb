' Deletes hanger parts from the active Revit model in one of two modes, chosen through
' NewDeleteHangerMode before the external event is raised. In hanger mode the user picks hangers
' through HangerSelectionFilter. Each picked hanger is queued, along with matching parts returned
' by RevitClass.GetElementByInteserct. In pipeline mode the user picks pipes, ducts or cable
' trays, and solid-intersection probes around each curve collect matching parts;
' GetIntersertElement then widens the search recursively from each part found. All collected ids
' are removed together in one transaction. The doc field is set at the start of Execute and read
' by GetIntersertElement, so that method depends on Execute having run first.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports RevitDevHelper
Imports RevitLibIxreVik
Imports RevitGeometryLib

''' <summary>
''' Runs as an external-event callback, so its model edits happen in Revit's API context. The caller
''' must set NewDeleteHangerMode beforehand; any value other than Hanger or Pipeline makes Execute
''' pick and delete nothing.
''' </summary>
Public Class DeleteHangerEventHandler
    Implements IExternalEventHandler
    '删除支吊架、或者管线
    Public NewDeleteHangerMode As DeleteHangerMode
    Public NewForm As DeleteHangerForm
    Dim doc As Document

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Try
            doc = app.ActiveUIDocument.Document
            Dim ListDeleteEleId As New List(Of ElementId)
            ' Created for both modes but started only after all picking and searching, so the
            ' transaction wraps just the single Delete call.
            Dim tran As New Transaction(doc, "Delete")
            If NewDeleteHangerMode = DeleteHangerMode.Hanger Then
                '选择图元后将夹杂的支架、立管、卡箍、支撑、管卡、圈梁等删除
                '卡箍（物料类别名称 管道附件 "吊架").
                '支撑（物料类别名称 结构柱).
                '立管（物料类别名称 线管设备 "吊架")
                '卡箍（物料类别名称 线管设备）名称为管卡
                Dim filter = New HangerSelectionFilter
                ' Only elements accepted by HangerSelectionFilter can be picked. Pressing Esc
                ' makes PickObjects throw, and the outer Catch turns that into a silent return.
                Dim hes As IList(Of Reference) = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, filter, "请选择要删除的支吊架")


                For Each Eepick As Reference In hes
                    Dim DeleteHangerEle As Element = doc.GetElement(Eepick.ElementId)
                    '将自己放到删除队列中
                    If (Not ListDeleteEleId.Contains(Eepick.ElementId)) Then
                        ListDeleteEleId.Add(Eepick.ElementId)
                    End If

                    Dim Elements = New List(Of Element)
                    ' Fills Elements with elements found by RevitClass.GetElementByInteserct for
                    ' this hanger. Each one is then tested against the same category-and-name rule
                    ' that HangerSelectionFilter applies.
                    RevitClass.GetElementByInteserct(doc, DeleteHangerEle, Elements)
                    For Each ItemEle In Elements
                        If (Not ListDeleteEleId.Contains(ItemEle.Id)) Then
                            ' An element whose name contains 吊架 is skipped unless it is the picked
                            ' hanger itself. As a result, a different hanger is never added just
                            ' because it turned up next to this one.
                            If (ItemEle.Name.Contains("吊架")) Then
                                '吊架的名称里包含“吊架”的需要排除和“吊架本省”的对比，只要不一样才需要排除
                                If (ItemEle.Id.IntegerValue <> Eepick.ElementId.IntegerValue) Then
                                    Continue For
                                End If
                            End If
                            '物料类别名称 管道附件 "吊架"
                            If ((ItemEle.Category.Id.IntegerValue = -2001140) Or (ItemEle.Category.Id.IntegerValue = -2000151)) Then
                                If (ItemEle.Name.Contains("吊架") Or ItemEle.Name.Contains("支架") Or ItemEle.Name.Contains("支撑") Or ItemEle.Name.Contains("卡箍") Or ItemEle.Name.Contains("管卡")) Or ItemEle.Name.Contains("垫木") Then
                                    ListDeleteEleId.Add(ItemEle.Id)
                                Else
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If

                        End If
                    Next
                Next
                ' Every queued id is deleted in one call. If it throws, the rollback leaves the
                ' model as it was and the error text is shown in a dialog.
                Try
                    tran.Start()
                    '开始删除
                    doc.Delete(ListDeleteEleId)
                    tran.Commit()
                Catch ex As Exception
                    tran.RollBack()
                    TaskDialog.Show("Delete", "删除失败：" & ex.Message)
                End Try
            ElseIf NewDeleteHangerMode = DeleteHangerMode.Pipeline Then
                ' Pipeline mode: SelectFilter limits picks to Pipe, Duct and CableTray elements.
                Dim filter = New SelectFilter(New List(Of Type) From {GetType(Pipe), GetType(Duct), GetType(CableTray)})

                Dim hes As IList(Of Reference) = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, filter, "请选择要删除支吊架的管线")
                For Each item As Reference In hes
                    Dim DeleteHangerEleGeum As Element = doc.GetElement(item.ElementId)
                    ' Each solid of the picked curve serves as a probe volume; hanger parts are
                    ' found by asking which model elements intersect it.
                    Dim ListDirectionPoint As Solid() = GeometryGraphy.GetSolids(DeleteHangerEleGeum)
                    For Each item1 As Solid In ListDirectionPoint
                        Dim move As New XYZ(1, 1, -1)
                        Dim element As Element
                        Dim filter1 As ElementFilter
                        Dim Elids As List(Of ElementId)
                        ' Shifts the probe by 25 / 304.8 feet, which is 25 mm in Revit's internal
                        ' units, along +X, +Y and −Z. Every point therefore moves about 0.082 ft
                        ' on each axis, so parts sitting just beside or below the curve still
                        ' intersect the probe.
                        Dim transform3 As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(move * 25 / 304.8)
                        item1 = SolidUtils.CreateTransformed(item1, transform3)
                        ' An unfiltered collector with ElementIntersectsSolidFilter returns every
                        ' document element whose geometry meets the shifted solid. The category
                        ' and name checks below then narrow that set down.
                        filter1 = New Autodesk.Revit.DB.ElementIntersectsSolidFilter(item1)
                        Elids = New Autodesk.Revit.DB.FilteredElementCollector(doc).WherePasses(filter1).ToElementIds().ToList
                        For Each item2 As ElementId In Elids
                            element = doc.GetElement(item2)
                            '物料类别名称 管道附件 "吊架"
                            If ((element.Category.Id.IntegerValue = -2001140) Or (element.Category.Id.IntegerValue = -2000151)) Then
                                If (element.Name.Contains("吊架") Or element.Name.Contains("支架") Or element.Name.Contains("支撑") Or element.Name.Contains("卡箍") Or element.Name.Contains("管卡")) Or element.Name.Contains("垫木") Then
                                    ' Skipping a part that is already queued keeps ids unique and
                                    ' also stops GetIntersertElement from expanding the same part
                                    ' twice.
                                    If ListDeleteEleId.Contains(item2) Then
                                        Continue For
                                    End If
                                    ListDeleteEleId.Add(item2)
                                    ' Extends the search from this part to further matching parts
                                    ' touching it, so connected pieces below the curve are
                                    ' collected as well.
                                    GetIntersertElement(element, ListDeleteEleId)
                                Else
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If
                        Next


                        ' This shift is applied to the already shifted solid, so it moves the
                        ' probe back to the curve's original position. The second search therefore
                        ' covers the unshifted geometry.
                        move = New XYZ(-1, -1, 1)
                        Dim transform4 As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(move * 25 / 304.8)
                        item1 = SolidUtils.CreateTransformed(item1, transform4)
                        filter1 = New Autodesk.Revit.DB.ElementIntersectsSolidFilter(item1)
                        Elids = New Autodesk.Revit.DB.FilteredElementCollector(doc).WherePasses(filter1).ToElementIds().ToList
                        For Each item3 As ElementId In Elids
                            Dim element1 As Element = doc.GetElement(item3)
                            '物料类别名称 管道附件 "吊架"
                            If ((element1.Category.Id.IntegerValue = -2001140) Or (element1.Category.Id.IntegerValue = -2000151)) Then
                                If (element1.Name.Contains("吊架") Or element1.Name.Contains("支架") Or element1.Name.Contains("支撑") Or element1.Name.Contains("卡箍") Or element1.Name.Contains("管卡")) Or element1.Name.Contains("垫木") Then
                                    If ListDeleteEleId.Contains(item3) Then
                                        Continue For
                                    End If
                                    ListDeleteEleId.Add(item3)
                                    GetIntersertElement(element1, ListDeleteEleId)
                                Else
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If
                        Next
                    Next
                Next
                ' Same single-transaction deletion as hanger mode, covering parts collected from
                ' all picked curves.
                Try
                    tran.Start()
                    '开始删除
                    doc.Delete(ListDeleteEleId)
                    tran.Commit()
                Catch ex As Exception
                    tran.RollBack()
                    TaskDialog.Show("Delete", "删除失败：" & ex.Message)
                End Try

            End If

        Catch ex As Exception
            ' Exceptions raised outside the inner Try blocks end the handler without a message.
            ' Since every model change sits inside those inner blocks, no transaction has been
            ' started at this point.
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Adds to ListDeleteEleId every matching part whose geometry meets DeleteEle's solids, then
    ''' repeats from each newly added part. The recursion ends because a part already in the list is
    ''' never expanded again.
    ''' </summary>
    Private Sub GetIntersertElement(DeleteEle As Element, ByRef ListDeleteEleId As List(Of ElementId))
        Dim ListDirectionPoint As Solid() = GeometryGraphy.GetSolids(DeleteEle)
        If ListDirectionPoint Is Nothing Then
            Return
        End If
        Dim ListEleId As New List(Of ElementId)
        For Each item1 As Solid In ListDirectionPoint
            Dim move As New XYZ(0, 0, -1)
            Dim filter1 As ElementFilter
            Dim Elids As List(Of ElementId)
            ' First probe: the part's solid moved 1 mm (1 / 304.8 ft) straight down.
            Dim transform3 As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(move * 1 / 304.8)
            item1 = SolidUtils.CreateTransformed(item1, transform3)
            filter1 = New Autodesk.Revit.DB.ElementIntersectsSolidFilter(item1)
            Elids = New Autodesk.Revit.DB.FilteredElementCollector(doc).WherePasses(filter1).ToElementIds().ToList
            ListEleId.AddRange(Elids)

            ' Moving the already lowered solid up by 1 mm returns it to the part's original
            ' position, so the second probe uses the unshifted geometry.
            move = New XYZ(0, 0, 1)
            Dim transform4 As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(move * 1 / 304.8)
            item1 = SolidUtils.CreateTransformed(item1, transform4)
            filter1 = New Autodesk.Revit.DB.ElementIntersectsSolidFilter(item1)
            Elids = New Autodesk.Revit.DB.FilteredElementCollector(doc).WherePasses(filter1).ToElementIds().ToList
            ListEleId.AddRange(Elids)
        Next
        ' Both probes for all solids can return the same ids, so duplicates are removed first. If
        ' DeleteEle itself appears, it was already queued by the caller and is skipped by the
        ' Contains check.
        Dim listData = ListEleId.Distinct.ToList
        For Each item2 In listData
            Dim element As Element = doc.GetElement(item2)
            '物料类别名称 管道附件 "吊架"
            If ((element.Category.Id.IntegerValue = -2001140) Or (element.Category.Id.IntegerValue = -2000151)) Then
                If (element.Name.Contains("吊架") Or element.Name.Contains("支架") Or element.Name.Contains("支撑") Or element.Name.Contains("卡箍") Or element.Name.Contains("管卡")) Or element.Name.Contains("垫木") Then
                    If ListDeleteEleId.Contains(element.Id) Then
                        Continue For
                    End If
                    ListDeleteEleId.Add(element.Id)
                    GetIntersertElement(element, ListDeleteEleId)
                Else
                    Continue For
                End If
            Else
                Continue For
            End If
        Next

    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Delete"
    End Function
End Class

''' <summary>
''' Selection filter for hanger parts. It accepts an element only when it has a category, that
''' category id is one of the two fixed values, and its name contains one of the six listed
''' fragments. The same rule is repeated inline in DeleteHangerEventHandler.
''' </summary>
Public Class HangerSelectionFilter
    Implements ISelectionFilter

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' Elements without a category are rejected before Category.Id is read.
        If (elem.Category Is Nothing) Then Return False
        '物料类别名称 管道附件 "吊架"
        If ((elem.Category.Id.IntegerValue = -2001140) Or (elem.Category.Id.IntegerValue = -2000151)) Then
            If (elem.Name.Contains("吊架") Or elem.Name.Contains("支架") Or elem.Name.Contains("支撑") Or elem.Name.Contains("卡箍") Or elem.Name.Contains("管卡")) Or elem.Name.Contains("垫木") Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returning False rejects sub-element references, so only whole elements can be picked with
    ''' ObjectType.Element.
    ''' </summary>
    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference

        Return False
    End Function
End Class
