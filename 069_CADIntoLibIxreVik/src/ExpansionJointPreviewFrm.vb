' Groups the scanned drawing's lines by layer and color into grid rows, lets the user set a joint
' family type name and output color per row, and turns the rows into Revit elements. Init supplies
' the source data, and AnalyseZD or AnalysePickBox then fills m_layerDatas through AnalyseZF
' before Load binds the grid to it. The change and back buttons set this form as the shared
' handler's object and raise codes 1 and 2, which match the two branches of ChangeModel. Code 1
' cleans the lines, runs recognition, converts the joints and reports failures, while code 2 only
' stores the row settings in DataStorage.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADIntoLibIxreVik.PublicMethod
Imports CadLib
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RebarChange
Imports RebarChange.CADCommGraphyClass
Imports SqlDbOperating
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq

Public Class ExpansionJointPreviewFrm
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Pool of rows passed in by Init. AnalyseZF looks rows up here by layer name and may put the
    ''' same row objects into m_layerDatas, so changes to a row are seen through both lists.
    ''' </summary>
    Dim all_layerDatas As New List(Of LayerDataClass)   '所有的图层数据
    ''' <summary>
    ''' Rows shown in the grid and converted: at most one per layer and color pair, filled only by
    ''' AnalyseZF.
    ''' </summary>
    Dim m_layerDatas As New List(Of LayerDataClass)
    ''' <summary>
    ''' Family type names offered in the row combo box and the batch form, filled on Load.
    ''' </summary>
    Dim typeNames As New List(Of String)
    Public PickedBox As PickedBox   '扫描时拾取的图纸范围
    ''' <summary>
    ''' Layer names used as keys into lineColorDic; it is a VB Collection, so it is indexed from 1.
    ''' </summary>
    Dim zFCol As Collection '柱家属图层集合
    Dim lineColorDic As Dictionary(Of String, Dictionary(Of Color, List(Of Curve))) '图层下所有线按颜色分组的字典
    ''' <summary>
    ''' Substrings used to pick family types: a type qualifies when its name contains any of them.
    ''' </summary>
    Dim keyStrs As New List(Of String)


    Dim floorSlabShapeDatas As New List(Of FloorSlabShapeDataClass)
    Dim expansionJointDatas As New List(Of ExpansionJointDataClass)

    Dim succeedElemList As New List(Of Element) '成功列表

    ''' <summary>
    ''' Replaced with a new list at the start of every conversion run, so entries passed in through
    ''' Init are not carried into the run's report.
    ''' </summary>
    Dim mReFailList As List(Of InspectClass)    '识别时有问题的图元

    ''' <summary>
    ''' Parent form: it is made visible again whenever this form closes or goes back, and it
    ''' receives the list of created elements.
    ''' </summary>
    Shadows ExpansionJointChangeFrm As ExpansionJointChangeFrm
    ''' <summary>
    ''' Must run before AnalyseZD, AnalysePickBox and Load, which read these fields; the lists and
    ''' collection are stored by reference.
    ''' </summary>
    Public Sub Init(zFCol As Collection, lineColorDic As Dictionary(Of String, Dictionary(Of Color, List(Of Curve))), layerDatas As List(Of LayerDataClass), keyStrs As List(Of String), mReFailList As List(Of InspectClass), ExpansionJointChangeFrm As ExpansionJointChangeFrm)
        Me.zFCol = zFCol
        Me.all_layerDatas = layerDatas
        Me.lineColorDic = lineColorDic
        Me.keyStrs = keyStrs
        Me.mReFailList = mReFailList
        Me.ExpansionJointChangeFrm = ExpansionJointChangeFrm
    End Sub
    ''' <summary>
    ''' Code 1 runs the whole conversion and code 2 only caches the UI settings; any other value
    ''' does nothing, and a value CInt cannot convert throws.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If CInt(obj) = 1 Then
            Dim beginTime As Date = Date.Now
            Dim progress As New MarqueeProgressClass
            progress.StartProgress("正在进行分隔缝转化")

            mReFailList = New List(Of InspectClass)

            '对大量线进行清理重叠线
            For Each layerData In m_layerDatas

                ' Each layer's lines are deduplicated separately, and the surviving objects
                ' replace objs in place on the shared row.
                Dim graphlst As List(Of GraphicsBlock) = layerData.objs

                ' The same two tree settings are used for every layer.
                Dim quad As New QuadTreeClass
                quad.tem = 5000
                quad.MinLen = 10000
                For Each obj In graphlst
                    quad.InsertObj(obj)
                Next

                quad = RebarChange.CADCommGraphyClass.DeleteLineByOver(quad)

                layerData.objs = quad.GetAllGraphy.Values.ToList


            Next


            ' All layers' cleaned lines are flattened into one list, so fill detection sees the
            ' whole drawing at once.
            Dim CadObjs As New List(Of GraphicsBlock)
            CadObjs.AddRange(m_layerDatas.SelectMany(Function(x) x.objs))

            '开始扫描计算
            Dim ExpansionJointRecognition As New ExpansionJointRecognition

            '获取顶面板填充
            floorSlabShapeDatas = ExpansionJointRecognition.GetFloorSlabShapeData(CadObjs)
            ' PickedBox is a public field and stays Nothing unless the caller sets it before this
            ' runs.
            ExpansionJointRecognition.PickedBox = Me.PickedBox
            ExpansionJointRecognition.InitData(m_layerDatas, floorSlabShapeDatas)
            '返回数据

            Try
                ' If recognition throws, expansionJointDatas is emptied, so conversion does not
                ' run on data from an earlier run.
                expansionJointDatas = ExpansionJointRecognition.ExpansionJointChangeMain
            Catch ex As Exception
                expansionJointDatas = New List(Of ExpansionJointDataClass)
                TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
            End Try
            ' A single Transaction object serves two phases that are committed separately, so the
            ' elements created by conversion exist in the document before the intersection cleanup
            ' runs.
            Dim tran As Transaction
            tran = New Transaction(m_doc, "Recognition")
            Try
                tran.Start()
                '转化数据
                succeedElemList = ComChange(expansionJointDatas)
            Catch ex As Exception
                Me.Focus()
                TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
            Finally
                ' Commit sits in Finally, so whatever the conversion created before an exception
                ' is kept rather than rolled back.
                tran.Commit()
            End Try


            '将线转化之后消除多余的线
            Dim new_view3D As View3D = RevitLibIxreVik.RevitClass.Create3DView(m_doc, "临时三维视图")
            Try
                tran.Start()
                ' Errors from the cleanup are swallowed, and the transaction still commits.
                RevitCPUClass.DeleteLineElemtByIntersects(m_doc, succeedElemList, new_view3D, 0.164042)
            Catch ex As Exception

            Finally
                tran.Commit()
            End Try

            progress.EndProgress()
            Dim endTime As Date = Date.Now
            Dim timeCha As TimeSpan = endTime.Subtract(beginTime)
            ' Only the hours, minutes and seconds parts are shown, so a 75-second run reads as
            ' 0时1分15秒.
            TaskDialog.Show("提示", "成功识别" & succeedElemList.Count.ToString + "个分隔缝" & vbCrLf & "时间：" & timeCha.Hours & "时" & timeCha.Minutes & "分" & timeCha.Seconds & "秒")

            ' With the check box cleared, no missing-line check, inspection form or cache step
            ' runs.
            If Me.ExpansionJointChangeFrm.check_show.Checked = False Then
                Me.Close()

                Me.ExpansionJointChangeFrm.Visible = True
                Me.ExpansionJointChangeFrm.succeedElemList = Me.succeedElemList
            Else
                '获取所有ID
                ExpansionJointRecognition.useLineIds = ExpansionJointRecognition.useLineIds.Distinct.ToList

                '将筛选集合中的ID挨个判断是否包含在所有ID集合，若不包含则代表在生成时被删除
                For Each dataItem In ExpansionJointRecognition.EJGraphyDataDic


                    ' Any recognized graphic whose key no joint used is reported as NonLineErr,
                    ' together with its object.
                    If ExpansionJointRecognition.useLineIds.Contains(dataItem.Key) Then
                        Continue For
                    End If

                    Dim not_obj = dataItem.Value.Obj
                    Dim error_statement As New InspectClass
                    error_statement.ErrList.Add(IssueEnum.NonLineErr)
                    error_statement.NoUseObj = not_obj
                    mReFailList.Add(error_statement)


                Next


                ' With no failures, the form returns straight to the parent without opening the
                ' inspection form or caching.
                If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
                    Me.Close()

                    Me.ExpansionJointChangeFrm.Visible = True
                    Me.ExpansionJointChangeFrm.succeedElemList = Me.succeedElemList
                Else
                    ' The lookup uses the form name, so an inspection form that is already open is
                    ' brought forward and no second one is created.
                    Dim InspectForm_form As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")

                    If InspectForm_form Is Nothing OrElse InspectForm_form.IsDisposed Then
                        Dim form = New InspectForm
                        form.InspectType = "机场"
                        form.Init(mReFailList, "分隔缝")
                        ' The form is shown only when it reports errors; the shared handler then
                        ' points at it instead of this form.
                        If form.IsExistErr Then
                            FuncIxreVik.PubModule.m_RevitHandler.mIObj = form
                            form.Show(New PeltaTia.WindowsHandler)
                        End If
                    Else
                        InspectForm_form.Activate()
                        InspectForm_form.WindowState = FormWindowState.Normal
                    End If
                    AnalogButton.AnalogButton.SetOk()
                    Me.Close()
                    Me.ExpansionJointChangeFrm.Visible = True
                    Me.ExpansionJointChangeFrm.succeedElemList = Me.succeedElemList
                    '缓存到Datastorage
                    CacheUIDataToSql()
                End If
            End If

        ElseIf CInt(obj) = 2 Then
            '在返回去之前先将UI数据缓存
            CacheUIDataToSql()
        End If
    End Sub

    ''' <summary>
    ''' Builds the converter from the current failure list, the recognition data and the keywords,
    ''' and returns the elements it created.
    ''' </summary>
    Private Function ComChange(recognitionDatas As List(Of ExpansionJointDataClass)) As List(Of Element)
        Dim ExpansionJointChange As New ExpansionJointChange
        ExpansionJointChange.Init(Me.mReFailList, recognitionDatas, Me.keyStrs)
        Dim AllSucceedElemList As List(Of Element) = ExpansionJointChange.ChangeExpansionJoint()
        Return AllSucceedElemList
    End Function
    Public Function GetSucceedElems() As List(Of Element)
        Return Me.succeedElemList
    End Function

    ''' <summary>
    ''' Caller must set this before the back or failure path runs, because CacheUIDataToSql reads
    ''' and writes DataStorage entries through it.
    ''' </summary>
    Public m_data As RevitLibIxreVik.DataSaveInDataStorage
    '获取族类型中包含分隔缝的名称集合
    Private Function GetElementTypeNames() As List(Of String)
        Dim collector As New FilteredElementCollector(m_doc)
        collector.OfCategory(BuiltInCategory.OST_StructuralFraming).OfClass(GetType(FamilySymbol))
        Dim allTypes As List(Of Element) = collector.ToList

        Dim familyNames As New List(Of String)
        ' The loop walks backward, so names come out in reverse collector order; a name repeated
        ' across families is added once per family.
        For i As Integer = allTypes.Count - 1 To 0 Step -1

            Dim elem As Element = allTypes(i)
            Dim isFitr As Boolean = keyStrs.Exists(Function(x) elem.Name.Contains(x))
            If isFitr = False Then
                Continue For
            End If

            familyNames.Add(elem.Name)
        Next
        Return familyNames
    End Function
    Private Sub ExpansionJointPreviewFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AnalogButton.AnalogButton.SetOk()

        typeNames = GetElementTypeNames()

        ' The grid is bound to the live m_layerDatas list, so rows must be gathered by AnalyseZD
        ' or AnalysePickBox before Load.
        GridControl1.DataSource = m_layerDatas
        GridView1.RefreshData()

    End Sub

    Private Sub btn_change_Click(sender As Object, e As EventArgs) Handles btn_change.Click
        AnalogButton.AnalogButton.SetOk()
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        ' Code 1 is handled by the first branch of ChangeModel, which performs the conversion.
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)

    End Sub

    '将UI数据缓存到datastorage
    Private Sub CacheUIDataToSql()
        '先将datastorage中之前的分隔缝信息进行删除
        Dim DataStorageDic As Dictionary(Of String, String) = m_data.GetPropertyDic()
        Dim keys = DataStorageDic.Keys.ToArray
        Dim tran As New Transaction(m_doc, "保存数据集")
        Try

            tran.Start()
        For j As Integer = 0 To DataStorageDic.Count - 1

            ' Entries other than separation-joint ones in the same DataStorage are left untouched.
            If DataStorageDic.Keys(j).Contains("分隔缝颜色") = False Then
                Continue For
            End If

            ' The key's suffix is converted implicitly to Integer; a non-numeric suffix throws,
            ' which is caught below and rolls everything back.
            Dim TextNumber As Integer = DataStorageDic.Keys(j).Replace("分隔缝颜色", "")

            ' Entries left over from a longer earlier list are blanked: if 5 rows were cached
            ' before and 3 exist now, indexes 3 and 4 are set to empty.
            If TextNumber >= m_layerDatas.Count Then
                m_data.SetPropertyValue(DataStorageDic.Keys(j), "")

            End If
        Next
            ' Every current row is rewritten by index, so the key for a row depends on its grid
            ' order.
            For i As Integer = 0 To m_layerDatas.Count - 1
                Dim layDatas = m_layerDatas(i)
                Dim expansionjointName = layDatas.ExpansionJointName
                Dim color = ""
                color = layDatas.ChangeColor.R.ToString + "." + layDatas.ChangeColor.G.ToString + "." + layDatas.ChangeColor.B.ToString

                m_data.SetPropertyValue("分隔缝颜色" + i.ToString, expansionjointName + color)
            Next
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a row with two positional ? parameters; the shared parameter collection is cleared
    ''' first so values from an earlier call are not sent.
    ''' </summary>
    Private Sub Updateins_fm_bjsb_history(ByVal typeName As String, color As String)

        Dim strSql As String = "insert into expansionjoint_data values(?,?)"


        '清空g_db.SqlParameters集合
        g_db.SqlParameters.Clear()
        '添加需要的参数
        g_db.SqlParameters.Add(typeName, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(color, Nothing, Nothing, Nothing)
        '执行添加操作
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)

    End Sub

    Private Sub btn_back_Click(sender As Object, e As EventArgs) Handles btn_back.Click
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        ' Code 2 makes ChangeModel cache the settings before this form closes.
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)

        Me.Close()
        Me.ExpansionJointChangeFrm.Visible = True
    End Sub

    Private Sub btn_allSelect_Click(sender As Object, e As EventArgs) Handles btn_allSelect.Click
        GridView1.SelectAll()
    End Sub

    Private Sub btn_unAllSelect_Click(sender As Object, e As EventArgs) Handles btn_unAllSelect.Click
        ' Each row is unselected by index, so rows not shown in the view are not touched.
        For i As Integer = 0 To GridView1.RowCount - 1
            GridView1.UnselectRow(i)
        Next
    End Sub
    '批量修改
    Private Sub btn_batch_Click(sender As Object, e As EventArgs) Handles btn_batch.Click
        If GridView1.SelectedRowsCount <= 0 Then
            Return
        End If
        Dim frm As New ExpansionJointBatchFrm
        ' The batch dialog opens only when IsFromOpen returns False for it.
        If Not IsFromOpen(frm) Then

            frm.Init(Me.typeNames)
            If frm.ShowDialog = DialogResult.OK Then


                Dim rowIndexs As Integer() = GridView1.GetSelectedRows
                For Each rowIndex As Integer In rowIndexs
                    Dim lay = GridView1.GetRow(rowIndex)
                    Dim layerdata = DirectCast(lay, LayerDataClass)

                    layerdata.ChangeColor = frm.ColorEdit1.Color
                    ' The name is left alone when the combo box shows "不修改"; the color is applied
                    ' regardless.
                    If frm.ComboBoxEdit1.Text <> "不修改" Then
                        layerdata.ExpansionJointName = frm.ComboBoxEdit1.Text
                    End If
                Next
            End If
        End If
        ' Runs even when the dialog is cancelled, so the grid repaints in either case.
        GridView1.RefreshData()

    End Sub

    '导入xml
    Private Sub btn_import_Click(sender As Object, e As EventArgs) Handles btn_import.Click
        GetXmlData()
    End Sub
    ''' <summary>
    ''' Reads the format written by CreateXmlFile and updates only rows whose layer names match;
    ''' rows not in the file keep their values.
    ''' </summary>
    Private Sub GetXmlData()
        Dim myopenfiledialog1 As New OpenFileDialog()

        myopenfiledialog1.Title = "导入xml文件"  '设置open对话框标题
        myopenfiledialog1.Filter = "xml文件(*.xml) |*.xml"  '筛选条件
        If myopenfiledialog1.ShowDialog() = DialogResult.OK Then
            Dim path As String = myopenfiledialog1.FileName 'path为文件路径
            Dim doc As XElement = XElement.Load(path)  '装载Xml文件
            For Each ParamsElem In doc.Elements("Params")
                Dim params = ParamsElem.Elements("Param")
                For Each param In params
                    Dim LayerName = param.Attribute("LayerName").Value
                    Dim LayerColor = param.Attribute("LayrColor").Value
                    Dim ExpansionJointName = param.Attribute("ExpansionJointName").Value
                    Dim ChangeColor = param.Attribute("ChangeColor").Value

                    Dim findLayerData = m_layerDatas.Find(Function(x)
                                                              ' Names are compared after the first dash, so
                                                              ' "A-WALL" matches "B-WALL"; IndexOf returns -1 when
                                                              ' there is no dash, which makes the whole name
                                                              ' count.
                                                              If x.LayerName.Substring(x.LayerName.IndexOf("-"c) + 1) = LayerName.Substring(LayerName.IndexOf("-"c) + 1) Then
                                                                  Return True
                                                              End If
                                                          End Function)
                    If findLayerData Is Nothing Then
                        Continue For
                    End If
                    findLayerData.ExpansionJointName = ExpansionJointName
                    ' ChangeColor holds "R,G,B" as written on export, so "255,0,0" becomes red.
                    Dim colorParts = ChangeColor.Split(","c).ToList
                    findLayerData.ChangeColor = System.Drawing.Color.FromArgb(CInt(colorParts(0)), CInt(colorParts(1)), CInt(colorParts(2)))
                Next
            Next
            GridView1.RefreshData()
        End If
    End Sub

    '导出xml
    Private Sub btn_export_Click(sender As Object, e As EventArgs) Handles btn_export.Click
        CreateXmlFile()
    End Sub
    ''' <summary>
    ''' Writes one Param per grid row under root/Params, with both colors as comma-separated R,G,B;
    ''' the LayrColor attribute name is spelled the same way the import reads it.
    ''' </summary>
    Private Sub CreateXmlFile()
        Dim myOpenFileDialog As New SaveFileDialog
        myOpenFileDialog.Title = "导出xml文件"  '设置open对话框标题
        myOpenFileDialog.Filter = "xml文件(*.xml) |*.xml"  '筛选条件
        If myOpenFileDialog.ShowDialog() = DialogResult.OK Then
            Dim xml As XmlDocument = New XmlDocument
            Dim root As XmlElement = xml.CreateElement("root") '创建根节点
            xml.AppendChild(root)
            Dim ProjectElem As XmlElement
            ProjectElem = xml.CreateElement("Params")
            ProjectElem.SetAttribute("Name", "分隔缝配置")
            root.AppendChild(ProjectElem)
            For Each lay In m_layerDatas
                Dim name = lay.LayerName
                Dim LayerColor = lay.LayerColor
                Dim ExpansionJointName = lay.ExpansionJointName
                Dim ChangeColor = lay.ChangeColor

                Dim ParamElem As XmlElement = xml.CreateElement("Param")

                ParamElem.SetAttribute("LayerName", name)
                ParamElem.SetAttribute("LayrColor", LayerColor.R.ToString + "," + LayerColor.G.ToString + "," + LayerColor.B.ToString)
                ParamElem.SetAttribute("ExpansionJointName", ExpansionJointName)
                ParamElem.SetAttribute("ChangeColor", ChangeColor.R.ToString + "," + ChangeColor.G.ToString + "," + ChangeColor.B.ToString)
                ProjectElem.AppendChild(ParamElem)
            Next
            xml.Save(myOpenFileDialog.FileName)

        End If
    End Sub

    ''' <summary>
    ''' Combo items are rebuilt each time focus moves. If row A already uses type T1, focusing row B
    ''' leaves T1 out, while focusing row A still lists T1.
    ''' </summary>
    Private Sub GridView1_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        '聚焦行变化设置repositoryItemComboBox集合，使得不同行在生成的分隔缝族类型中只包含其所在的行

        Dim focusedLayerData = DirectCast(GridView1.GetRow(GridView1.FocusedRowHandle), LayerDataClass)

        RepositoryItemComboBox1.Items.Clear()
        For Each name As String In typeNames

            Dim isExist As Boolean = False
            isExist = m_layerDatas.Any(Function(layerData As LayerDataClass) As Boolean


                                           ' Rows with the same layer name count as the focused
                                           ' row, so rows split by color from one layer do not
                                           ' hide each other's types.
                                           If layerData.ExpansionJointName = name AndAlso layerData.LayerName <> focusedLayerData.LayerName Then
                                               Return True
                                           Else
                                               Return False

                                           End If
                                       End Function)

            If isExist Then
                Continue For


            End If
            RepositoryItemComboBox1.Items.Add(name)

        Next

    End Sub

    Private Sub GridView1_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles GridView1.RowCellStyle
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If view IsNot Nothing AndAlso e.Column.FieldName = "LayerColor" Then '' Grid中对应的属性名

            Dim lay = GridView1.GetRow(e.RowHandle)
            Dim layerdata = DirectCast(lay, LayerDataClass)
            Dim color As System.Drawing.Color = layerdata.LayerColor
            ' Back and fore colors are the same, so the cell shows a solid swatch of the layer
            ' color and no readable text.
            e.Appearance.BackColor = color
            e.Appearance.ForeColor = color
        End If

    End Sub


    '点选分组
    Private Sub AnalyseZF(obj As GraphicsBlock, layername As String, color As Color)
        If TypeOf obj Is PolyLineBlock OrElse TypeOf obj Is ArcBlock Then
            Dim selLayerData = all_layerDatas.Find(Function(x) x.LayerName = layername)
            If selLayerData Is Nothing Then
                Return
            End If

            '如果预览颜色为空或者相等才进行添加，如果不相等则新增一个分隔缝数据
            If selLayerData.LayerColor.Equals(New System.Drawing.Color) OrElse selLayerData.LayerColor = System.Drawing.Color.FromArgb(color.Red, color.Green, color.Blue) Then
                selLayerData.objs.Add(obj)
                selLayerData.LayerColor = System.Drawing.Color.FromArgb(color.Red, color.Green, color.Blue)
                ' The base row is added to the grid list only once, even though many lines pass
                ' through here.
                If m_layerDatas.Find(Function(x) x.LayerName = layername) Is Nothing Then
                    m_layerDatas.Add(selLayerData)
                End If

            Else
                Dim newColor As System.Drawing.Color = System.Drawing.Color.FromArgb(color.Red, color.Green, color.Blue)
                Dim lind As LayerDataClass = m_layerDatas.Find(Function(x) x.LayerName = layername AndAlso x.LayerColor = newColor)
                If lind Is Nothing Then
                    ' A row split off by color inherits the base row's layer and type name.
                    lind = New LayerDataClass(selLayerData.LayerName, selLayerData.ExpansionJointName)
                    lind.LayerColor = newColor
                    m_layerDatas.Add(lind)
                End If
                lind.objs.Add(obj)
            End If
        End If

    End Sub
    '框选分组
    Public Sub AnalysePickBox(mbr As MBRDoubleVar)

        If zFCol Is Nothing Then
            Return
        End If
        Dim count = zFCol.Count

        For item As Integer = 1 To count
            Dim key As String = zFCol.Item(item)
            Dim linesDic As Dictionary(Of Color, List(Of Curve)) = Nothing

            ' Layers in the collection that have no lines in the dictionary are skipped.
            If lineColorDic.TryGetValue(key, linesDic) = False Then
                Continue For
            End If

            For Each keyvalue In linesDic

                Dim lines As List(Of Curve) = keyvalue.Value.ToList
                Dim lineColor As Color = keyvalue.Key

                For Each gjLine In lines

                    ' Curves that cannot be converted come back as Nothing and are skipped.
                    Dim obj As GraphicsBlock = CADConvertClass.GetGraphyByGJElem(gjLine)
                    If obj Is Nothing Then
                        Continue For
                    End If

                    Dim smbr = GetGraphyMBR(obj)

                    If OverlayClass.IsMbrOver(mbr, smbr) Then
                        Call AnalyseZF(obj, key, lineColor)
                    End If

                Next
            Next


        Next


    End Sub

    ''' <summary>
    ''' Groups every line of every listed layer, with no area filter.
    ''' </summary>
    Public Sub AnalyseZD()
        If zFCol Is Nothing Then
            Return
        End If
        Dim count = zFCol.Count

        For item As Integer = 1 To count
            Dim key As String = zFCol.Item(item)
            Dim linesDic As Dictionary(Of Color, List(Of Curve)) = Nothing

            If lineColorDic.TryGetValue(key, linesDic) = False Then
                Continue For
            End If

            For Each keyvalue In linesDic

                Dim lines As List(Of Curve) = keyvalue.Value.ToList
                Dim lineColor As Color = keyvalue.Key

                For Each gjLine In lines

                    Dim obj As GraphicsBlock = CADConvertClass.GetGraphyByGJElem(gjLine)
                    If obj Is Nothing Then
                        Continue For
                    End If

                    Call AnalyseZF(obj, key, lineColor)

                Next
            Next


        Next

    End Sub

    Private Sub ExpansionJointPreviewFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing by any route, including the window's close box, brings the parent form back.
        Me.ExpansionJointChangeFrm.Visible = True
    End Sub
End Class
