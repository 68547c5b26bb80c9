' Two Revit commands that each build a named 3D view and switch the user to it. GJLCSWClass takes
' its settings from an LCSWForm dialog, hides the chosen node types, cuts the view between two
' heights and can change the display style. GJQYXSClass works from the current selection: it
' frames the selected non-rebar elements in a padded section box, hides most other elements inside
' that box and shows the rebar there as solid. The private GJXS sub repeats the GJQYXSClass steps
' for a given id list but opens no transaction of its own.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports RevitLibIxreVik

Imports System.Windows.Forms

<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class GJLCSWClass
    Implements IExternalCommand
    ''' <summary>
    ''' These are filled from the command data at the start of each Execute call, and m_activeDoc is
    ''' the document that every later query and transaction uses.
    ''' </summary>
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Private m_activeDoc As Document = Nothing
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' form.
        Dim formCreate = New LCSWForm()
        ' When GeometryClass.IsFromOpen returns true for the new form, the command stops before
        ' the form is initialised or shown.
        If GeometryClass.IsFromOpen(formCreate) = True Then
            Return Result.Cancelled
        End If

        formCreate.Init(m_activeDoc)

        ' Any dialog result other than OK, including closing the window, cancels the command
        ' without creating a view.
        If formCreate.ShowDialog <> DialogResult.OK Then
            Return Result.Cancelled
        End If


        ' create view 3d
        Dim partView As View3D = Part3DViewClass.Create3DView(m_activeDoc, formCreate.m_View3DName, False)
        If partView Is Nothing Then
            Return Result.Cancelled
        End If

        ' hide components
        ' hide nodes
        Dim hideElemIds = New List(Of ElementId)
        ' Each node name adds the ids that GetElementIdByClassName finds in the view. The node
        ' named "钢筋" also adds every Rebar in the whole document, not only those in the view.
        For Each m_hide In formCreate.m_HideNodes
            hideElemIds.AddRange(m_activeDoc.GetElementIdByClassName(m_hide, partView))

            If m_hide = "钢筋" Then
                hideElemIds.AddRange(New FilteredElementCollector(m_activeDoc).OfClass(GetType([Structure].Rebar)).ToElementIds)
            End If
        Next

        ' cut view by height and set bounding box.
        Part3DViewClass.SetBox(m_activeDoc, partView, hideElemIds, formCreate.m_DownZ, formCreate.m_UpZ, formCreate.m_bShowBox)


        commandData.Application.ActiveUIDocument.ActiveView = partView

        ' display style.
        If formCreate.m_DisplayStyle <> 0 Then
            Dim tran As New Transaction(m_activeDoc, "Other")
            tran.Start()
            partView.DisplayStyle = formCreate.m_DisplayStyle

            ' For hidden-line or shaded styles, the detail level is raised to Fine and each Rebar
            ' collected in this view is set solid and unobscured.
            If formCreate.m_DisplayStyle = DisplayStyle.HLR OrElse formCreate.m_DisplayStyle = DisplayStyle.Shading Then
                partView.DetailLevel = ViewDetailLevel.Fine
                Dim rebarList = New FilteredElementCollector(m_activeDoc, partView.Id).OfClass(GetType([Structure].Rebar)).ToElements
                For Each rebarElem In rebarList
                    CType(rebarElem, [Structure].Rebar).SetSolidInView(partView, True)
                    CType(rebarElem, [Structure].Rebar).SetUnobscuredInView(partView, True)
                Next
            End If

            tran.Commit()
        End If

        Return Result.Succeeded
    End Function

