' Keeps a room's list of decoration elements in the room's "装饰ID集合" string property, stored as
' element ids joined by ";". UpdateRoomDecorateData merges new ids with the stored ones. The two
' Clear methods delete stored elements, either all of them or those whose "构件类型" matches, then
' write back the survivors. Each read parses the string and drops ids whose element no longer
' exists in the document, so every rewrite also prunes stale entries. Deletions and property
' writes change the document, so callers need an open transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitDevHelper

Public Class DecorateData
    ''' <summary>
    ''' New ids come first and stored ids after. newDecorateList is extended in place, so the caller
    ''' sees the merged list. Duplicates are not removed. Example: stored "101;;205" with 205
    ''' deleted and new [300] gives "300;101".
    ''' </summary>
    Public Shared Sub UpdateRoomDecorateData(doc As Document, room As Autodesk.Revit.DB.Architecture.Room, newDecorateList As List(Of ElementId))
        If room Is Nothing Then
            Return
        End If
        '获取装饰ID集合
        Dim decorateIdList = GetPropertyValue(room, "装饰ID集合", doc)
        If decorateIdList Is Nothing OrElse decorateIdList = "" Then
            decorateIdList = ""
            For i As Integer = 0 To newDecorateList.Count - 1
                decorateIdList &= newDecorateList(i).ToString
                If i <> newDecorateList.Count - 1 Then
                    decorateIdList &= ";"
                End If
            Next
            ' Only on first write: a room without the property entity gets one built from the "房间"
            ' definition before values can be set.
            Dim e = GetPropertyEntity(room)
            If e Is Nothing Then
                Dim en = GetEntity("房间", doc, Nothing, "")
                AddProperty(room, en)
            End If
            SetPropertyValue(room, "装饰ID集合", decorateIdList, doc)
            '设置面积参数
            SetPropertyValue(room, "面积", room.Area.ToString, doc)
        Else
            '获取已存在的ID集合
            Dim strelemIds = decorateIdList.Split(";"c)
            For Each item In strelemIds
                If item = "" Then
                    Continue For
                End If
                ' CInt throws on a non-numeric entry, so the string must hold only integer ids and
                ' separators.
                Dim id = New ElementId(CInt(item))
                Dim e = doc.GetElement(id)
                If e Is Nothing Then
                    Continue For
                End If
                newDecorateList.Add(e.Id)
            Next
            decorateIdList = ""
            For i As Integer = 0 To newDecorateList.Count - 1
                decorateIdList &= newDecorateList(i).ToString
                If i <> newDecorateList.Count - 1 Then
                    decorateIdList &= ";"
                End If
            Next
            SetPropertyValue(room, "装饰ID集合", decorateIdList, doc)
        End If
    End Sub


    ''' <summary>
    ''' With the default "房间", every stored element is deleted. Any other type deletes only elements
    ''' whose "构件类型" equals it and keeps the rest. A Nothing type does nothing, and a missing
    ''' property changes nothing. When nothing survives, the property is set to an empty string.
    ''' </summary>
    Public Shared Sub ClearRoomDecorateData(doc As Document, room As Autodesk.Revit.DB.Architecture.Room, Optional type As String = "房间")
        If type Is Nothing Then
            Return
        End If
        '获取装饰ID集合
        Dim decorateIdList = GetPropertyValue(room, "装饰ID集合", doc)
        If decorateIdList IsNot Nothing Then
            '获取已存在的ID集合
            Dim strelemIds = decorateIdList.Split(";"c)
            Dim resultList = New List(Of ElementId)
            For Each item In strelemIds
                If item = "" Then
                    Continue For
                End If
                Dim id = New ElementId(CInt(item))
                Dim e = doc.GetElement(id)
                If e Is Nothing Then
                    Continue For
                End If
                If type = "房间" Then
                    doc.Delete(id)
                Else
                    If (type.Equals(GetPropertyValue(e, "构件类型", doc))) Then
                        doc.Delete(id)
                    Else
                        resultList.Add(id)
                    End If
                End If

            Next
            If resultList.Count = 0 Then
                SetPropertyValue(room, "装饰ID集合", "", doc)
            Else
                decorateIdList = ""
                For i As Integer = 0 To resultList.Count - 1
                    decorateIdList &= resultList(i).ToString
                    If i <> resultList.Count - 1 Then
                        decorateIdList &= ";"
                    End If
                Next
                SetPropertyValue(room, "装饰ID集合", decorateIdList, doc)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Performs the same deletion as ClearRoomDecorateData but returns the ids that were kept. It
    ''' returns an empty list when type or the stored property is Nothing, and also when every
    ''' stored element was deleted.
    ''' </summary>
    Public Shared Function ClearRoomDecorateData1(doc As Document, room As Autodesk.Revit.DB.Architecture.Room, Optional type As String = "房间") As List(Of ElementId)
        If type Is Nothing Then
            Return New List(Of ElementId)
        End If
        '获取装饰ID集合
        Dim decorateIdList = GetPropertyValue(room, "装饰ID集合", doc)
        If decorateIdList IsNot Nothing Then
            '获取已存在的ID集合
            Dim strelemIds = decorateIdList.Split(";"c)
            Dim resultList = New List(Of ElementId)
            For Each item In strelemIds
                If item = "" Then
                    Continue For
                End If
                Dim id = New ElementId(CInt(item))
                Dim e = doc.GetElement(id)
                If e Is Nothing Then
                    Continue For
                End If
                If type = "房间" Then
                    doc.Delete(id)
                Else
                    If (type.Equals(GetPropertyValue(e, "构件类型", doc))) Then
                        doc.Delete(id)
                    Else
                        resultList.Add(id)
                    End If
                End If

            Next
            If resultList.Count = 0 Then
                SetPropertyValue(room, "装饰ID集合", "", doc)
            Else
                decorateIdList = ""
                For i As Integer = 0 To resultList.Count - 1
                    decorateIdList &= resultList(i).ToString
                    If i <> resultList.Count - 1 Then
                        decorateIdList &= ";"
                    End If
                Next
                SetPropertyValue(room, "装饰ID集合", decorateIdList, doc)
            End If
            Return resultList
        Else
            Return New List(Of ElementId)
        End If

    End Function

End Class
