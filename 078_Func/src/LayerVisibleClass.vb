' Reads layer settings from database tables and applies them to the layers of a CadCore drawing. A
' CAD layer number is built from a paper id and an fno: prj_layer_set lists layer names per paper,
' and prj_layer_fno maps each name to one or more fno values. Each visibility change follows the
' same sequence: HaveLayer, then GetLayerInfo into a GLayer, then change Visiable, then
' SetLayerInfo, and often SetLayerFilter. Every query clears and refills dbData.SqlParameters
' first, because the parameter list is shared between queries.
Imports CadLib
Imports SqlDB

Public Class LayerVisibleClass


    ''' <summary>
    ''' 添加一个图层线型及颜色
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="thisLayer"></param>
    ''' <param name="dbData"></param>
    ''' <param name="fno"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetStyleByFno(ByRef CadObj As CadCore, ByRef thisLayer As CadLib.GLayer, ByRef dbData As SqlDB.DbClass, _
                                    ByVal fno As Integer)
        Dim dataThis As DataSet = Nothing
        Dim rowThis As DataRow = Nothing

        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(fno)
        ' If the style query fails, the method returns before thisLayer or the CAD layer is
        ' touched.
        If Not dbData.QueryInterfacePara("select * from prj_layer_style where fno=?", dataThis, "查询图层格式出错") Then Exit Sub
        ' Only the first row returned for this fno is used.
        rowThis = dataThis.Tables(0).Rows(0)
        ' Only the value 1 turns usestyle on. Any other number leaves it off, and the same rule
        ' applies to the selected column below.
        If CInt(rowThis.Item("usestyle")) = 1 Then
            thisLayer.UseLayerStyle = True
        Else
            thisLayer.UseLayerStyle = False
        End If

        If CInt(rowThis.Item("selected")) = 1 Then
            thisLayer.Selected = True
        Else
            thisLayer.Selected = False
        End If
        
        ' With a layer style, the pen width and colour come from this row. Without one, the flags
        ' are still saved to the layer, and the colours are loaded afterwards from prj_layer_pen.
        If thisLayer.UseLayerStyle Then
            thisLayer.GraphyPenWidth = CInt(rowThis.Item("penwidth"))
            thisLayer.GraphyPenColor = CInt(rowThis.Item("pencolor"))
            CadObj.SetLayerInfo(fno, thisLayer)
        Else
            CadObj.SetLayerInfo(fno, thisLayer)
            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add(fno)
            ' The query orders by id so that colours are added to the layer in table order.
            If Not dbData.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", dataThis, "查询图层格式出错") Then Exit Sub
            Dim rgb As String() = Nothing
            For Each rowThis In dataThis.Tables(0).Rows
                ' The color column holds text such as "255,0,128". Splitting on commas gives three
                ' parts, each converted to Byte, so a part above 255 or a non-number makes the
                ' conversion throw.
                rgb = CType(rowThis.Item("color"), String).Split(","c)
                CadObj.AddLayerColor(fno, 1, CType(rgb(0), Byte), CType(rgb(1), Byte), CType(rgb(2), Byte), 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 设置所有的图层为不可见
    ''' </summary>
    ''' <param name="dbData"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetAllLayerUnVisible(ByVal dbData As SqlDB.DbClass, ByRef CadObj As CadCore)
        Dim PaperIds As Integer() = Nothing
        Dim dataSetThis As DataSet = Nothing
        Dim rowThis As DataRow = Nothing
        Dim rowFilter As DataRow = Nothing
        Dim i, j, ii As Integer
        Dim dataLayer As DataSet = Nothing
        Dim dataFno As DataSet = Nothing
        Dim layerThis As CadLib.GLayer
        Dim fno As Integer


        dbData.SqlParameters.Clear()

        ' All paper ids are read into PaperIds first. Each paper's layers are then handled in id
        ' order.
        If Not dbData.QueryInterfacePara("select id from prj_paper order by id ", dataSetThis, "查询" & "图纸" & "表出错！") Then
            Exit Sub
        End If

        ' With no papers, nothing is changed.
        If dataSetThis.Tables(0).Rows.Count = 0 Then Exit Sub

        ReDim PaperIds(dataSetThis.Tables(0).Rows.Count - 1)

        For j = 0 To dataSetThis.Tables(0).Rows.Count - 1

            PaperIds(j) = CType(dataSetThis.Tables(0).Rows(j).Item("id"), Integer)
        Next

        For i = 0 To PaperIds.Length - 1

            dbData.SqlParameters.Clear()

            dbData.SqlParameters.Add(PaperIds(i))
            dataLayer = Nothing

            ' A failed query ends the whole method. Layers already hidden on earlier papers stay
            ' hidden.
            If Not dbData.QueryInterfacePara("select * from prj_layer_set where paperid = ? ", dataLayer, "查询图层信息") Then
                Exit Sub
            End If

            If dataLayer.Tables(0).Rows.Count = 0 Then Continue For

            For ii = 0 To dataLayer.Tables(0).Rows.Count - 1

                dataFno = Nothing
                dbData.SqlParameters.Clear()
                ' The layername of each prj_layer_set row is the key used to look up its fno
                ' values in prj_layer_fno.
                dbData.SqlParameters.Add(dataLayer.Tables(0).Rows(ii).Item("layername"))

                If Not dbData.QueryInterfacePara("select * from prj_layer_fno where name=? ", dataFno, "查询图层信息") Then
                    Exit Sub
                End If
                ' One GLayer is reused for every fno of this name, because GetLayerInfo refills it
                ' before each change.
                layerThis = New CadLib.GLayer
                For Each rowFilter In dataFno.Tables(0).Rows
                    ' For example, paper 3 with fno 25 gives layer 300025. Fno values of 100000 or
                    ' more would overlap the numbers of the next paper.
                    fno = PaperIds(i) * 100000 + CType(rowFilter.Item("fno"), Integer)
                    ' Fno values with no matching layer in the drawing are skipped.
                    If CadObj.HaveLayer(fno) = False Then Continue For
                    CadObj.GetLayerInfo(fno, layerThis)
                    layerThis.Visiable = False
                    CadObj.SetLayerInfo(fno, layerThis)
                    ' Hiding a layer also clears its filter.
                    CadObj.SetLayerFilter(fno, Nothing, False)
                Next
            Next

        Next
    End Sub


    ''' <summary>
    ''' 设置特定图层可见
    ''' </summary>
    ''' <param name="CadObj">旧的cad</param>
    ''' <param name="fno"></param>
    ''' <param name="filters"></param>
    ''' <param name="IsFiltersVisiable"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetLayerVisible(ByRef CadObj As CadCore, ByVal fno As Integer, ByVal filters As Integer(), _
                                Optional ByVal IsFiltersVisiable As Boolean = False)
        Dim layerThis As New CadLib.GLayer
        ' If the layer does not exist, nothing happens.
        If CadObj.HaveLayer(fno) = False Then Exit Sub
        CadObj.GetLayerInfo(fno, layerThis)

        ' A null or empty filters array is treated as no filter. Both branches make the layer
        ' visible and differ only in the filter passed.
        If filters Is Nothing OrElse filters.Length = 0 Then
            layerThis.Visiable = True
            CadObj.SetLayerInfo(fno, layerThis)
            CadObj.SetLayerFilter(fno, Nothing, IsFiltersVisiable)
        Else
            layerThis.Visiable = True
            CadObj.SetLayerInfo(fno, layerThis)
            CadObj.SetLayerFilter(fno, filters, IsFiltersVisiable)
        End If
    End Sub
    ''' <summary>
    ''' 设置图层可见
    ''' </summary>
    Public Shared Sub SetLayerVisible(ByVal CadObj As CadCore, ByVal fnos As Integer(), ByVal IsVisiable As Boolean)

        ' A null fnos array does nothing. Missing layers inside the array are skipped.
        If fnos Is Nothing Then Exit Sub

        Dim layerThis As New CadLib.GLayer
        Dim i As Integer

        For i = 0 To fnos.Length - 1
            If CadObj.HaveLayer(fnos(i)) = False Then Continue For

            CadObj.GetLayerInfo(fnos(i), layerThis)
            layerThis.Visiable = IsVisiable
            CadObj.SetLayerInfo(fnos(i), layerThis)
            ' Every listed layer gets the same visibility, and its filter is cleared whether it is
            ' shown or hidden.
            CadObj.SetLayerFilter(fnos(i), Nothing, False)

        Next

    End Sub

    ''' <summary>
    ''' Same loop as the overload above, but the filers array is applied to every listed layer
    ''' instead of clearing the filter.
    ''' </summary>
    Public Shared Sub SetLayerVisible(ByVal CadObj As CadCore, ByVal fnos As Integer(), ByVal fids As Integer(), _
                              ByVal filers As Integer(), ByVal IsVisiable As Boolean)

        If fnos Is Nothing Then Exit Sub

        Dim layerThis As New CadLib.GLayer
        Dim i As Integer

        For i = 0 To fnos.Length - 1

            If CadObj.HaveLayer(fnos(i)) = False Then Continue For
            CadObj.GetLayerInfo(fnos(i), layerThis)
            layerThis.Visiable = IsVisiable
            CadObj.SetLayerInfo(fnos(i), layerThis)

            ' An empty filers array is passed as Nothing, so it acts the same as a null array.
            CadObj.SetLayerFilter(fnos(i), If(filers Is Nothing OrElse filers.Length = 0, Nothing, filers), False)

        Next

    End Sub

    ''' <summary>
    ''' Restores the visibility and filters stored in prj_layer_set, but only for the given papers.
    ''' Layer numbers are built the same way as in SetAllLayerUnVisible.
    ''' </summary>
    Public Shared Sub SetfloorLayerVisible(ByVal dbdata As DbClass, ByVal CadObj As CadCore, ByVal paperids As Integer())
        Dim dataLayer As DataSet = Nothing
        Dim dataFno As DataSet = Nothing
        Dim rowThis As DataRow = Nothing
        Dim i, j As Integer
        Dim layerThis As CadLib.GLayer
        Dim fno As Integer
        Dim settings As Integer() = Nothing

        If paperids Is Nothing Then
            Exit Sub
        End If

        For i = 0 To paperids.Length - 1

            dbdata.SqlParameters.Clear()
            dbdata.SqlParameters.Add(paperids(i))
            dataLayer = Nothing

            If Not dbdata.QueryInterfacePara("select * from prj_layer_set where paperid = ? ", dataLayer, "查询图层信息") Then
                Exit Sub
            End If

            ' Papers with no layer-set rows are skipped. A failed query still ends the whole
            ' method.
            If dataLayer.Tables(0).Rows.Count = 0 Then Continue For

            For j = 0 To dataLayer.Tables(0).Rows.Count - 1
                dataFno = Nothing
                dbdata.SqlParameters.Clear()
                dbdata.SqlParameters.Add(dataLayer.Tables(0).Rows(j).Item("layername"))

                If Not dbdata.QueryInterfacePara("select * from prj_layer_fno where name=?", dataFno, "查询图层信息") Then
                    Exit Sub
                End If
                layerThis = New CadLib.GLayer
                ' A null or empty layerfilter text means the layer gets no filter. Any other text
                ' is parsed into a filter array.
                If IsDBNull(dataLayer.Tables(0).Rows(j).Item("layerfilter")) OrElse CType(dataLayer.Tables(0).Rows(j).Item("layerfilter"), String) = "" Then
                    For Each rowThis In dataFno.Tables(0).Rows
                        fno = paperids(i) * 100000 + CType(rowThis.Item("fno"), Integer)
                        If CadObj.HaveLayer(fno) = False Then Continue For
                        CadObj.GetLayerInfo(fno, layerThis)
                        ' The stored layershow value is converted to Boolean and decides whether
                        ' this layer is shown.
                        layerThis.Visiable = CType(dataLayer.Tables(0).Rows(j).Item("layershow"), Boolean)
                        CadObj.SetLayerInfo(fno, layerThis)
                        CadObj.SetLayerFilter(fno, Nothing, False)
                    Next
                Else
                    ' settings is reset before each parse so that a filter from an earlier row
                    ' cannot be passed in.
                    settings = Nothing
                    ' PaperClass.ResolveFilter turns the layerfilter text into settings, and that
                    ' one array is then given to every fno of this name.
                    PaperClass.ResolveFilter(CStr(dataLayer.Tables(0).Rows(j).Item("layerfilter")), settings)

                    For Each rowThis In dataFno.Tables(0).Rows
                        fno = paperids(i) * 100000 + CType(rowThis.Item("fno"), Integer)
                        If CadObj.HaveLayer(fno) = False Then Continue For
                        CadObj.GetLayerInfo(fno, layerThis)
                        layerThis.Visiable = CType(dataLayer.Tables(0).Rows(j).Item("layershow"), Boolean)
                        CadObj.SetLayerInfo(fno, layerThis)
                        CadObj.SetLayerFilter(fno, settings, False)
                    Next
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Hides all layers of the given papers, found the same way as above. Unlike
    ''' SetAllLayerUnVisible, it leaves each layer's filter unchanged.
    ''' </summary>
    Public Shared Sub SetfloorLayerUnVisible(ByVal dbdata As DbClass, ByVal CadObj As CadCore, ByVal paperids As Integer())
        Dim dataLayer As DataSet = Nothing
        Dim dataFno As DataSet = Nothing
        Dim rowThis As DataRow = Nothing
        Dim i, j As Integer
        Dim layerThis As CadLib.GLayer
        Dim fno As Integer

        If paperids Is Nothing Then
            Exit Sub
        End If

        For i = 0 To paperids.Length - 1

            dbdata.SqlParameters.Clear()

            dbdata.SqlParameters.Add(paperids(i))

            dataLayer = Nothing

            ' Only layername is selected, since only that column is needed to find the fno values.
            If Not dbdata.QueryInterfacePara("select layername from prj_layer_set where paperid = ? ", dataLayer, "查询图层信息") Then
                Exit Sub
            End If

            If dataLayer.Tables(0).Rows.Count = 0 Then Continue For


            For j = 0 To dataLayer.Tables(0).Rows.Count - 1

                dataFno = Nothing
                dbdata.SqlParameters.Clear()
                dbdata.SqlParameters.Add(dataLayer.Tables(0).Rows(j).Item("layername"))

                If Not dbdata.QueryInterfacePara("select fno from prj_layer_fno where name=?", dataFno, "查询图层信息") Then
                    Exit Sub
                End If
                layerThis = New CadLib.GLayer
                For Each rowThis In dataFno.Tables(0).Rows
                    ' The same paper-times-100000 numbering applies, so each paper's layers are
                    ' found only under that paper's range.
                    fno = paperids(i) * 100000 + CType(rowThis.Item("fno"), Integer)
                    If CadObj.HaveLayer(fno) = False Then Continue For
                    CadObj.GetLayerInfo(fno, layerThis)
                    layerThis.Visiable = False
                    CadObj.SetLayerInfo(fno, layerThis)
                Next
            Next
        Next

    End Sub
End Class
