' Applies pending sheet edits from a DevExpress grid to the Revit document when the external event
' fires. Execute has two modes. If any sheets are queued for deletion, it removes their grid rows
' and deletes them. Otherwise it applies queued viewport removals through RemoveViewFromSheet,
' then walks the grid's SheetProperty rows: it updates existing sheets through NeedChange and
' builds missing ones through CreatenewSheet. CreatenewSheet may redirect a row to a sheet that
' already hosts one of its views, places a title block that ChangeDirection may rotate, and then
' lays out viewports and schedules in a row. The caller must set the public fields doc,
' CreateSheet, PicHost, listDeleSheet and listRemove before raising the event.
Imports System.Collections.Generic
Imports System.Linq

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GraphicsMathLib
Imports ProjectXmlAndImge

Imports System.Windows.Forms
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports RevitGeometryLib
Imports RevitLibIxreVik.ElementModify
Imports System.Collections

''' <summary>
''' Two fixed lists of drawing-type labels, grouped by discipline: structural in the first,
''' architectural in the second.
''' </summary>
Public Class Profession
    Public Structurep As List(Of String) = New List(Of String) From {"基础梁图", "柱墙图", "梁图", "板图", "底板图", "结构平面", "独立基础图"}
    Public Arcticturep As List(Of String) = New List(Of String) From {"楼层平面", "建筑平面图", "楼梯平面图", "天花板平面", "建筑立面", "建筑立面", "立面图", "建筑剖面",
                                                                   "楼梯剖图", "详图", "图例", "明细表"}
End Class

