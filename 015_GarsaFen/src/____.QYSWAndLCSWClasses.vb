' Four Revit external commands that each open a 3D view focused on part of the model. QYSWClass
' and GJQYSWClass start from chosen elements. They merge the elements' bounding boxes and pad the
' result by 3 units per axis. They then hide every other hideable element the padded box catches
' in the view and apply a section box. LCSWClass and JZLCSWClass take their settings from an
' LCSWForm dialog and pass the element ids and Z limits it yields to Part3DViewClass.SetBox, then
' apply a display style. Each class fills its own fields at the start of Execute and shares no
' state with the others.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLibIxreVik.GetRevitElementClass
Imports Autodesk.Revit.ApplicationServices
Imports RevitLibIxreVik
Imports ComponentFunctionLib
'''<summary>
'''区域三维，区域布置钢筋时使用
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class QYSWClass
    Implements IExternalCommand

    ''' <summary>
    ''' Set afresh at the top of every Execute call, so nothing carries over between runs of the
    ''' command.
    ''' </summary>
    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Document
    Function Execute(commandData As ExternalCommandData,
                  ByRef message As String,
                  elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' Holds the elements the view is built around; rebar found in the current selection is
        ' left out.
        Dim listEle As New List(Of Element)
        Dim lst As New List(Of Element)
        ' Any existing selection is used first, so the user is prompted only when it contains no
        ' non-rebar elements.
        lst = RevitVersionClass.GetSelectElems(m_revit.Application.ActiveUIDocument)
        For Each ie As Element In lst
            ' Rebar is skipped here. Rebar hosted by the chosen elements is instead kept visible
            ' through the host check further down.
            If TypeOf ie Is Rebar Then
            Else
                listEle.Add(ie)
            End If
        Next
        If listEle.Count = 0 Then
            Dim lisrefer As IList(Of Reference) = Nothing
            Try
                ' PickObjects throws when the user cancels, and that case ends the command quietly
                ' with Succeeded instead of an error.
                lisrefer = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New TJSelectFilter, "选择构件")
            Catch ex As Exception
                Return Result.Succeeded
            End Try
            For Each iRefer As Reference In lisrefer
                Dim m_ele As Element = m_activeDoc.GetElement(iRefer.ElementId)
                listEle.Add(m_ele)
            Next
        End If
        ' The view is created before any element is measured, because each bounding box below is
        ' taken relative to this view.
        Dim view3D As View3D = Part3DViewClass.Create3DView(m_activeDoc, "区域三维", True)
        ' Also covers a pick that returned no references, so the box merging below never runs on
        ' an empty list.
        If view3D Is Nothing OrElse listEle.Count = 0 Then
            Return Result.Succeeded
        End If

        Dim boxAll As New BoundingBoxXYZ
        Dim listEleId As New List(Of ElementId)
        ' The first non-null box seeds boxAll and each later one is merged into it. Elements with
        ' no box in the view still get their ids added, so they stay excluded from hiding.
        Dim flag As Boolean = True
        For Each ie As Element In listEle
            listEleId.Add(ie.Id)
            Dim box As BoundingBoxXYZ = ie.BoundingBox(view3D)
            If box Is Nothing Then
                Continue For
            End If
            If flag Then
                boxAll = box
                flag = False
            Else
                boxAll = GeometryClass.GetNewBoundingBox(boxAll, box)
            End If
        Next

        ' Pads the merged box by 3 internal units (feet) on every axis, so elements touching the
        ' selection's edges are also caught. For example, Min (0,0,0) and Max (10,5,4) become
        ' (-3,-3,-3) and (13,8,7).
        Dim pMove As New XYZ(3, 3, 3)
        boxAll.Min -= pMove
        boxAll.Max += pMove

        Dim filter As New BoundingBoxIntersectsFilter(New Outline(boxAll.Min, boxAll.Max))
        Dim filter2 As New BoundingBoxIsInsideFilter(New Outline(boxAll.Min, boxAll.Max))
        ' An element passes if its box either touches or lies inside the padded outline, and only
        ' elements in the new view are searched.
        Dim filterOr As New LogicalOrFilter(filter, filter2)
        '过滤，获取碰撞的构件
        Dim col As FilteredElementCollector = New FilteredElementCollector(m_activeDoc, view3D.Id).WherePasses(filterOr).Excluding(listEleId)
        ' Candidates for hiding: everything in range except the chosen elements themselves.
        Dim idAll As ICollection(Of ElementId) = col.ToElementIds
        Dim bHasRebar As Boolean = False
        Dim listRebarId As New List(Of ElementId)
        ' Rebar in range is collected separately. If any is found, the padded box is kept as the
        ' section box further down.
        Dim curRebarIds As ICollection(Of ElementId) = New FilteredElementCollector(m_activeDoc, view3D.Id).WherePasses(filterOr).OfClass(GetType(Rebar)).ToElementIds
        If curRebarIds.Count > 0 Then
            bHasRebar = True
            For Each iRebarId As ElementId In curRebarIds
                Dim curReb As Rebar = TryCast(m_activeDoc.GetElement(iRebarId), Rebar)
                If curReb Is Nothing Then
                    Continue For
                End If
                ' Only rebar whose host is one of the chosen elements is taken out of the hide
                ' list. Other rebar in range is hidden like any other element.
                Dim idTmp As ElementId = curReb.GetHostId
                If listEleId.Contains(idTmp) Then
                    listRebarId.Add(iRebarId)
                End If
            Next
        End If
        If listRebarId.Count <> 0 Then
            idAll = col.Excluding(listRebarId).ToElementIds
        End If

        Dim f_Groups As New ElementClassFilter(GetType(Group))
        Dim f_GangJing As New ElementCategoryFilter(BuiltInCategory.OST_Cameras)
        filterOr = New LogicalOrFilter(f_Groups, f_GangJing)
        ' Groups and elements in the OST_Cameras category are gathered in the view so they can be
        ' removed from the candidates.
        Dim idGroups As ICollection(Of ElementId) = New FilteredElementCollector(m_activeDoc, view3D.Id).WherePasses(filterOr).ToElementIds
        If idGroups.Count <> 0 Then
            ' idAll is rebuilt from col here, and this result replaces the one from the rebar
            ' step.
            idAll = col.Excluding(idGroups).ToElementIds
        End If

        Dim listShow As New List(Of ElementId)
        For Each iEleId As ElementId In idAll
            Dim ie As Element = m_activeDoc.GetElement(iEleId)
            ' Only elements the view is able to hide are passed on, so HideElements receives no
            ' ids it cannot act on.
            If ie.CanBeHidden(view3D) Then
                listShow.Add(iEleId)
            End If
        Next

        ' Hiding elements and changing the section box change the model, so they must happen
        ' inside a started transaction. Switching the active view is done after the commit.
        Dim tran As New Transaction(m_activeDoc, "Part3DView")
        tran.Start()

        If listShow.Count <> 0 Then
            RevitClass.HideElements(m_activeDoc, view3D, listShow)
        End If

        ' When no rebar lies in range, the padding is removed again and the section box fits the
        ' chosen elements exactly. With rebar present the 3-unit margin stays so nearby bars are
        ' not clipped.
        If Not bHasRebar Then
            boxAll.Min += pMove
            boxAll.Max -= pMove
        End If
        ' The section box parameter is turned on before the box is assigned.
        view3D.Parameter(BuiltInParameter.VIEWER_MODEL_CLIP_BOX_ACTIVE).Set(1)
        view3D.SetSectionBox(boxAll)
        view3D.DisplayStyle = DisplayStyle.ShadingWithEdges
        tran.Commit()
        ' The view is made active only after the transaction commits.
        commandData.Application.ActiveUIDocument.ActiveView = view3D

        Return Result.Succeeded
    End Function


