' Keeps a cache of layer selections per level and per component, so they can be saved and later
' restored into RevitDwgClass. SaveCacheData files a snapshot under the active view's level name
' and a caller key. SetCacheData looks up the same pair and pushes a fresh copy into
' RevitDwgClass's shared collections. Both pass data through GetLayerComponentData, which rebuilds
' every collection, so cached entries and live ones never share Collection objects. The active
' view must be on the same level at save and restore, or the lookup returns False.
Imports Autodesk.Revit.Attributes
Imports System.Drawing
Imports DrawingColor = System.Drawing.Color
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure


Public Class Cache
    ''' <summary>
    ''' Outer collection is keyed by level name. Each item is an inner Collection, keyed by
    ''' component name, that holds a LayerData.
    ''' </summary>
    Public Shared m_CacheCol As New Collection

    ''' <summary>
    ''' Returns False without touching RevitDwgClass when the name is empty, the active view has no
    ''' level, or no entry exists for that level and name. It returns True only after all five
    ''' collections are replaced.
    ''' </summary>
    Public Shared Function SetCacheData(componentName As String) As Boolean
        If componentName Is Nothing OrElse componentName = "" Then Return False

        If doc.ActiveView Is Nothing OrElse doc.ActiveView.GenLevel Is Nothing Then Return False


        Dim level = doc.ActiveView.GenLevel

        If level Is Nothing Then Return False

        If Not m_CacheCol.Contains(level.Name) Then Return False

        Dim col As Collection = m_CacheCol.Item(level.Name)

        If Not col.Contains(componentName) Then Return False


        Dim layerData As LayerData = col.Item(componentName)

        ' Copies the cached data again rather than handing out the cached collections, so later
        ' edits to RevitDwgClass's collections leave the cache unchanged.
        Dim new_layerData = GetLayerComponentData(layerData.ZFCol, layerData.ZLCol, layerData.GJCol, layerData.AllLayerCol, layerData.CADGroupCol)

        RevitDwgClass.ZFCol = new_layerData.ZFCol
        RevitDwgClass.ZLCol = new_layerData.ZLCol
        RevitDwgClass.GJCol = new_layerData.GJCol
        RevitDwgClass.AllLayerCol = new_layerData.AllLayerCol
        RevitDwgClass.CADGroupCol = new_layerData.CADGroupCol

        Return True
    End Function

    Public Shared Function SaveCacheData(key As String, ZFCol As Collection, ZLCol As Collection, GJCol As Collection, AllLayerCol As Collection, CADGroupCol As Collection) As Boolean
        If key Is Nothing OrElse key = "" Then Return False

        If doc.ActiveView Is Nothing OrElse doc.ActiveView.GenLevel Is Nothing Then Return False

        Dim level = doc.ActiveView.GenLevel
        If level Is Nothing Then Return False

        ' Collection.Add throws on a duplicate key, so an existing entry for this key is removed
        ' before the new snapshot is added. Saving twice under one key keeps only the latest.
        If m_CacheCol.Contains(level.Name) Then
            Dim col As Collection = m_CacheCol.Item(level.Name)
            If col.Contains(key) Then col.Remove(key)
            Dim data = GetLayerComponentData(ZFCol, ZLCol, GJCol, AllLayerCol, CADGroupCol)
            col.Add(data, key)
            Return True
        End If

        ' On the first save for this level, its inner collection is created and registered under
        ' the level name before the snapshot is added.
        Dim backupCol As New Collection
        m_CacheCol.Add(backupCol, level.Name)

        Dim backupData = GetLayerComponentData(ZFCol, ZLCol, GJCol, AllLayerCol, CADGroupCol)

        backupCol.Add(backupData, key)

        Return True
    End Function
    ''' <summary>
    ''' Copies the ZF, ZL and GJ name lists and keeps only the AllLayerCol and CADGroupCol entries
    ''' reached from those names, so other layers are dropped. The three loops differ only in their
    ''' source list. A name repeated within one list makes Add throw, because the name is also the
    ''' key.
    ''' </summary>
    Public Shared Function GetLayerComponentData(ZFCol As Collection, ZLCol As Collection, GJCol As Collection, AllLayerCol As Collection, CADGroupCol As Collection) As LayerData
        Dim layerData As New LayerData
        layerData.ZFCol = New Collection
        layerData.ZLCol = New Collection
        layerData.GJCol = New Collection
        layerData.AllLayerCol = New Collection
        layerData.CADGroupCol = New Collection

        If ZFCol IsNot Nothing Then
            For Each lay As String In ZFCol
                layerData.ZFCol.Add(lay, lay)
                ' A layer missing from AllLayerCol is recorded only in the name list. A layer
                ' already copied through an earlier list is not copied again.
                If Not AllLayerCol.Contains(lay) Then
                ElseIf Not layerData.AllLayerCol.Contains(lay) Then
                    Dim newLayers As Collection = AllLayerCol.Item(lay)
                    Dim col As New Collection
                    For Each newLay In newLayers
                        col.Add(newLay)
                    Next
                    layerData.AllLayerCol.Add(col, lay)

                    '添加分组
                    Dim layName As String = lay.ToString.Split("-"c)(0)
                    ' The group key is the text before the first hyphen, so ABC-01 gives ABC. A
                    ' name with no hyphen is used whole.
                    If CADGroupCol.Contains(layName) Then
                        If Not layerData.CADGroupCol.Contains(layName) Then
                            ' Any failure while fetching or adding the instance is swallowed,
                            ' which leaves that group out of the result.
                            Try
                                Dim importInstance As ImportInstance = CADGroupCol.Item(layName)
                                layerData.CADGroupCol.Add(importInstance, importInstance.Id.ToString)
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                End If
            Next
        End If

        If ZLCol IsNot Nothing Then
            For Each lay As String In ZLCol
                layerData.ZLCol.Add(lay, lay)
                If Not AllLayerCol.Contains(lay) Then
                ElseIf Not layerData.AllLayerCol.Contains(lay) Then
                    Dim newLayers As Collection = AllLayerCol.Item(lay)
                    Dim col As New Collection
                    For Each newLay In newLayers
                        col.Add(newLay)
                    Next
                    layerData.AllLayerCol.Add(col, lay)

                    '添加分组
                    Dim layName As String = lay.ToString.Split("-"c)(0)
                    If CADGroupCol.Contains(layName) Then
                        If Not layerData.CADGroupCol.Contains(layName) Then
                            Try
                                Dim importInstance As ImportInstance = CADGroupCol.Item(layName)
                                layerData.CADGroupCol.Add(importInstance, importInstance.Id.ToString)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            Next
        End If

        If GJCol IsNot Nothing Then
            For Each lay As String In GJCol
                layerData.GJCol.Add(lay, lay)
                If Not AllLayerCol.Contains(lay) Then
                ElseIf Not layerData.AllLayerCol.Contains(lay) Then
                    Dim newLayers As Collection = AllLayerCol.Item(lay)
                    Dim col As New Collection
                    For Each newLay In newLayers
                        col.Add(newLay)
                    Next
                    layerData.AllLayerCol.Add(col, lay)

                    '添加分组
                    Dim layName As String = lay.ToString.Split("-"c)(0)
                    If CADGroupCol.Contains(layName) Then
                        If Not layerData.CADGroupCol.Contains(layName) Then
                            Try
                                Dim importInstance As ImportInstance = CADGroupCol.Item(layName)
                                layerData.CADGroupCol.Add(importInstance, importInstance.Id.ToString)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            Next
        End If

        Return layerData
    End Function
End Class
