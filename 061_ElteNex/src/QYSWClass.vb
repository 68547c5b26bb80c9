' Isolates the area around the elements the user picks. It takes the union of their bounding boxes
' and widens it by 3 on each axis. It then hides the other hideable elements found inside or
' crossing that box. Rebar hosted by a picked element, groups and cameras are not hidden. It then
' applies a section box to a dedicated 3D view inside one transaction and activates that view.
' GetNewBoundingBox supplies the union step.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports RaldaZa.NetExtension.Interface
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)>
Public Class QYSWClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim strMessage As String = ""
        If AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, strMessage, m_SysPath, g_db, Nothing) = False Then
            Return Result.Succeeded
        End If

        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim selectObjs As IList(Of Reference) = Nothing
        Try
            ' PickObjects throws when the user cancels the pick. The catch treats that as a normal
            ' Succeeded exit.
            selectObjs = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New PeltaTia.TJSelectFilter(), "选择需要隐藏的构件")
        Catch ex As Exception
            Return Result.Succeeded
        End Try

        Dim m_view = Part3DViewClass.Create3DView(m_activeDoc, "区域隐藏3D", True)
        If m_view Is Nothing OrElse selectObjs.Count = 0 Then
            Return Result.Succeeded
        End If

        Dim m_bBox = New BoundingBoxXYZ()
        Dim listId = New List(Of ElementId)()
        Dim m_isFirst = True
        For Each refObj In selectObjs
            Dim tmpEle = m_activeDoc.GetElement(refObj.ElementId)
            listId.Add(tmpEle.Id)
            ' Elements with no bounding box in this view are still excluded from hiding, but they
            ' do not widen the box. The first element that has a box seeds the union.
            Dim eleBox = tmpEle.BoundingBox(m_view)
            If eleBox Is Nothing Then
                Continue For
            End If

            If m_isFirst Then
                m_bBox = eleBox
                m_isFirst = False
            Else
                m_bBox = GetNewBoundingBox(m_bBox, eleBox)
            End If
        Next

        ' The margin is added to both corners. A union box spanning 0..10 on X becomes -3..13, so
        ' nearby elements are caught by the filters below.
        Dim offsetXYZ = New XYZ(3, 3, 3)
        m_bBox.Min -= offsetXYZ
        m_bBox.Max += offsetXYZ
        Dim intersectsFilter = New BoundingBoxIntersectsFilter(New Outline(m_bBox.Min, m_bBox.Max))
        Dim insideFilter = New BoundingBoxIsInsideFilter(New Outline(m_bBox.Min, m_bBox.Max))
        Dim logicalOrFilter = New LogicalOrFilter(intersectsFilter, insideFilter)
        ' Combining the intersects and inside filters selects elements partly or wholly within the
        ' widened outline, minus the picked elements.
        Dim collector = New FilteredElementCollector(m_activeDoc, m_view.Id).WherePasses(logicalOrFilter).Excluding(listId)
        Dim icollection = collector.ToElementIds()
        Dim rebarExists = False
        Dim hostedRebarIds = New List(Of ElementId)()
        ' Rebars are looked up in the same region. Those whose host is a picked element are
        ' collected so they stay visible with their host. rebarExists becomes True if any rebar is
        ' found there, hosted or not.
        Dim rebarIds = New FilteredElementCollector(m_activeDoc, m_view.Id).WherePasses(logicalOrFilter).OfClass(GetType(Autodesk.Revit.DB.Structure.Rebar)).ToElementIds()
        If rebarIds.Count > 0 Then
            rebarExists = True
            For Each elemId In rebarIds
                Dim tmpRebar = TryCast(m_activeDoc.GetElement(elemId), Autodesk.Revit.DB.Structure.Rebar)
                If tmpRebar Is Nothing Then
                    Continue For
                End If

                Dim hostId As ElementId = tmpRebar.GetHostId()
                If listId.Contains(hostId) Then
                    hostedRebarIds.Add(elemId)
                End If
            Next
        End If

        ' Re-queries the collector without the hosted rebars. The guard skips this when there is
        ' nothing to exclude.
        If hostedRebarIds.Count <> 0 Then
            icollection = collector.Excluding(hostedRebarIds).ToElementIds()
        End If

        Dim groupFilter = New ElementClassFilter(GetType(Group))
        Dim cameraFilter = New ElementCategoryFilter(BuiltInCategory.OST_Cameras)
        logicalOrFilter = New LogicalOrFilter(groupFilter, cameraFilter)
        Dim groupAndCameraIds = New FilteredElementCollector(m_activeDoc, m_view.Id).WherePasses(logicalOrFilter).ToElementIds()
        If groupAndCameraIds.Count <> 0 Then
            icollection = collector.Excluding(groupAndCameraIds).ToElementIds()
        End If

        Dim hideIds = New List(Of ElementId)()
        For Each item In icollection
            Dim ele = m_activeDoc.GetElement(item)
            ' Only elements that report they can be hidden in this view are passed to
            ' HideElements.
            If ele.CanBeHidden(m_view) Then
                hideIds.Add(item)
            End If
        Next

        Dim trans = New Transaction(m_activeDoc, "区域隐藏")
        trans.Start()
        If hideIds.Count <> 0 Then
            RevitLib.RevitClass.HideElements(m_activeDoc, m_view, hideIds)
        End If

        ' Without rebar in the region, the 3-unit margin is removed again, so the section box fits
        ' the picked elements tightly. With rebar present, the widened box is kept.
        If Not rebarExists Then
            m_bBox.Min += offsetXYZ
            m_bBox.Max -= offsetXYZ
        End If

        ' Turns on the view's far-bound parameter before the section box is set.
        m_view.Parameter(BuiltInParameter.VIEWER_BOUND_ACTIVE_FAR).[Set](1)
        m_view.SetSectionBox(m_bBox)
        m_view.DisplayStyle = DisplayStyle.ShadingWithEdges
        m_view.DetailLevel = ViewDetailLevel.Fine
        trans.Commit()
        commandData.Application.ActiveUIDocument.ActiveView = m_view
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Returns a box whose Min is the per-axis minimum and whose Max is the per-axis maximum of the
    ''' two inputs. For example, Min (0,0,0) and Max (2,2,2) merged with Min (1,-1,1) and Max
    ''' (3,1,4) gives Min (0,-1,0) and Max (3,2,4).
    ''' </summary>
    Public Function GetNewBoundingBox(bBox1 As BoundingBoxXYZ, bBox2 As BoundingBoxXYZ) As BoundingBoxXYZ
        Dim newBox = New BoundingBoxXYZ()
        Dim minX = Math.Min(bBox1.Min.X, bBox2.Min.X)
        Dim minY = Math.Min(bBox1.Min.Y, bBox2.Min.Y)
        Dim minZ = Math.Min(bBox1.Min.Z, bBox2.Min.Z)
        newBox.Min = New XYZ(minX, minY, minZ)
        Dim maxX = Math.Max(bBox1.Max.X, bBox2.Max.X)
        Dim maxY = Math.Max(bBox1.Max.Y, bBox2.Max.Y)
        Dim maxZ = Math.Max(bBox1.Max.Z, bBox2.Max.Z)
        newBox.Max = New XYZ(maxX, maxY, maxZ)
        Return newBox
    End Function
End Class
