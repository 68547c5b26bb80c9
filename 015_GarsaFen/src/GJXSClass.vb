' Hides every rebar in the active view, lets the user pick elements and obtains a named 3D view.
' It then unhides, in the active view, only the rebars whose host is a picked element and whose
' bounds meet that element's box in the 3D view. One Transaction object serves both the hide and
' the unhide, and each use is started only when there is something to change.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class GJXSClass
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Application
    Dim m_activeDoc As Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        '临时隐藏钢筋
        Dim tran As New Transaction(m_activeDoc, "UnhideElem")
        Dim rebars As ICollection(Of ElementId) = New FilteredElementCollector(m_activeDoc, m_activeDoc.ActiveView.Id).OfClass(GetType(Rebar)).ToElementIds
        If rebars.Count <> 0 Then
            tran.Start()
            RevitLibIxreVik.RevitClass.HideElements(m_activeDoc, m_activeDoc.ActiveView, rebars)
            tran.Commit()
        End If

        Dim references As IList(Of Reference) = Nothing
        ' PickObjects throws when the user cancels. The command then returns Cancelled, and the
        ' rebars hidden above stay hidden because that transaction is already committed.
        Try
            references = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择构件")
        Catch ex As Exception
            Return Result.Cancelled
        End Try

        '创建3D视图
        Dim m_view As View3D = Part3DViewClass.Create3DView(m_activeDoc, "区域三维", True)
        If m_view Is Nothing Then
            Return Result.Cancelled
        End If

        '获取所选范围
        Dim selElemIds As New List(Of ElementId)
        Dim rebarHostElems As New List(Of ElementId)
        For Each ref0 In references
            Dim elem As Element = m_activeDoc.GetElement(ref0.ElementId)
            ' selElemIds grows during the loop, so each region query excludes the picked elements
            ' handled so far, the current one included.
            selElemIds.Add(elem.Id)

            '获取范围框
            Dim bbox As BoundingBoxXYZ = elem.BoundingBox(m_view)
            ' An element with no box in the 3D view is skipped, so its rebars stay hidden.
            If bbox Is Nothing Then
                Continue For
            End If

            '获取范围和相交的所有构件
            Dim bbfilter As New BoundingBoxIntersectsFilter(New Outline(bbox.Min, bbox.Max))
            Dim bbInsidefilter As New BoundingBoxIsInsideFilter(New Outline(bbox.Min, bbox.Max))
            Dim bbAllfilter As New LogicalOrFilter(bbfilter, bbInsidefilter)
            Dim collector As FilteredElementCollector = New FilteredElementCollector(m_activeDoc, m_view.Id).WherePasses(bbAllfilter).Excluding(selElemIds)
            Dim eleIdList As ICollection(Of ElementId) = collector.ToElementIds
            For Each rebarElemId In eleIdList
                Dim rebarElem As Rebar = TryCast(m_activeDoc.GetElement(rebarElemId), Rebar)
                If rebarElem Is Nothing Then
                    Continue For
                End If

                Dim hostElemId As ElementId = rebarElem.GetHostId
                ' A rebar is added only in its own host's iteration; rebars that lie near one
                ' picked element but belong to another are picked up when that host is processed.
                If hostElemId = elem.Id Then
                    rebarHostElems.Add(rebarElem.Id)
                End If
            Next
        Next

        If rebarHostElems.Count <> 0 Then
            tran.Start()
            RevitLibIxreVik.RevitClass.UnhideElements(m_activeDoc, m_activeDoc.ActiveView, rebarHostElems)
            tran.Commit()
        End If

        Return Result.Succeeded
    End Function
End Class
