' Wraps one MxDrawService and the database it has open, so callers can add lines, polylines,
' circles, arcs and ellipses and query entities without handling the COM selection objects. The
' constructor opens a blank drawing at once, so Draw methods work before any OpenFile call.
' OpenFile swaps in another drawing and its database. Every query ends in an MxDrawSelectionSet
' whose items are copied into a plain array. GetEntityByType and its overloads build an optional
' type filter and route it to GetAllEntity or GetEntityByCrossing.
Imports MxDrawXLib
Imports RaldaZa.MxBase.MxGraphic

Public Class MxCadService
    Private mxDB As MxDrawDatabase
    ''' <summary>
    ''' The selection set and application objects created below take no reference to this service,
    ''' so ZoomAll, GetAllEntity and the selection methods call MakeCurrent on it first to act on
    ''' this service's drawing.
    ''' </summary>
    Private cadService As New MxDrawService
    Public Event FileOpenComplete(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Stays empty after construction, because the temporary blank drawing is not recorded here;
    ''' only OpenFile sets it.
    ''' </summary>
    Private _dwgFilePath As String = ""

    Public ReadOnly Property DwgFilePath() As String
        Get
            Return _dwgFilePath
        End Get
    End Property

    ''' <summary>
    ''' Saves a new empty database under the temp folder, releases that COM object, then opens the
    ''' saved file, so the service has a document and database from the start.
    ''' </summary>
    Public Sub New()
        Dim filePath As String = System.IO.Path.GetTempPath & "MxEmptyDrawing.mxg"
        Dim db As New MxDrawDatabase
        db.SaveAs(filePath, 30)
        Runtime.InteropServices.Marshal.ReleaseComObject(db)
        Dim ret As Boolean = cadService.Open(filePath)
        ' mxDB is assigned here and again by OpenFile, and every Draw method adds to this
        ' database's current space.
        mxDB = cadService.GetDatabase
    End Sub

    ''' <summary>
    ''' Closes the current document before opening the new one. The path is stored even when Open
    ''' returns False, so DwgFilePath can name a file that failed to open.
    ''' </summary>
    Public Function OpenFile(ByVal filePath As String) As Boolean
        cadService.Close()
        Dim ret As Boolean = cadService.Open(filePath)
        mxDB = cadService.GetDatabase
        _dwgFilePath = filePath
        Return ret
    End Function


    ''' <summary>
    ''' Only x and y of each point are passed on. Each Draw method adds to the current space and
    ''' returns the new entity.
    ''' </summary>
    Public Function DrawLine(ByVal startPoint As MxDrawPoint, ByVal endPoint As MxDrawPoint) As MxDrawLine
        Dim line As MxDrawLine = mxDB.CurrentSpace.AddLine(startPoint.x, startPoint.y, endPoint.x, endPoint.y)
        Return line
    End Function

    Public Function DrawPolyline(ByVal points As MxDrawPoints, ByVal width As Double) As MxDrawPolyline
        Dim line As MxDrawPolyline = mxDB.CurrentSpace.AddPolyline2(points, width)
        Return line
    End Function

    Public Function DrawCircle(ByVal centerPoint As MxDrawPoint, ByVal radius As Double) As MxDrawCircle
        Dim cir As MxDrawCircle = mxDB.CurrentSpace.AddCircle(centerPoint.x, centerPoint.y, radius)
        Return cir
    End Function

    Public Function DrawArc(ByVal centerPt As MxDrawPoint, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double) As MxDrawArc
        Dim arc As MxDrawArc = mxDB.CurrentSpace.AddArc(centerPt.x, centerPt.y, radius, startAngle, endAngle)
        Return arc
    End Function

    Public Function DrawEllipse(ByVal centerPoint As MxDrawPoint, ByVal majorAxisX As Double, _
                                ByVal majorAxisY As Double, ByVal radiusRatio As Double) As MxDrawEllipse
        Dim arc As MxDrawEllipse = mxDB.CurrentSpace.AddEllipse(centerPoint.x, centerPoint.y, majorAxisX, majorAxisY, radiusRatio)
        Return arc
    End Function

    ''' <summary>
    ''' Calls MakeCurrent first so the new application object zooms this service's view and not some
    ''' other one.
    ''' </summary>
    Public Sub ZoomAll()
        cadService.MakeCurrent()
        Dim application As New MxDrawApplication
        application.ZoomAll()
    End Sub

    ''' <summary>
    ''' 清空所有的节点
    ''' </summary>
    Public Sub Clear()
        ' Erases every entity GetAllEntity returns with no filter, which covers the whole
        ' selectable drawing.
        Dim allEntity As MxDrawEntity() = GetAllEntity()
        For Each entity As MxDrawEntity In allEntity
            entity.Erase()
        Next
    End Sub

    ''' <summary> 获取所有实体 </summary>
    Public Function GetAllEntity(Optional ByVal rbfFilter As MxDrawResbuf = Nothing) As MxDrawEntity()
        ' A Nothing filter selects every entity. The result is never Nothing: an empty selection
        ' gives a zero-length array, since bound -1 means no elements.
        cadService.MakeCurrent()
        Dim selectSet As New MxDrawSelectionSet()
        selectSet.AllSelect(rbfFilter)
        If selectSet.Count = 0 Then Return New MxDrawEntity(-1) {}
        ' The array holds exactly Count items. For example, Count 3 gives an upper bound of 2 and
        ' indexes 0 to 2.
        Dim entitys As MxDrawEntity() = New MxDrawEntity(selectSet.Count - 1) {}
        For i As Integer = 0 To selectSet.Count - 1
            entitys(i) = selectSet.Item(i)
        Next

        Return entitys
    End Function

    ''' <summary>
    ''' 获取指定实体类型的实体
    ''' </summary>
    Public Function GetEntityByType(ByVal typeName As String) As MxDrawEntity()
        ' A null or empty typeName means no filter, so all entities are returned. The filter is
        ' released only after the entities have been copied into the array.
        Dim rbfFilter As MxDrawResbuf = Nothing
        If Not String.IsNullOrEmpty(typeName) Then
            rbfFilter = New MxDrawResbuf()
            rbfFilter.AddStringEx(typeName, 5020)
        End If
        Dim entitys As MxDrawEntity() = GetAllEntity(rbfFilter)
        If rbfFilter IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(rbfFilter)
        End If
        Return entitys
    End Function

    ''' <summary>
    ''' 获取指定实体类型的实体
    ''' </summary>
    Public Function GetEntityByType(ByVal typeName As String, ByVal centerPoint As MxDrawPoint, ByVal offsetValue As Integer) As MxDrawEntity()
        ' Builds a square box around the centre with side 2 × offsetValue at z 0. For example,
        ' centre (10,20) and offset 5 give corners (5,15) and (15,25).
        Dim minPoint As MxDrawPoint = GraphicConstruct.ConstructPoint(centerPoint.x - offsetValue, centerPoint.y - offsetValue, 0)
        Dim maxPoint As MxDrawPoint = GraphicConstruct.ConstructPoint(centerPoint.x + offsetValue, centerPoint.y + offsetValue, 0)
        Return GetEntityByType(typeName, minPoint, maxPoint)
    End Function

    ''' <summary>
    ''' 获取指定实体类型的实体
    ''' </summary>
    Public Function GetEntityByType(ByVal typeName As String, ByVal minPoint As MxDrawPoint, ByVal maxPoint As MxDrawPoint) As MxDrawEntity()
        Dim rbfFilter As MxDrawResbuf = Nothing
        If Not String.IsNullOrEmpty(typeName) Then
            rbfFilter = New MxDrawResbuf()
            rbfFilter.AddStringEx(typeName, 5020)
        End If
        ' Same filter handling as the one-argument overload, but the selection is limited to the
        ' box from minPoint to maxPoint.
        Dim entitys As MxDrawEntity() = GetEntityByCrossing(minPoint, maxPoint, rbfFilter)
        If rbfFilter IsNot Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(rbfFilter)
        End If
        Return entitys
    End Function

    ''' <summary> 获取根据交叉选择的实体 </summary>
    ''' <param name="minPoint">选择点1</param>
    ''' <param name="maxPoint">选择点2</param>
    ''' <param name="rbfFilter">过滤条件</param>
    Public Function GetEntityByCrossing(ByVal minPoint As MxDrawPoint, ByVal maxPoint As MxDrawPoint, _
                                        Optional ByVal rbfFilter As MxDrawResbuf = Nothing) As MxDrawEntity()
        cadService.MakeCurrent()
        Dim selectSet As New MxDrawSelectionSet()
        ' A crossing selection takes entities that lie inside the rectangle or cross its edges.
        selectSet.Select(MCAD_McSelect.mcSelectionSetCrossing, minPoint, maxPoint, rbfFilter)
        If selectSet.Count = 0 Then Return New MxDrawEntity(-1) {}
        Dim entitys As MxDrawEntity() = New MxDrawEntity(selectSet.Count - 1) {}
        For i As Integer = 0 To selectSet.Count - 1
            entitys(i) = selectSet.Item(i)
        Next

        Return entitys
    End Function

    ''' <summary>
    ''' 获取根据多边形选择的实体
    ''' </summary>
    Public Function GetEntityByPolygon(ByVal points As MxDrawPoints, _
                                       Optional ByVal rbfFilter As MxDrawResbuf = Nothing) As MxDrawEntity()
        cadService.MakeCurrent()
        Dim selectSet As New MxDrawSelectionSet()
        ' Polygon form of the crossing selection: the points outline the area instead of two
        ' corners.
        selectSet.SelectByPolygon(MCAD_McSelect.mcSelectionSetCrossingPolygon, points, rbfFilter)
        If selectSet.Count = 0 Then Return New MxDrawEntity(-1) {}
        Dim entitys As MxDrawEntity() = New MxDrawEntity(selectSet.Count - 1) {}
        For i As Integer = 0 To selectSet.Count - 1
            entitys(i) = selectSet.Item(i)
        Next

        Return entitys
    End Function

End Class
