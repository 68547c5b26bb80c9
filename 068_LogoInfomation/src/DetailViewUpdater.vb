' Turns a filled region into a detail view. A dynamic updater fires on geometry changes of
' FilledRegion elements and passes the first boundary loop of the first changed region to
' CreateViewBLL, together with the shared DetailViewSetting. It then deletes the changed element.
' RegisterUpdater must run before any change is caught, and IsOpen must be True for Execute to
' act; Execute sets it back to False, so each arming yields at most one view.
Imports Autodesk.Revit.DB
Imports System.Collections.Generic


Public Class DetailViewUpdater
    Implements IUpdater
    Public Shared IsOpen As Boolean = False
    Public Shared DetailViewSetting As DetailViewSetting
    Public Shared elementUpdater As DetailViewUpdater = Nothing
    Private Shared m_appId As AddInId = Nothing
    Private Shared m_updaterId As UpdaterId
    Public Shared Sub RegisterUpdater(Id As AddInId)
        '详图生成更新器
        elementUpdater = New DetailViewUpdater(Id)
        ' The updater is registered as non-optional. The OR filter wraps a single class filter, so
        ' only geometry changes to FilledRegion elements trigger Execute.
        UpdaterRegistry.RegisterUpdater(elementUpdater,False)
        Dim filledRegionFilter2 As New ElementClassFilter(GetType(FilledRegion))
        Dim Filters2 As New List(Of ElementFilter)
        Filters2.Add(filledRegionFilter2)
        Dim allElems2 As New LogicalOrFilter(Filters2)
        UpdaterRegistry.AddTrigger(elementUpdater.GetUpdaterId(),allElems2,Element.GetChangeTypeGeometry())

    End Sub
    Public Sub New(id As AddInId)
        m_appId = id
        ' Both ids are Shared, so each new instance replaces the ids that every instance reports.
        m_updaterId = New UpdaterId(m_appId, New System.Guid("FBFBF6B2-4C06-42d4-69C4-D1B4EB594EFF"))

    End Sub
    Public ppoint As XYZ
    Public Sub Execute(data As UpdaterData) Implements IUpdater.Execute
        ' Changes made while another add-in is active are ignored.
        If data.GetDocument().Application.ActiveAddInId.GetGUID().Equals(m_appId.GetGUID()) = False Then
            Exit Sub
        End If
        If Not IsOpen Then
            Exit Sub
        End If
        ' IsOpen is cleared before any work, so later changes are ignored until it is set again,
        ' even if view creation throws.
        IsOpen = False

        Dim doc As Document = data.GetDocument()

        Dim modifiedElemsList As List(Of ElementId) = data.GetModifiedElementIds()
        If modifiedElemsList.Count = 0 Then
            Exit Sub
        End If
        ' Only the first modified id is handled; any other modified regions are neither converted
        ' nor deleted.
        Dim el As Element = data.GetDocument().GetElement(modifiedElemsList.Item(0))

        If TypeOf el Is FilledRegion Then
            Dim region As FilledRegion = el
            If region.GetBoundaries() IsNot Nothing AndAlso region.GetBoundaries().Count > 0 Then

                Dim norCurveLoop As CurveLoop = region.GetBoundaries().Item(0)
                ' If view creation fails, the message is shown; the region is still deleted below.
                Try
                    Dim viewCreator As New CreateViewBLL(doc, DetailViewSetting)
                    viewCreator.CreateDetailView(norCurveLoop)
                Catch ex As Exception
                    Autodesk.Revit.UI.TaskDialog.Show(GetUpdaterName(), ex.Message)
                End Try

            End If
        End If
        doc.Delete(el.Id)
    End Sub


    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
        Return CType(14, ChangePriority)
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "DetailView Updater ."
    End Function

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "通过填充区域生成平面详图"
    End Function

End Class