End Class
'''<summary>
'''区域三维，区域布置钢筋时使用
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class GJQYSWClass
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Document
    Function Execute(commandData As ExternalCommandData,
                  ByRef message As String,
                  elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' Unlike QYSWClass, this command ignores any existing selection and always prompts the
        ' user to pick.
        Dim lisrefer As IList(Of Reference) = Nothing
        Try
            lisrefer = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New TJSelectFilter, "选择构件")
        Catch ex As Exception
            ' A cancelled pick ends the command with Succeeded and nothing created.
            Return Result.Succeeded
        End Try
        Dim view3D As View3D = Part3DViewClass.Create3DView(m_activeDoc, "区域三维", True)
        If view3D Is Nothing OrElse lisrefer.Count = 0 Then
            Return Result.Succeeded
        End If

        Dim boxAll As New BoundingBoxXYZ
        Dim listEleId As New List(Of ElementId)
        Dim flag As Boolean = True
        For Each iRefer As Reference In lisrefer
            ' Each picked id is added even when its element has no box in the view, so that
            ' element is never hidden.
            Dim ie As Element = m_activeDoc.GetElement(iRefer.ElementId)
            listEleId.Add(ie.Id)
            Dim box As BoundingBoxXYZ = ie.BoundingBox(view3D)
            If box Is Nothing Then
                Continue For
            End If
            If flag Then
                boxAll = box
                flag = False
            Else
                boxAll = GeometryClass.GetNewBoundingBox(boxAll, box)
            End If
        Next

        ' Same 3-unit padding as in QYSWClass; it is removed again further down if no rebar is
        ' found in range.
        Dim pMove As New XYZ(3, 3, 3)
        boxAll.Min -= pMove
        boxAll.Max += pMove

        Dim filter As New BoundingBoxIntersectsFilter(New Outline(boxAll.Min, boxAll.Max))
        Dim filter2 As New BoundingBoxIsInsideFilter(New Outline(boxAll.Min, boxAll.Max))
        Dim filterOr As New LogicalOrFilter(filter, filter2)
        '过滤，获取碰撞的构件
        Dim col As FilteredElementCollector = New FilteredElementCollector(m_activeDoc, view3D.Id).WherePasses(filterOr).Excluding(listEleId)
        Dim idAll As ICollection(Of ElementId) = col.ToElementIds
        Dim bHasRebar As Boolean = False
        Dim listRebarId As New List(Of ElementId)
        Dim curRebarIds As ICollection(Of ElementId) = New FilteredElementCollector(m_activeDoc, view3D.Id).WherePasses(filterOr).OfClass(GetType(Rebar)).ToElementIds
        If curRebarIds.Count > 0 Then
            bHasRebar = True
            For Each iRebarId As ElementId In curRebarIds
                Dim curReb As Rebar = TryCast(m_activeDoc.GetElement(iRebarId), Rebar)
                If curReb Is Nothing Then
                    Continue For
                End If
                Dim idTmp As ElementId = curReb.GetHostId
                ' Rebar hosted by a picked element is kept visible; all other rebar in range
                ' becomes a hide candidate.
                If listEleId.Contains(idTmp) Then
                    listRebarId.Add(iRebarId)
                End If
            Next
        End If
        If listRebarId.Count <> 0 Then
            idAll = col.Excluding(listRebarId).ToElementIds
        End If

        Dim f_Groups As New ElementClassFilter(GetType(Group))
        Dim f_GangJing As New ElementCategoryFilter(BuiltInCategory.OST_Cameras)
        filterOr = New LogicalOrFilter(f_Groups, f_GangJing)
        Dim idGroups As ICollection(Of ElementId) = New FilteredElementCollector(m_activeDoc, view3D.Id).WherePasses(filterOr).ToElementIds
        If idGroups.Count <> 0 Then
            ' Groups and OST_Cameras elements are removed using col, and this result replaces the
            ' rebar-filtered list.
            idAll = col.Excluding(idGroups).ToElementIds
        End If

        Dim listShow As New List(Of ElementId)
        For Each iEleId As ElementId In idAll
            Dim ie As Element = m_activeDoc.GetElement(iEleId)
            If ie.CanBeHidden(view3D) Then
                listShow.Add(iEleId)
            End If
        Next

        Dim tran As New Transaction(m_activeDoc, "Part3DView")
        tran.Start()

        If listShow.Count <> 0 Then
            RevitClass.HideElements(m_activeDoc, view3D, listShow)
        End If

        ' The box is restored to the exact picked extent unless rebar was found in range.
        If Not bHasRebar Then
            boxAll.Min += pMove
            boxAll.Max -= pMove
        End If
        view3D.Parameter(BuiltInParameter.VIEWER_MODEL_CLIP_BOX_ACTIVE).Set(1)
        view3D.SetSectionBox(boxAll)
        view3D.DisplayStyle = DisplayStyle.ShadingWithEdges
        tran.Commit()
        commandData.Application.ActiveUIDocument.ActiveView = view3D

        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''联动三维
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class LCSWClass
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Document
    Function Execute(commandData As ExternalCommandData,
                  ByRef message As String,
                  elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' Both the settings and the view come from this dialog. Nothing is created unless the user
        ' confirms it with OK.
        Dim form1 As New LCSWForm
        ' When GeometryClass.IsFromOpen returns true for the form, the command ends without
        ' showing the dialog.
        If GeometryClass.IsFromOpen(form1) Then
            Return Result.Succeeded
        End If
        form1.Init(m_activeDoc)
        If Not form1.ShowDialog() = DialogResult.OK Then
            Return Result.Succeeded
        End If
        ' Unlike the area commands, the view name comes from the dialog, and Create3DView is
        ' called with False instead of True.
        Dim view3d As View3D = Part3DViewClass.Create3DView(m_activeDoc, form1.m_View3DName, False)
        If view3d Is Nothing Then
            Return Result.Succeeded
        End If
        Dim listEleId As New List(Of ElementId)
        ' Each entry in m_HideNodes is resolved to element ids through GetElementIdByClassName
        ' against the new view, and all results are collected into one list.
        For Each itemEle As String In form1.m_HideNodes
            listEleId.AddRange(GetElementIdByClassName(m_activeDoc, itemEle, view3d))
            ' For the rebar entry, every Rebar in the whole document is added as well, not only
            ' the rebar in this view.
            If itemEle = "钢筋" Then
                listEleId.AddRange(New FilteredElementCollector(m_activeDoc).OfClass(GetType(Rebar)).ToElementIds())
            End If
        Next
        ' The collected ids, the lower and upper Z values and the show-box flag are all passed in
        ' a single call. This code does no hiding or boxing itself.
        Part3DViewClass.SetBox(m_activeDoc, view3d, listEleId, form1.m_DownZ, form1.m_UpZ, form1.m_bShowBox)
        commandData.Application.ActiveUIDocument.ActiveView = view3d

        '设置显示样式
        If form1.m_DisplayStyle <> DisplayStyle.Undefined Then
            Dim tran As New Transaction(m_activeDoc, "Other")
            tran.Start()
            view3d.DisplayStyle = form1.m_DisplayStyle
            ' Only these two styles also switch the view to fine detail and set every Rebar in the
            ' view to solid and unobscured.
            If form1.m_DisplayStyle = DisplayStyle.ShadingWithEdges Or form1.m_DisplayStyle = DisplayStyle.FlatColors Then
                view3d.DetailLevel = ViewDetailLevel.Fine
                Dim listRebar As ICollection(Of Element) = New FilteredElementCollector(m_activeDoc, view3d.Id).OfClass(GetType(Rebar)).ToElements
                For Each itemRebar As Element In listRebar
                    ' Each Rebar is changed only in this view, and this must happen inside the
                    ' open transaction.
                    CType(itemRebar, Rebar).SetSolidInView(view3d, True)
                    CType(itemRebar, Rebar).SetUnobscuredInView(view3d, True)
                Next
            End If
            tran.Commit()
        End If

        Return Result.Succeeded
    End Function
End Class
'''<summary>
'''联动三维
'''</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class JZLCSWClass
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Document
    Function Execute(commandData As ExternalCommandData,
                  ByRef message As String,
                  elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' Same flow as LCSWClass. The one difference is that funName is set on the form before
        ' Init.
        Dim form1 As New LCSWForm
        If GeometryClass.IsFromOpen(form1) Then
            Return Result.Succeeded
        End If
        ' Set before Init runs, so the value is already in place when the form is set up.
        form1.funName = "家装"
        form1.Init(m_activeDoc)
        If Not form1.ShowDialog() = DialogResult.OK Then
            Return Result.Succeeded
        End If
        Dim view3d As View3D = Part3DViewClass.Create3DView(m_activeDoc, form1.m_View3DName, False)
        If view3d Is Nothing Then
            Return Result.Succeeded
        End If
        Dim listEleId As New List(Of ElementId)
        For Each itemEle As String In form1.m_HideNodes
            listEleId.AddRange(GetElementIdByClassName(m_activeDoc, itemEle, view3d))
            ' The rebar entry adds every Rebar in the document, not just the rebar in the view.
            If itemEle = "钢筋" Then
                listEleId.AddRange(New FilteredElementCollector(m_activeDoc).OfClass(GetType(Rebar)).ToElementIds())
            End If
        Next
        ' The ids, Z range and show-box flag are handed to SetBox. The view is made active
        ' afterwards.
        Part3DViewClass.SetBox(m_activeDoc, view3d, listEleId, form1.m_DownZ, form1.m_UpZ, form1.m_bShowBox)
        commandData.Application.ActiveUIDocument.ActiveView = view3d

        '设置显示样式
        If form1.m_DisplayStyle <> DisplayStyle.Undefined Then
            Dim tran As New Transaction(m_activeDoc, "Other")
            tran.Start()
            view3d.DisplayStyle = form1.m_DisplayStyle
            ' Fine detail and the solid, unobscured rebar settings apply only to the
            ' ShadingWithEdges and FlatColors styles.
            If form1.m_DisplayStyle = DisplayStyle.ShadingWithEdges Or form1.m_DisplayStyle = DisplayStyle.FlatColors Then
                view3d.DetailLevel = ViewDetailLevel.Fine
                Dim listRebar As ICollection(Of Element) = New FilteredElementCollector(m_activeDoc, view3d.Id).OfClass(GetType(Rebar)).ToElements
                For Each itemRebar As Element In listRebar
                    CType(itemRebar, Rebar).SetSolidInView(view3d, True)
                    CType(itemRebar, Rebar).SetUnobscuredInView(view3d, True)
                Next
            End If
            tran.Commit()
        End If

        Return Result.Succeeded
    End Function
End Class
