' Finds newly placed elements that duplicate an existing element with the same "构件类型" value, and
' removes one side of each duplicate pair. It also lists level-filtered element ids. InspectRepeat
' narrows candidates with a bounding-box query and confirms overlap with a solid intersection. It
' records a CheckResult in crs for each hit and deletes only after all elements are checked, so
' the id lists can be tested during the scan. It works on the class's m_activeDoc, so deletions
' need an open Revit transaction on that document. GetElementIdListByLevel2 is independent and
' maps a type word to Revit categories.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitDevHelper
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitGeometryClass
Imports RevitDevHelper.DevUtils
Imports RevitLibIxreVik
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Windows.Forms
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitDevHelper.DevParams
Imports RevitLibIxreVik.RevitIntersectClass
Imports Autodesk.Revit.UI.Events

Partial Public Class Decorate



    ''' <summary>
    ''' When bCover is False, the new elements are deleted and also removed from the caller's
    ''' NewElems list, which is passed ByRef and changed in place. When True, the existing
    ''' overlapping elements are deleted instead and NewElems is left as is.
    ''' </summary>
    Public Shared Sub InspectRepeat(ByRef NewElems As List(Of Element), Optional bCover As Boolean = False)
        Dim resulist = New List(Of Element)
        Dim deleteIdList = New List(Of ElementId)
        Dim deleteIdList1 = New List(Of ElementId)
        Dim cc = ""
        For Each elem In NewElems
            If elem Is Nothing Then Continue For
            If Not (elem.IsValidObject) Then Continue For
            cc = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", m_activeDoc)
            Dim boundingBox = elem.BoundingBox(m_activeDoc.ActiveView)
            ' The box query only yields candidates; the later solid test decides. The element
            ' itself comes back in the result and is skipped by id.
            Dim ids = RevitIntersectClass.GetElementIdByBox(m_activeDoc, boundingBox)
            Dim rs = New List(Of ElementId)
            For Each id In ids
                If (elem.Id.IntegerValue = id.IntegerValue) Then Continue For
                Dim e = m_activeDoc.GetElement(id)
                Dim c = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(e, "构件类型", m_activeDoc)
                If (cc = c) Then
                    rs.Add(id)
                End If
            Next
            For Each id In rs
                ' Prevents double handling. Without cover, an existing element already marked
                ' because of an earlier new element is not checked again. With cover, once this
                ' new element has caused a deletion, its other candidates are skipped.
                If If(bCover, deleteIdList1.Contains(elem.Id), deleteIdList.Contains(id)) Then Continue For
                Dim e = m_activeDoc.GetElement(id)
                Dim a = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, elem)
                ' A new element without solids cannot be compared, so all its remaining candidates
                ' are abandoned.
                If (a.Count = 0) Then Exit For
                Dim sld1 = a(0)
                a = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, e)
                If (a.Count = 0) Then Continue For
                Dim sld2 = a(0)
                Dim boolsolid As Solid = Nothing
                ' A failed Boolean operation leaves boolsolid as Nothing and is treated like no
                ' overlap, so the pair is ignored.
                Try
                    boolsolid = BooleanOperationsUtils.ExecuteBooleanOperation(sld1, sld2, BooleanOperationsType.Intersect)
                Catch ex As Exception
                End Try
                If (boolsolid Is Nothing) Then
                ElseIf Not (boolsolid IsNot Nothing AndAlso Not (boolsolid.Volume > sld1.Volume / 2)) OrElse boolsolid.Volume > sld2.Volume / 2 Then
                    Dim cr As New CheckResult
                    cr.FailReason = "重复布置" + cc
                    cr.ProcessingMode = "生成位置已布置" & cc & "，不再布置新" + cc + "，请核模型进行调整后重新布置。"
                    cr.FunctionName = "布置" & cc
                    ' The reported id is that of the already existing element, not the new one.
                    cr.ElemID = id.ToString
                    crs.Add(cr)
                    If Not deleteIdList1.Contains(e.Id) Then deleteIdList1.Add(e.Id)
                    If Not deleteIdList.Contains(elem.Id) Then
                        deleteIdList.Add(elem.Id)
                        resulist.Add(elem)
                    End If
                End If
            Next
        Next
        ' deleteIdList and deleteIdList1 are filled together, so checking one count covers both
        ' modes.
        If (deleteIdList.Count > 0) Then
            If Not bCover Then
                m_activeDoc.Delete(deleteIdList)
                For Each r In resulist
                    NewElems.Remove(r)
                Next
            Else
                m_activeDoc.Delete(deleteIdList1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns ids of elements on the given level. "柱" gives structural plus architectural columns
    ''' in one list, "梁" gives structural framing and "墙" gives walls. Any other value gives an
    ''' empty list.
    ''' </summary>
    Public Shared Function GetElementIdListByLevel2(ByVal m_newdoc As Document, ByVal pElementType As String, ByVal plevelId As ElementId) As IList(Of ElementId)
        Dim llevelfilter As New ElementLevelFilter(plevelId)
        Dim elist As New List(Of ElementId)
        Select Case pElementType
            Case "柱"
                '结构柱
                Dim clofillter As New FilteredElementCollector(m_newdoc)
                clofillter.OfCategory(BuiltInCategory.OST_StructuralColumns)
                clofillter.WherePasses(llevelfilter)
                elist.AddRange(clofillter.ToElementIds)
                Dim clofillter2 As New FilteredElementCollector(m_newdoc)
                clofillter2.OfCategory(BuiltInCategory.OST_Columns)
                clofillter2.WherePasses(llevelfilter)
                elist.AddRange(clofillter2.ToElementIds)
                Return elist
            Case "梁"
                Dim cloBeam As New FilteredElementCollector(m_newdoc)
                cloBeam.OfCategory(BuiltInCategory.OST_StructuralFraming)
                cloBeam.WherePasses(llevelfilter)
                elist.AddRange(cloBeam.ToElementIds)
                Return elist
            Case "墙"
                Dim cloWall As New FilteredElementCollector(m_newdoc)
                cloWall.OfCategory(BuiltInCategory.OST_Walls)
                cloWall.WherePasses(llevelfilter)
                elist.AddRange(cloWall.ToElementIds)
                Return elist
            Case Else
        End Select
        Return elist
    End Function
End Class