End Class
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class GJQYXSClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Private m_activeDoc As Document = Nothing

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' An empty selection shows a message and cancels before any view is created or changed.
        Dim ids = RevitVersionClass.GetSelectElemIds(commandData.Application.ActiveUIDocument)
        If ids.Count = 0 Then
            MsgBox("未选中任何构件！", MsgBoxStyle.OkOnly, "提示：")
            Return Result.Cancelled
        End If

        ' 1.
        ' 获取选中构件，获取视图。
        Dim partView As View3D = Part3DViewClass.Create3DView(m_activeDoc, "区域三维_钢筋", True) ' -20190811：增加分大小写判断
        If partView Is Nothing OrElse ids.Count = 0 Then
            Return Result.Cancelled
        End If

        Dim shadowBox = New BoundingBoxXYZ()
        Dim selElemIds = New List(Of ElementId)
        Dim bFirst As Boolean = True
        ' Rebar ids are skipped entirely. Every other id is kept in selElemIds so it stays
        ' visible, but it only widens shadowBox if it has a bounding box in the view. If no kept
        ' element has one, bFirst stays True and the command cancels below.
        For Each id In ids
            Dim curElem As Element = m_activeDoc.GetElement(id)
            If TypeOf curElem Is [Structure].Rebar Then
                Continue For
            Else
                selElemIds.Add(id)
                Dim curBox As BoundingBoxXYZ = curElem.BoundingBox(partView)
                If curBox Is Nothing Then
                    Continue For
                Else
                    If bFirst = True Then
                        shadowBox = curBox
                        bFirst = False
                    Else
                        shadowBox = GeometryClass.GetNewBoundingBox(shadowBox, curBox)
                    End If
                End If
            End If
        Next

        If selElemIds Is Nothing OrElse selElemIds.Count = 0 OrElse bFirst Then Return Result.Cancelled
        '-----------2019.7.1 修改-
        ' boundingBox增加边距
        Dim offSet = New XYZ(3, 3, 3)
        ' The box is padded by 3 on each axis. For example, Min (0,0,0) and Max (10,10,10) become
        ' (-3,-3,-3) and (13,13,13), so nearby elements, and rebar in particular, are caught by
        ' the filters.
        shadowBox.Min -= offSet
        shadowBox.Max += offSet

        ' shadowBox add offest
        Dim filter1 = New BoundingBoxIntersectsFilter(New Outline(shadowBox.Min, shadowBox.Max))
        Dim filter2 = New BoundingBoxIsInsideFilter(New Outline(shadowBox.Min, shadowBox.Max))

        ' Elements whose boxes cross the padded outline, or lie fully inside it, both qualify. The
        ' selected ids are excluded so they are never hidden.
        Dim filterLogic = New LogicalOrFilter(filter1, filter2)

        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_activeDoc, partView.Id).WherePasses(filterLogic).Excluding(selElemIds)
        '-------------2019.7.1 修改------
        Dim elemIds = collector.ToElementIds

        ' bugID:5380:钢筋选中情况下，进入等显模型视图后，平面图的钢筋也被隐藏了。
        Dim isHideFloorRebar As Boolean = False
        Dim needExcludeIds = New List(Of ElementId)
        ' Rebar in the padded box whose host is one of the selected elements is taken out of the
        ' hide list. Other rebar in the box is still hidden. Finding any rebar at all keeps the
        ' padding on the section box later.
        Dim rebatIds = New FilteredElementCollector(m_activeDoc, partView.Id).WherePasses(filterLogic).OfClass(GetType([Structure].Rebar)).ToElementIds
        If rebatIds.Count > 0 Then
            isHideFloorRebar = True
            For Each rebarId In rebatIds
                Dim curRebar = TryCast(m_activeDoc.GetElement(rebarId), [Structure].Rebar)
                If curRebar Is Nothing Then
                    Continue For
                Else
                    If selElemIds.Contains(curRebar.GetHostId) = True Then
                        needExcludeIds.Add(rebarId)
                    End If
                End If
            Next
        End If
        If needExcludeIds.Count <> 0 Then
            ' Excluding narrows the same collector, so each re-read of elemIds keeps the selection
            ' and any exclusions already applied.
            elemIds = collector.Excluding(needExcludeIds).ToElementIds()
        End If

        ' Groups and model-group category elements are left out of the hide list.
        Dim groupFilter = New ElementClassFilter(GetType(Group))
        Dim modelFilter = New ElementCategoryFilter(BuiltInCategory.OST_IOSModelGroups)
        filterLogic = New LogicalOrFilter(groupFilter, modelFilter)
        Dim excludeElemIds1 = New FilteredElementCollector(m_activeDoc, partView.Id).WherePasses(filterLogic).ToElementIds
        If excludeElemIds1.Count <> 0 Then
            elemIds = collector.Excluding(excludeElemIds1).ToElementIds
        End If

        Dim hidElemIds As List(Of ElementId) = New List(Of ElementId)

        For Each id In elemIds
            Dim curElem = m_activeDoc.GetElement(id)

            ' Only elements that the view reports as hideable are passed to
            ' RevitClass.HideElements.
            If curElem.CanBeHidden(partView) Then
                hidElemIds.Add(id)
            End If
        Next

        Dim trans As New Transaction(m_activeDoc, "Part3DView")
        trans.Start()
        ' A nonzero count converts to True, so HideElements is only called when there is something
        ' to hide.
        If hidElemIds.Count Then
            RevitClass.HideElements(m_activeDoc, partView, hidElemIds)
        End If

        ' With no rebar in the box, the 3-unit padding is removed again and the section box fits
        ' the selection's combined box exactly.
        If isHideFloorRebar = False Then
            shadowBox.Min += offSet
            shadowBox.Max -= offSet
        End If
        '-----------.

        partView.Parameter(BuiltInParameter.VIEWER_BOUND_ACTIVE_FAR).[Set](1)
        ' Far clipping is switched on through its parameter before the section box is applied. All
        ' of these view edits depend on the transaction started above.
        partView.SetSectionBox(shadowBox)

        ' 2.
        partView.DisplayStyle = DisplayStyle.Shading
        partView.DetailLevel = ViewDetailLevel.Fine
        ' Every rebar id found in the padded box is set solid and unobscured, including those
        ' hidden earlier, so hosted rebar stands out in the shaded view.
        For Each id In rebatIds
            Dim curRebar As [Structure].Rebar = m_activeDoc.GetElement(id)
            curRebar.SetSolidInView(partView, True)
            curRebar.SetUnobscuredInView(partView, True)
        Next

        ' 钢筋有着色和遮罩的替代，即更改为实体还是显示线图.
        trans.Commit()
        ' The view becomes active only after the commit, so it opens with the hiding and section
        ' box already applied.
        commandData.Application.ActiveUIDocument.ActiveView = partView

        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' The steps match GJQYXSClass.Execute, but they run on the objects list that is passed in. No
    ''' transaction is opened here, so the hide, parameter and view edits need one already open by
    ''' the caller.
    ''' </summary>
    Private Sub GJXS(m_uiapp As UIApplication, m_activeDoc As Document, objects As List(Of ElementId))
        ' 获取选中构件，获取视图。
        Dim partView As View3D = Part3DViewClass.Create3DView(m_activeDoc, "区域三维_钢筋", True) ' -20190811：增加分大小写判断
        ' An empty list or a missing view ends the sub with nothing changed.
        If partView Is Nothing OrElse objects.Count = 0 Then
            Return
        End If

        Dim shadowBox = New BoundingBoxXYZ()

        Dim selElemIds = New List(Of ElementId)
        Dim bFirst As Boolean = True
        For Each id In objects
            Dim curElem As Element = m_activeDoc.GetElement(id)
            If TypeOf curElem Is [Structure].Rebar Then
                Continue For
            Else
                selElemIds.Add(id)
                Dim curBox As BoundingBoxXYZ = curElem.BoundingBox(partView)
                If curBox Is Nothing Then
                    Continue For
                Else
                    If bFirst = True Then
                        shadowBox = curBox
                        bFirst = False
                    Else
                        shadowBox = GeometryClass.GetNewBoundingBox(shadowBox, curBox)
                    End If
                End If
            End If
        Next

        ' If no non-rebar element gave a bounding box, the sub returns before any element is
        ' hidden.
        If selElemIds Is Nothing OrElse selElemIds.Count = 0 OrElse bFirst Then Return
        '-----------2019.9.6 修改-
        ' boundingBox增加边距
        Dim offSet = New XYZ(3, 3, 3)
        shadowBox.Min -= offSet
        shadowBox.Max += offSet

        ' shadowBox add offest
        Dim filter1 = New BoundingBoxIntersectsFilter(New Outline(shadowBox.Min, shadowBox.Max))
        Dim filter2 = New BoundingBoxIsInsideFilter(New Outline(shadowBox.Min, shadowBox.Max))

        Dim filterLogic = New LogicalOrFilter(filter1, filter2)

        ' The selected ids are excluded from the padded-box collector so they stay visible.
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_activeDoc, partView.Id).WherePasses(filterLogic).Excluding(selElemIds)
        '-------------2019.9.6 修改------
        Dim elemIds = collector.ToElementIds

        ' bugID:5380:钢筋选中情况下，进入等显模型视图后，平面图的钢筋也被隐藏了。
        Dim isHideFloorRebar As Boolean = False
        Dim needExcludeIds = New List(Of ElementId)
        Dim rebatIds = New FilteredElementCollector(m_activeDoc, partView.Id).WherePasses(filterLogic).OfClass(GetType([Structure].Rebar)).ToElementIds
        If rebatIds.Count > 0 Then
            isHideFloorRebar = True
            For Each rebarId In rebatIds
                Dim curRebar = TryCast(m_activeDoc.GetElement(rebarId), [Structure].Rebar)
                If curRebar Is Nothing Then
                    Continue For
                Else
                    ' Rebar hosted by a selected element is kept visible, while any rebar in the
                    ' box sets the flag that keeps the 3-unit padding.
                    If selElemIds.Contains(curRebar.GetHostId) = True Then
                        needExcludeIds.Add(rebarId)
                    End If
                End If
            Next
        End If
        If needExcludeIds.Count <> 0 Then
            elemIds = collector.Excluding(needExcludeIds).ToElementIds()
        End If

        Dim groupFilter = New ElementClassFilter(GetType(Group))
        Dim modelFilter = New ElementCategoryFilter(BuiltInCategory.OST_IOSModelGroups)
        filterLogic = New LogicalOrFilter(groupFilter, modelFilter)
        Dim excludeElemIds1 = New FilteredElementCollector(m_activeDoc, partView.Id).WherePasses(filterLogic).ToElementIds
        ' Groups and model-group elements are dropped from the same collector, on top of the
        ' earlier exclusions.
        If excludeElemIds1.Count <> 0 Then
            elemIds = collector.Excluding(excludeElemIds1).ToElementIds
        End If

        Dim hidElemIds As List(Of ElementId) = New List(Of ElementId)

        For Each id In elemIds
            Dim curElem = m_activeDoc.GetElement(id)

            If curElem.CanBeHidden(partView) Then
                hidElemIds.Add(id)
            End If
        Next

        If hidElemIds.Count Then
            RevitClass.HideElements(m_activeDoc, partView, hidElemIds)
        End If

        ' The padding is undone only when no rebar lay in the padded box.
        If isHideFloorRebar = False Then
            shadowBox.Min += offSet
            shadowBox.Max -= offSet
        End If
        '-----------.

        partView.Parameter(BuiltInParameter.VIEWER_BOUND_ACTIVE_FAR).[Set](1)
        partView.SetSectionBox(shadowBox)

        partView.DisplayStyle = DisplayStyle.Shading
        partView.DetailLevel = ViewDetailLevel.Fine

        ' Rebar found in the box is drawn solid and unobscured in the shaded, Fine-detail view.
        For Each id In rebatIds
            Dim curRebar As [Structure].Rebar = m_activeDoc.GetElement(id)
            curRebar.SetSolidInView(partView, True)
            curRebar.SetUnobscuredInView(partView, True)
        Next

        ' 钢筋有着色和遮罩的替代，即更改为实体还是显示线图.

        m_uiapp.ActiveUIDocument.ActiveView = partView
    End Sub
End Class