Partial Public Class ViewEventHandler
    Implements IExternalEventHandler

    Public doc As Document
    Public uidoc As UIDocument
    Public CreateSheet As CreateSheet
    ''' <summary>
    ''' When True, a successful rebuild closes the CreateSheet form; otherwise the grid is reloaded
    ''' with a fresh list.
    ''' </summary>
    Public close As Boolean = False
    Public PicHost As GridControl '图片控件
    ''' <summary>
    ''' A non-empty list makes Execute perform only the deletion branch and skip the rebuild
    ''' entirely.
    ''' </summary>
    Public listDeleSheet As List(Of CreateSheet.SheetProperty) = New List(Of CreateSheet.SheetProperty)
    ''' <summary>
    ''' Keyed by sheet name; each value holds ids of views whose viewports are removed from sheets
    ''' with that name.
    ''' </summary>
    Public listRemove As Dictionary(Of String, List(Of ElementId)) = New Dictionary(Of String, List(Of ElementId))

    ''' <summary>
    ''' Runs in Revit's API context when the external event is raised. If any sheets are queued
    ''' for deletion, it only deletes them. Otherwise it applies the queued viewport removals
    ''' and rebuilds every sheet from the grid. An exception rolls back the open transaction and shows its message.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        ' One Transaction object is reused: once per deleted sheet, once around the whole rebuild,
        ' and once more at the end. Each use is committed before it is started again.
        Dim tr As Transaction = New Transaction(doc, "view")
        Try
            If listDeleSheet.Count > 0 Then
                ' Negative handles are group rows in a GridView; unselecting them keeps
                ' DeleteSelectedRows limited to data rows.
                Dim intArr() As Integer = CreateSheet.GvwCompentPic.GetSelectedRows
                For Each i In intArr
                    If i < 0 Then
                        CreateSheet.GvwCompentPic.UnselectRow(i)
                    End If
                Next
                CreateSheet.GvwCompentPic.DeleteSelectedRows()
                CreateSheet.PicHost.RefreshDataSource()
                ' Reselects the row that holds focus after the deletion, so the grid keeps a
                ' selection.
                CreateSheet.GvwCompentPic.SelectRow(CreateSheet.GvwCompentPic.GetRowHandle(CreateSheet.GvwCompentPic.GetFocusedDataSourceRowIndex()))
                For Each sheet As CreateSheet.SheetProperty In listDeleSheet
                    If sheet.sheetId Is Nothing Then
                        Continue For
                    End If
                    Dim sheetId As ElementId = sheet.sheetId
                    ' Revit cannot delete the active view, so the UI first switches to another
                    ' ViewPlan.
                    If sheetId = (doc.ActiveView).Id Then
                        Dim viewI As Autodesk.Revit.DB.View = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).Where(Function(x) x.Id <> sheetId).FirstOrDefault()
                        app.ActiveUIDocument.ActiveView = viewI
                    End If
                    ' Each deletion commits on its own, so sheets already deleted stay deleted if
                    ' a later one throws.
                    tr.Start()
                    doc.Delete(sheetId)
                    tr.Commit()
                Next
                listDeleSheet.Clear()
            Else
                '移除视图
                tr.Start()
                ' The removals share the rebuild's transaction, so a later exception rolls them
                ' back together with the rebuild.
                For Each key As String In listRemove.Keys

                    For Each eleid As ElementId In listRemove.Item(key)
                        RemoveViewFromSheet(key, eleid, doc)


                    Next

                Next
                '图框
                Dim famList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).
                OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements

                Dim eletypeList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements


                Dim viewSheetList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements
                Dim floorViewTypes As IList(Of Element) = (New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.View))).Where(Function(e) TypeOf e IsNot ViewSheet).ToList()

                '标题栏
                Dim FamTitle As List(Of Element) = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements

                ' If no matching viewport type exists, eletypeId stays Nothing and new viewports
                ' keep their default type.
                Dim eletypeId As ElementId = Nothing
                For Each etype As Element In eletypeList
                    If etype.Name = "无标题" AndAlso CType(etype, ElementType).FamilyName = "视口" Then
                        eletypeId = etype.Id
                        Exit For
                    End If
                Next
                '修改图纸编号
                Dim tempSheet As String = "临时"
                Dim tindex As Integer = 0

                ' Sheet numbers must be unique, so every sheet is first renumbered 临时0, 临时1 and so
                ' on. A grid row can then take any number, including one that another sheet held
                ' before.
                For Each sheet As ViewSheet In viewSheetList
                    sheet.SheetNumber = tempSheet & CStr(tindex)
                    tindex += 1
                Next

                For Each sheetP As CreateSheet.SheetProperty In PicHost.DataSource
                    If Not sheetP.sheetId Is Nothing Then
                        Dim sheetN As ViewSheet = Nothing
                        ' The loop does not exit early, so the last match wins; with no match,
                        ' NeedChange receives Nothing.
                        For Each view As ViewSheet In viewSheetList
                            If view.Id = sheetP.sheetId Then
                                sheetN = view
                            End If
                        Next
                        ' An exception from NeedChange is caught per row, so one failing sheet
                        ' does not stop the remaining rows.
                        Try
                            NeedChange(sheetN, sheetP, floorViewTypes, FamTitle, eletypeId)
                        Catch ex As Exception

                        End Try

                    Else
                        CreatenewSheet(sheetP, famList, eletypeId, floorViewTypes, viewSheetList)
                    End If


                Next
                CreateSheet.listRemove.Clear()
                If close Then
                    CreateSheet.Close()
                Else
                    ' The grid is reloaded from a new list that SetData fills from the document
                    ' after the changes.
                    Dim listNow = New List(Of CreateSheet.SheetProperty)

                    Dim noe As CreateSheet = New CreateSheet
                    noe.SetData(listNow, doc)
                    PicHost.DataSource = listNow

                End If
                tr.Commit()
                MsgBox("生成成功", vbOKOnly + vbInformation, "提示")
            End If
            ' After either branch, the first FamilySymbol is duplicated under its name plus "1"
            ' and the copy is deleted in a separate transaction. With no family symbols, allFa(0)
            ' throws and the catch block reports it.
            tr.Start()
            Dim allFa As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).ToElements
            Dim newType = CType(allFa(0), FamilySymbol).Duplicate(allFa(0).Name & "1")
            doc.Delete(newType.Id)
            tr.Commit()
        Catch ex As Exception
            ' Rollback happens only while a transaction is open; in the deletion branch the
            ' earlier ones are already committed.
            If tr.GetStatus() = TransactionStatus.Started Then
                tr.RollBack()
            End If
            MsgBox(ex.Message, vbOKOnly + vbExclamation, "提示")
        End Try

    End Sub
    ''' <summary>
    ''' Deletes every viewport on the sheet, then every ScheduleSheetInstance owned by the element
    ''' with sheetP.sheetId.
    ''' </summary>
    Private Sub RemoveOldView(viewSheet As ViewSheet, sheetP As CreateSheet.SheetProperty, doc As Document)

        For Each vportId As ElementId In viewSheet.GetAllViewports()
            viewSheet.DeleteViewport(CType(doc.GetElement(vportId), Viewport))

        Next
        Dim sche As ICollection(Of ElementId) = New FilteredElementCollector(doc, sheetP.sheetId).OfClass(GetType(ScheduleSheetInstance)).Select(
                Function(e) e.Id).ToList()
        doc.Delete(sche)
    End Sub
    ''' <summary>
    ''' "竖向" with a horizontal hand orientation rotates the title block +90° about an axis through
    ''' pt along the sheet's view direction. "横向" with a vertical orientation rotates it −90°. Any
    ''' other combination, or a Nothing direction, leaves it unchanged.
    ''' </summary>
    Private Sub ChangeDirection(pt As XYZ, titleNa As FamilyInstance, sheetP As CreateSheet.SheetProperty, viewSheet As ViewSheet)
        If sheetP.direction Is Nothing Then
            Return
        End If
        If sheetP.direction = "竖向" And (GridClass.IsSameXYZPt(titleNa.HandOrientation, New XYZ(1, 0, 0)) OrElse
            GridClass.IsSameXYZPt(titleNa.HandOrientation, New XYZ(-1, 0, 0))) Then
            Dim ax As Line = Line.CreateBound(pt, pt + viewSheet.ViewDirection)
            ElementTransformUtils.RotateElement(doc, titleNa.Id, ax, Math.PI / 2)
        ElseIf sheetP.direction = "横向" And (GridClass.IsSameXYZPt(titleNa.HandOrientation, New XYZ(0, 1, 0)) OrElse
            GridClass.IsSameXYZPt(titleNa.HandOrientation, New XYZ(0, -1, 0))) Then
            Dim ax As Line = Line.CreateBound(pt, pt + viewSheet.ViewDirection)
            ElementTransformUtils.RotateElement(doc, titleNa.Id, ax, -Math.PI / 2)
        End If

    End Sub
    ''' <summary>
    ''' Builds the sheet for a grid row that has no sheetId. The title block symbol is found by its
    ''' display name, and the row's views are placed left to right from the title block's centre.
    ''' </summary>
    Private Sub CreatenewSheet(sheetP As CreateSheet.SheetProperty, listEle As List(Of Element), eletypeId As ElementId, floorViewTypes As IList(Of Element), viewSheetList As List(Of Element))
        Dim FaSe As FamilySymbol = Nothing
        Dim listFaIn As New List(Of FamilyInstance)
        ' The display name is "Family : Type", or just the name when family and type names are
        ' equal; the first symbol whose display name equals sheetP.title is used.
        For Each ele As Element In listEle
            Dim sym As FamilySymbol = CType(ele, FamilySymbol)
            Dim str1 As String = ele.Name
            Dim str2 As String = sym.FamilyName
            Dim titleN As String = ""
            If str1 = str2 Then
                titleN = str1
            Else
                titleN = str2 & " : " & str1
            End If
            If titleN = sheetP.title Then
                FaSe = sym
                Exit For
            End If
        Next
        ' The sheet is created without a title block; one is added later only if FaSe was found.
        Dim viewSheet As ViewSheet = Autodesk.Revit.DB.ViewSheet.Create(doc, ElementId.InvalidElementId)
        Dim createdSheet As ViewSheet = viewSheet

        Dim listPicId As List(Of ElementId) = New List(Of ElementId)
        ' listPicId refers to the row's own ViewId list, so the RemoveAt calls below shrink
        ' sheetP.ViewId itself.
        listPicId = sheetP.ViewId

        For Each sheetI As Element In viewSheetList
            Dim sheetView As ViewSheet = CType(sheetI, ViewSheet)
            ' Iterating backwards keeps RemoveAt from shifting unvisited indices. A view other
            ' than a schedule or legend can sit on only one sheet, so its existing sheet becomes
            ' the target and the view is dropped from the list.
            For index = listPicId.Count - 1 To 0 Step -1
                If sheetView.GetAllPlacedViews().Contains(listPicId(index)) AndAlso CType(doc.GetElement(listPicId(index)), Autodesk.Revit.DB.View).ViewType <> ViewType.Schedule AndAlso CType(doc.GetElement(listPicId(index)), Autodesk.Revit.DB.View).ViewType <> ViewType.Legend Then

                    viewSheet = sheetView
                    listPicId.RemoveAt(index)

                End If
            Next
        Next


        ' When redirected, the blank new sheet is deleted and the existing sheet is renamed and
        ' renumbered instead; no title block is added to it.
        If viewSheet.Id <> createdSheet.Id Then
            doc.Delete(createdSheet.Id)
        End If
        viewSheet.Name = sheetP.sheetName
        viewSheet.SheetNumber = sheetP.sheetNumber
        Dim titlePt As XYZ = New XYZ(0, 0, 0)
        Dim titPtt As XYZ = New XYZ(0, 0, 0)
        If Not FaSe Is Nothing AndAlso viewSheet.Id = createdSheet.Id Then
            If Not FaSe.IsActive Then
                FaSe.Activate()
            End If
            listFaIn.Add(doc.Create.NewFamilyInstance(titlePt, FaSe, viewSheet))
            Dim bbtitle As BoundingBoxXYZ = listFaIn(0).get_BoundingBox(viewSheet)
            If Not bbtitle Is Nothing Then
                ' Centre of the title block's bounding box; it stays at the origin when no box is
                ' returned.
                titPtt = (bbtitle.Max + bbtitle.Min) / 2
            End If
            ChangeDirection(titPtt, listFaIn(0), sheetP, viewSheet)
        End If
        Dim width As Double = 0
        ' Each item is offset along X by its index, with the same Y and Z. For example, i = 0
        ' lands at titPtt.X − 0.3773 and i = 2 at titPtt.X − 0.3773 + 200/304.8 ≈ titPtt.X +
        ' 0.2789.
        For i As Integer = 0 To listPicId.Count - 1
            If TypeOf (doc.GetElement(listPicId(i))) Is ViewSchedule Then
                Dim schedule0 As ScheduleSheetInstance = ScheduleSheetInstance.Create(doc, viewSheet.Id, listPicId(i), New XYZ(titPtt.X - 0.37729658792650916 + 100 * i / 304.8, titPtt.Y, titPtt.Z))
            Else
                ' Views that Revit refuses for this sheet are skipped without a message.
                If Not Viewport.CanAddViewToSheet(doc, viewSheet.Id, listPicId(i)) Then
                    Continue For
                End If
                Dim vport As Element = Viewport.Create(doc, viewSheet.Id, listPicId(i), New XYZ(titPtt.X - 0.37729658792650916 + 100 * i / 304.8, titPtt.Y, titPtt.Z))
                If Not eletypeId Is Nothing Then
                    vport.ChangeTypeId(eletypeId)
                End If
            End If

        Next
    End Sub
    '外部事件支持方法
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' Revit uses this string to identify the handler.
        Return "name"
    End Function
    ''' <summary>
    ''' Finds every sheet whose Name equals sheetName. On each one it deletes the first viewport
    ''' whose "视图名称" parameter equals the view's Name, so at most one viewport per matching sheet is
    ''' removed.
    ''' </summary>
    Public Shared Sub RemoveViewFromSheet(sheetName As String, eleid As Autodesk.Revit.DB.ElementId, doc As Autodesk.Revit.DB.Document)
        Dim lvNa As String = doc.GetElement(eleid).Name
        Dim listSheet As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements()
        For Each sheet As ViewSheet In listSheet
            If sheet.Name <> sheetName Then
                Continue For
            End If
            Dim listPort As List(Of ElementId) = sheet.GetAllViewports()
            For Each viewId As ElementId In listPort
                Dim port As Viewport = doc.GetElement(viewId)
                Dim viewNa As String = port.GetParameters("视图名称")(0).AsString
                If lvNa <> viewNa Then
                    Continue For
                End If
                sheet.DeleteViewport(port)
                Exit For
            Next
        Next
    End Sub

End Class
