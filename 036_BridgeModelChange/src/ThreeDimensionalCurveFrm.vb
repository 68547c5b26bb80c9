' Form that collects horizontal-curve rows and vertical-curve points in two grids, moves them to
' and from Excel, and builds a 3D route in Revit from them. The generate button points the Revit
' handler at this form and raises code 1, which comes back through ChangeModel into GenerateCurve.
' GenerateCurve scales the vertical points, shifts the horizontal rows relative to the first row,
' and turns the computed point lists into XYZ lists for CreateThreeLine. The selected tab sets
' curveType, which decides the grid that the add, delete and export buttons act on.
Imports Autodesk.Revit.DB
Imports DevExpress.XtraGrid.Views.Grid
Imports FuncIxreVik

''' <summary>
''' 三维曲线
''' </summary>
''' <remarks></remarks>
Public Class ThreeDimensionalCurveFrm
    Implements FuncIxreVik.IModelChangeUpdata

    ''' <summary>
    ''' 平曲线数据
    ''' </summary>
    ''' <remarks></remarks>
    Private FlatCurveDatas As New List(Of ThreeDCurveDataClass)
    ''' <summary>
    ''' Vertical-curve points as entered or imported; GenerateCurve only scales copies of them, so
    ''' these keep their original values.
    ''' </summary>
    Private VerticalCurveDatas As New List(Of MyPointZDM)

    ''' <summary>
    ''' Set by the tab-change handler; until a tab change fires, it holds the enum's default value.
    ''' </summary>
    Private curveType As CurveTypeEnum
    Private firstCurveDta As ThreeDCurveDataClass
    Public Sub ChangeModel(obj As Object) Implements FuncIxreVik.IModelChangeUpdata.ChangeModel
        ' The generate button raises this with the value 1 through the Revit handler.
        If TypeOf obj Is Integer OrElse CInt(obj) = 1 Then
            GenerateCurve()
        End If
    End Sub

    ''' <summary>
    ''' 生成路线
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GenerateCurve()
        ' Nothing is drawn without horizontal data, but an empty vertical list is still passed on.
        If FlatCurveDatas.Count = 0 Then Exit Sub
        Dim verticalCurveLst As New List(Of MyPointZDM)
        For Each pointZDM In VerticalCurveDatas
            ' Each point is copied with its values scaled by 1000, so the stored rows keep their
            ' entered values.
            verticalCurveLst.Add(GetPointZDM(pointZDM))
        Next
        Dim allVerticalCurveLst = VerticalCurve.GetAllVertiCurve(verticalCurveLst)

        Try
            firstCurveDta = FlatCurveDatas.First
            ' The X and Y of this first row are subtracted from every row below, so the route
            ' starts near the origin. This changes the stored rows in place.
            Dim firstPt = FlatCurveDatas.First.GetVector
            ' The first row's station becomes the shared start station for later calculations.
            RoadCommonClass.StartStation = CDbl(firstCurveDta.Station)
            For i As Integer = 0 To FlatCurveDatas.Count - 1
                Dim curveData = FlatCurveDatas(i)
                curveData.XCoordinate -= firstPt.X
                curveData.YCoordinate -= firstPt.Y
            Next

            Dim generateClass As New GenerateCurveComm
            Dim pointListList = generateClass.GetTheeDCurveData(FlatCurveDatas, allVerticalCurveLst)
            Dim curvePtList As New List(Of List(Of XYZ))
            ' Both the outer and the inner lists are walked backwards, so curve order and point
            ' order come out reversed.
            For i As Integer = pointListList.Count - 1 To 0 Step -1
                Dim ptList = pointListList(i)
                Dim newList As New List(Of XYZ)
                For j As Integer = ptList.Count - 1 To 0 Step -1
                    Dim pt = ptList(j)
                    ' X and Y are swapped here; for example, a computed point (10, 20, 5) becomes
                    ' XYZ(20, 10, 5).
                    newList.Add(New XYZ(pt.Y, pt.X, pt.Z))
                Next
                curvePtList.Add(newList)
            Next


            CreateThreeLine(curvePtList)
        Catch ex As Exception
            ' Any failure from offsetting to family loading ends up here as a message, and nothing
            ' further is drawn.
            MessageBox.Show(ex.Message.ToString, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' 将米转成毫米
    ''' </summary>
    ''' <param name="pointZDM"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetPointZDM(pointZDM As MyPointZDM) As MyPointZDM
        Dim index As Integer = pointZDM.Id
        Dim station As Double = pointZDM.Station
        Dim height As Double = pointZDM.Height
        Dim radius As Double = pointZDM.Radius
        ' The Id is kept and the other values are multiplied by 1000; for example, station 1.2
        ' becomes 1200 and height 35.5 becomes 35500.
        Dim resPt As New MyPointZDM With {.Id = index, .Station = station * 1000, .Height = height * 1000, .Radius = radius * 1000}
        Return resPt
    End Function


    ''' <summary>
    ''' 创建三维线
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateThreeLine(curvePtList As List(Of List(Of XYZ)))
        ' With no point lists, no family document is opened.
        If curvePtList.Count = 0 Then Exit Sub

        Dim curveFamilyName As String = "自适应公制常规模型"
        Dim curveFamilyDoc As Document = RoadCommonClass.GetFamilyDocument(curveFamilyName)

        Dim roadName = Me.tbRoadName.Text
        ' The splines are drawn into the family document before it is loaded, so the loaded family
        ' already holds them.
        RoadCommonClass.CreatehermiteSpline(curvePtList, curveFamilyDoc)

        ' The family is loaded under the name typed in the road-name box.
        RoadCommonClass.RevitDocLoadFamily(curveFamilyDoc, roadName)
    End Sub


    ''' <summary>
    ''' 添加数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If curveType = CurveTypeEnum.FlatCurve Then
            ' The new row gets the next count as a string Id, and focus moves to the last row,
            ' which is the new one.
            FlatCurveDatas.Add(New ThreeDCurveDataClass With {.Id = CStr(FlatCurveDatas.Count + 1)})
            GridView1.ClearSelection()
            GridView1.FocusedRowHandle = FlatCurveDatas.Count - 1
            GridView1.SelectRow(FlatCurveDatas.Count - 1)
            GridView1.RefreshData()
        Else
            ' In the vertical list the Id is an integer rather than a string.
            VerticalCurveDatas.Add(New MyPointZDM With {.Id = VerticalCurveDatas.Count + 1})
            GridView2.ClearSelection()
            GridView2.FocusedRowHandle = VerticalCurveDatas.Count - 1
            GridView2.SelectRow(VerticalCurveDatas.Count - 1)
            GridView2.RefreshData()
        End If
    End Sub


    ''' <summary>
    ''' 删除数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim gridView As GridView
        If curveType = CurveTypeEnum.FlatCurve Then
            gridView = GridView1
        Else
            gridView = GridView2
        End If

        ' Without a visible focused column, the delete does nothing.
        If gridView.FocusedColumn Is Nothing OrElse gridView.FocusedColumn.VisibleIndex < 0 Then
            Exit Sub
        End If

        If gridView.FocusedRowHandle < 0 Then Exit Sub
        Dim selRows = gridView.GetSelectedRows
        Dim rowId As Integer

        ' Deleting from the last selected handle back keeps the earlier handles valid. When the
        ' loop ends, rowId holds the first selected handle.
        For i As Integer = selRows.Length - 1 To 0 Step -1
            rowId = selRows(i)
            gridView.DeleteRow(rowId)
        Next

        gridView.ClearSelection()
        ' If no rows were selected, rowId stays 0, and the first row gets focus.
        gridView.FocusedRowHandle = rowId
        gridView.SelectRow(rowId)
        gridView.RefreshData()
    End Sub


    ''' <summary>
    ''' 导入Excel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Try
            ' Both lists are filled from one import. Each grid is rebound only when its list
            ' received rows.
            ExcelOperation.ImportExcelToList(FlatCurveDatas, VerticalCurveDatas)
            If FlatCurveDatas.Count > 0 Then
                gcFlatCurve.DataSource = FlatCurveDatas
                GridView1.RefreshData()
            End If
            If VerticalCurveDatas.Count > 0 Then
                gcVerticalCurves.DataSource = VerticalCurveDatas
                GridView2.RefreshData()
            End If
        Catch ex As Exception
            ' Any import error shows this message asking the user to close the file and check its
            ' format.
            MessageBox.Show("请检查导入文件是否关闭，且符合数据格式")
        End Try

    End Sub


    ''' <summary>
    ''' 导出Excel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        ' Only the grid of the selected tab is exported.
        If curveType = CurveTypeEnum.FlatCurve Then
            ExcelOperation.ExportToExcel(GridView1, "平曲线表格")
        ElseIf curveType = CurveTypeEnum.VerticalCurve Then
            ExcelOperation.ExportToExcel(GridView2, "竖曲线表格")
        End If
    End Sub

    Private Sub btnCadData_Click(sender As Object, e As EventArgs) Handles btnCadData.Click

    End Sub
    ''' <summary>
    ''' 生成路线
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnGenerateCurve_Click(sender As Object, e As EventArgs) Handles btnGenerateCurve.Click
        ' A road name is required because the loaded family is named after it.
        If String.IsNullOrEmpty(tbRoadName.Text) Then
            MessageBox.Show("请先输入路径名称")
            Exit Sub
        End If
        ' The handler target must be set before raising the event, so that ChangeModel runs on
        ' this form.
        PubModule.m_RevitHandler.mIObj = Me
        PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub XtraTabControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles XtraTabControl1.SelectedPageChanged
        ' The tab page names decide curveType; any other page leaves it unchanged.
        If XtraTabControl1.SelectedTabPage.Name = "xtbFlatCurve" Then
            curveType = CurveTypeEnum.FlatCurve
        ElseIf XtraTabControl1.SelectedTabPage.Name = "xtbVerticalCurve" Then
            curveType = CurveTypeEnum.VerticalCurve
        End If
    End Sub
End Class
