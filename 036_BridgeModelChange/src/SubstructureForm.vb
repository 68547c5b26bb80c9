' Builds a table of bridge substructure placements (piles, piers, tie beams, cap beams, bearing
' pads and abutment parts) along a picked route curve from a two-sheet spreadsheet, then hands
' that table to an external event handler that creates the model. On load the form picks the
' route, loads the bridge families from disk and reads each generic-model type's parameters into
' paradata. Importing a workbook fills listExcelClass from the second sheet and listOriginClass
' from the first, and TransInfoClass turns them into PipeCapClass rows shown in GridControl1.
' Parameters travel as "name:value,name:value" strings built by TransToInfo or GetExcelFamilyPara
' and split by DealWithInfo. The combo boxes, the two grids and the isrowclick flag keep the
' selected row's family type and parameters in step.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports System.IO
Imports FuncIxreVik
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.HSSF.UserModel
Imports GraphicsMathLib
Public Class SubstructureForm
    ''' <summary>
    ''' These initializers read PublicModule when the form is constructed, so PublicModule.doc and
    ''' PublicModule.commandData must already be set before the form is created.
    ''' </summary>
    Public Doc As Document = PublicModule.doc
    Public commandData As ExternalCommandData = PublicModule.commandData
    Public uidoc As UIDocument = commandData.Application.ActiveUIDocument
    ''' <summary>
    ''' Maps each family's ElementId to the ids of its FamilySymbols; GetComboboxData fills it,
    ''' cbox2 lists its keys by family name and cbox3 lists the type names of one key.
    ''' </summary>
    Public FamDica As Dictionary(Of ElementId, List(Of ElementId)) = New Dictionary(Of ElementId, List(Of ElementId))
    Public MHandler As StructureCreate = New StructureCreate
    ''' <summary>
    ''' Revit only allows model changes from a valid API context, so creation is deferred: the
    ''' buttons configure MHandler and call Raise, and Revit runs the handler afterwards.
    ''' </summary>
    Public MExEvent As ExternalEvent = ExternalEvent.Create(MHandler)
    ''' <summary>
    ''' listExcelClass holds per-family parameter sets from the second sheet and listOriginClass one
    ''' placement record per coordinate row from the first sheet; both are cleared and refilled on
    ''' every import.
    ''' </summary>
    Public listExcelClass As List(Of ExcelClass) = New List(Of ExcelClass)
    Public listOriginClass As List(Of originClass) = New List(Of originClass)
    ''' <summary>
    ''' Keyed by FamilySymbol name; GetPara rebuilds it from the families, importBTn replaces it,
    ''' and the placement methods write computed heights and spacings into its lists so the
    ''' parameter grid shows them.
    ''' </summary>
    Public paradata As Dictionary(Of String, List(Of ParaClass)) = New Dictionary(Of String, List(Of ParaClass))
    Public excelparadata As Dictionary(Of String, List(Of ParaClass)) = New Dictionary(Of String, List(Of ParaClass))
    ''' <summary>
    ''' Route curve along which every station is measured; set in Bridge_Load and read by dxz, qt
    ''' and SingleFLs.
    ''' </summary>
    Public listlinr As Curve = Nothing
    Public selectReferenceid As ElementId = Nothing
    Friend Const phx As Integer = 1 '盖梁A截面支座区域对齐点的箱室号
    Friend Const phy As Double = 0.99 '盖梁A截面支座区域对齐点偏离桥墩对齐点的距离，单位m
    Friend Const zdk As Double = 0.3 '支点块高度
    Friend Const ydk As Double = 0.6 '约束板高度
    ''' <summary>
    ''' Meters-to-feet factor (1/0.3048): spreadsheet lengths are multiplied by it before use with
    ''' Revit's internal foot units, and 0.3048 is used for the reverse direction.
    ''' </summary>
    Private Const TRANS As Double = 3.2808398950131235
    ''' <summary>
    ''' Set when a grid row gains focus so the next cbox3 change shows that row's own parameters
    ''' instead of overwriting the row with family defaults; cleared by that handler and by the add
    ''' and delete buttons.
    ''' </summary>
    Public isrowclick As Boolean = False
#Region "数据读取"

    ''' <summary>
    ''' Order matters here: families are loaded before GetPara so newly loaded types appear in
    ''' paradata, and GetPara runs before GetComboboxData because selecting the first family calls
    ''' SetParaData, which reads paradata.
    ''' </summary>
    Private Sub Bridge_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Cancelling the pick throws, which sends control to the Catch that closes the form.
            Dim reference2 = uidoc.Selection.PickObject(ObjectType.Element, "请选择路径线")
            Dim e2 = Doc.GetElement(reference2.ElementId)
            selectReferenceid = e2.Id
            listlinr = RoadCommonClass.GetHermiteSpline(e2)
            ' Reversing makes normalized parameter 0 the other end of the curve, so station
            ' distances are measured from that end and the tangent, and with it the side each
            ' lateral offset goes to, is flipped.
            listlinr = listlinr.CreateReversed

        Catch ex As Exception
            Me.Close()
        End Try
        Loadfamily()
        GetPara(1)
        GetComboboxData()
    End Sub

    ''' <summary>
    ''' Para 参数 ，Dataval 参数值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetPara(Optional value As Integer = 0)
        ' Each generic-model type's family is opened as a family document, the chosen parameters
        ' are read from its current type, and the list is stored under the type name; when two
        ' types share a name the first one is kept.
        paradata.Clear()
        Dim elelist As List(Of Element) = New FilteredElementCollector(Doc).OfCategory(BuiltInCategory.OST_GenericModel).OfClass(GetType(FamilySymbol)).ToList()
        For Each ele In elelist
            Dim symbo As FamilySymbol = ele
            Dim doc1 As Document = symbo.Document
            doc1 = Doc.EditFamily(symbo.Family)
            Dim paralist As IList(Of FamilyParameter) = doc1.FamilyManager.GetParameters()
            Dim classlist As List(Of ParaClass) = New List(Of ParaClass)
            For Each para In paralist '自定义组和默认组的参数才会出现在实例属性里
                ' Only parameters in these two parameter groups are kept. Values are read as
                ' display strings, so formatting such as a degree sign can appear in them.
                If para.Definition.ParameterGroup = -5000101 Or para.Definition.ParameterGroup = -5000173 Then
                    Dim presnumber As String = ""
                    classlist.Add(New ParaClass(para.Definition.Name, doc1.FamilyManager.CurrentType.AsValueString(para)))
                End If
            Next
            ' Close(False) discards the family document, so reading parameters leaves no edits
            ' behind.
            doc1.Close(False)
            If Not paradata.ContainsKey(symbo.Name) Then
                paradata.Add(symbo.Name, classlist)
            End If
        Next
    End Sub
    Private Sub Loadfamily()
        Dim tran As Transaction = New Transaction(Doc, "load")
        tran.Start()
        ' File names, without extension, expected under the add-in's RFA folder; each one not
        ' already present is loaded inside this single transaction.
        Dim familist As String() = {"背墙", "挡块（桥台）", "典型承台", "典型墩系梁", "典型桩-桥台", "典型肋身", "典型桥墩", "典型桩", "典型桩系梁", "垫石", "耳墙", "盖梁", "工字承台", "台帽", "台帽及耳背墙"}
        For Each az In familist
            ' A family counts as present when a Family element of the filtered category has
            ' exactly this name.
            Dim fami As Family = New FilteredElementCollector(Doc).OfCategory(BuiltInCategory.OST_GenericAnnotation).OfClass(GetType(Family)).FirstOrDefault(Function(f) f.Name.Equals(az))
            If fami Is Nothing Then
                ' Path is <assembly folder>\RFA\<Revit version number>\桥梁族\<name>.rfa, so each
                ' Revit version reads its own family files.
                Dim path_family = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\RFA\" + Doc.Application.VersionNumber + "\桥梁族\" + az + ".rfa"
                Dim fami1 As Family = Nothing
                Doc.LoadFamily(path_family, fami1)
            End If
        Next
        tran.Commit()
    End Sub

    ''' <summary>
    ''' 从项目中获取可用的族
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetComboboxData()
        ' Rebuilds the family grouping from scratch so types added or removed since the last call
        ' are reflected; with no generic-model types the combo box stays empty.
        FamDica.Clear()
        cbox2.Properties.Items.Clear()
        Dim elelist As List(Of Element) = New FilteredElementCollector(Doc).OfCategory(BuiltInCategory.OST_GenericModel).OfClass(GetType(FamilySymbol)).ToList()
        If elelist.Count = 0 Then
            Return
        End If
        For Each ele In elelist
            Dim symbo As FamilySymbol = ele
            Dim famid As ElementId = symbo.Family.Id
            If Not FamDica.ContainsKey(famid) Then
                FamDica.Add(famid, New List(Of ElementId))
            End If
            ' Example: family F with types A and B gives FamDica(F.Id) = {A.Id, B.Id}, and F's
            ' name appears once in cbox2.
            FamDica(famid).Add(ele.Id)
        Next

        For Each famid In FamDica.Keys
            Dim elename As String = Doc.GetElement(famid).Name
            cbox2.Properties.Items.Add(elename)
        Next
        If FamDica.Count = 0 Then
            Return
        End If
        ' Selecting index 0 fires cbox2_SelectedIndexChanged, which fills cbox3 with the first
        ' family's types before the parameter grid is filled below.
        cbox2.SelectedIndex = 0
        cbox2.Text = cbox2.Properties.Items(0)
        ' Keys(0) is the first family added, since the dictionary was cleared and only appended
        ' to.
        cbox2.Tag = FamDica.Keys(0)
        Dim firid As ElementId = FamDica.Keys(0)
        SetParaData(firid)
    End Sub

    ''' <summary>
    ''' paradata is keyed by type name while eleid names a family, so parameters are found only when
    ''' one of the family's types has the same name as the family; otherwise the grid is emptied.
    ''' </summary>
    Private Sub SetParaData(eleid As ElementId)
        Dim fa As Family = Doc.GetElement(eleid)
        If Not paradata.ContainsKey(fa.Name) Then
            GridControl2.DataSource = Nothing
            Exit Sub                            '若族不存在，则退出，显示空白参数列表
        End If
        GridControl2.DataSource = paradata(fa.Name)
    End Sub

    ''' <summary>
    ''' Returns False when the dialog is cancelled or the file cannot be opened for reading;
    ''' otherwise both lists are cleared and refilled, parameters from sheet index 1 and placements
    ''' from sheet index 0, and True is returned.
    ''' </summary>
    Private Function GetExcelData() As Boolean
        Dim mFileDialog As OpenFileDialog = New OpenFileDialog
        mFileDialog.Filter = "Excel(*.xlsx)|*.xlsx|Excel(*.xls)|*.xls"
        If mFileDialog.ShowDialog() = DialogResult.Cancel Then
            Return False
        End If
        Dim fileExt As FileStream
        Try
            fileExt = New FileStream(mFileDialog.FileName, FileMode.Open, FileAccess.Read)
        Catch
            MsgBox("该文件被另一程序打开", vbOKOnly, "提示")
            Return False
        End Try
        Dim book As IWorkbook
        ' The extension picks the reader: .xlsx uses the XSSF (OOXML) workbook, anything else the
        ' HSSF (binary .xls) workbook.
        If Path.GetExtension(mFileDialog.FileName).ToLower = ".xlsx" Then
            book = New NPOI.XSSF.UserModel.XSSFWorkbook(fileExt)
        Else
            book = New HSSFWorkbook(fileExt)
        End If
        If (book Is Nothing) Then
            Return False
        End If
        listExcelClass.Clear()
        listOriginClass.Clear()

        GetParaExcel(book, listExcelClass)
        GetCoordExcel(book, listOriginClass)
        Return True
    End Function

    ''' <summary>
    ''' Reads placement rows from the first sheet after the header. Only rows whose first cell lies
    ''' in a merged region are read; that merged cell gives the bridge side for every row of the
    ''' region, and columns 1 to 5 give bh, family type, station, lateral offset and elevation. Rows
    ''' with an unmerged first cell are skipped.
    ''' </summary>
    Private Sub GetCoordExcel(book As IWorkbook, listcoor As List(Of originClass))
        Dim sheet As ISheet = book.GetSheetAt(0)     '第一张工作表里面存的东西
        Dim firstRowNum As Integer = 1                  '第二行开始
        Dim lastRowNum As Integer = sheet.LastRowNum    '获取表格的行数
        For rowIndex As Integer = firstRowNum To lastRowNum
            Dim row As IRow = sheet.GetRow(rowIndex)
            If row(0).IsMergedCell Then                                 '若改行为合并单元格
                Dim cellRegion As CellRangeAddress = Nothing
                For Each cell As CellRangeAddress In sheet.MergedRegions
                    If cell.IsInRange(rowIndex, 0) Then                 '遍历所有的合并单元格
                        cellRegion = cell
                        Exit For
                    End If
                Next
                ' Example: if A2:A5 is merged with the text 左桥, rows 2 to 5 each become one record
                ' with whichbridge 左桥, and rowIndex jumps to 5 so the loop resumes at row 6.
                Dim value As String = getCellValue(row(0))
                If cellRegion IsNot Nothing Then
                    For j As Integer = cellRegion.FirstRow To cellRegion.LastRow
                        row = sheet.GetRow(j)
                        Dim info As originClass = New originClass
                        Dim str1 As String = getCellValue(row(1))
                        Dim str2 As String = getCellValue(row(2))
                        Dim str3 As String = getCellValue(row(3))
                        Dim str4 As String = getCellValue(row(4))
                        Dim str5 As String = getCellValue(row(5))
                        info.whichbridge = value
                        info.bh = str1
                        info.famtype = str2
                        info.zhtype = str3
                        info.offset = str4
                        info.zcoord = str5
                        listcoor.Add(info)
                    Next
                    ' Moving the loop variable to the region's last row makes Next continue after
                    ' the region, so its rows are not read again.
                    rowIndex = cellRegion.LastRow
                End If
            Else
                Continue For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Flat layout: every row after the header is read, bh through elevation come from columns 0 to
    ''' 4, and the bridge side is left empty, which the placement methods treat as a single-line
    ''' bridge.
    ''' </summary>
    Private Sub GetCoordExcel1(book As IWorkbook, listcoor As List(Of originClass))
        Dim sheet As ISheet = book.GetSheetAt(0)     '第一张工作表里面存的东西
        Dim firstRowNum As Integer = 1                  '第二行开始
        Dim lastRowNum As Integer = sheet.LastRowNum    '获取表格的行数
        For rowIndex As Integer = firstRowNum To lastRowNum
            Dim row As IRow = sheet.GetRow(rowIndex)
            Dim info As originClass = New originClass
            Dim str0 As String = getCellValue(row(0))
            Dim str1 As String = getCellValue(row(1))
            Dim str2 As String = getCellValue(row(2))
            Dim str3 As String = getCellValue(row(3))
            Dim str4 As String = getCellValue(row(4))
            info.whichbridge = ""
            info.bh = str0
            info.famtype = str1
            info.zhtype = str2
            info.offset = str3
            info.zcoord = str4
            listcoor.Add(info)
        Next
    End Sub
    ''' <summary>
    ''' 将listOriginClass中的数据转化为信息类
    ''' </summary>
    ''' <param name="listpipe"></param>
    ''' <remarks></remarks>
    Private Sub TransInfoClass(ByRef listpipe As List(Of PipeCapClass))
        ' Builds placement rows in a fixed order of passes over listOriginClass: piles (which also
        ' place piers and fill listzj, listqd and qdheight), pile tie beams, pier tie beams, cap
        ' beams (which fill gllist), bearing pads, then abutments. Each later pass reads
        ' dictionaries filled by an earlier one, so the passes cannot be reordered.
        listpipe.Clear()
        ' listzj and listqd are keyed by bridge side and hold pile and pier points tagged with an
        ' edge name such as 1号桩基 or 1号桥墩; qdheight is keyed by "side,edge" and collects the pier
        ' heights of that edge.
        Dim listzj As Dictionary(Of String, List(Of ZJDataClass)) = New Dictionary(Of String, List(Of ZJDataClass))
        Dim listqd As Dictionary(Of String, List(Of ZJDataClass)) = New Dictionary(Of String, List(Of ZJDataClass))    '顺序为左桥左下 左桥右下 右桥右下 右桥左下
        Dim qdheight As Dictionary(Of String, List(Of Double)) = New Dictionary(Of String, List(Of Double))
        For Each ori In listOriginClass            '遍历所有的桩基
            If Not ori.famtype = "典型桩" Then
                Continue For
            Else
                dxz(ori, listlinr, listzj, listqd, qdheight, listpipe)
            End If
        Next
        For Each ori In listOriginClass            '遍历所有的系梁
            If Not ori.famtype = "典型桩系梁" Then
                Continue For
            Else
                ' An empty pile dictionary means no pile was placed, and Exit For abandons the
                ' whole tie-beam pass, not just this row.
                If listzj.Count = 0 Then
                    Exit For
                End If
                zxl(ori, listlinr, listzj, listpipe)
            End If
        Next

        For Each ori In listOriginClass
            If Not ori.famtype = "典型墩系梁" Then
                Continue For
            Else
                If listqd.Count = 0 Then
                    Exit For
                End If
                dxl(ori, listlinr, listqd, listpipe)
            End If
        Next
        Dim gllist As Dictionary(Of String, GlDataClass) = New Dictionary(Of String, GlDataClass)
        For Each ori In listOriginClass             '获取盖梁的轴线
            If Not ori.famtype = "盖梁" Then
                Continue For
            Else
                If listqd.Count = 0 Then
                    Exit For
                End If
                gl(ori, listqd, gllist, qdheight, listpipe)
            End If
        Next
        ' Pier pads are grouped by "side,edge", the same key gl uses for the cap beam line, so the
        ' text after the dash in a pad's bh must equal its cap beam's edge; pads whose bh contains
        ' 台 belong to abutments and are placed by qt.
        Dim dslist As Dictionary(Of String, List(Of Double)) = New Dictionary(Of String, List(Of Double))
        For Each ori In listOriginClass
            If Not ori.famtype = "垫石" Then
                Continue For
            Else
                If ori.bh.Contains("台") Then
                    Continue For
                End If
                Dim spstr As String = ori.bh.Split("-")(1)
                If Not dslist.ContainsKey(ori.whichbridge + "," + spstr) Then
                    dslist.Add(ori.whichbridge + "," + spstr, New List(Of Double))
                End If

                ' Example: two rows with bh 垫石-1号桥墩 on 左桥 and elevations 105.2 and 105.3 give
                ' dslist("左桥,1号桥墩") = {105.2, 105.3}.
                dslist(ori.whichbridge + "," + spstr).Add(CDbl(ori.zcoord))
            End If
        Next
        ' ds reads gllist, which the cap-beam pass fills, so it has to follow that pass.
        ds(dslist, gllist, listpipe)  '获取垫石的设计

        For Each ori In listOriginClass
            ' Abutment rows are marked by a famtype such as 桥台放置点-起始点; qt reads the part after the
            ' dash to tell the start abutment from the other end.
            If Not ori.famtype.Contains("桥台放置点") Then
                Continue For
            Else
                If listzj.Count = 0 Then
                    Exit For
                End If
                Dim sp As String = ori.famtype.Split("-")(1)
                qt(ori, listlinr, listpipe, listzj, listOriginClass)
            End If
        Next
    End Sub

#End Region

#Region "模型生成"
    ''' <summary>
    ''' 生成桩基和系梁
    ''' </summary>
    ''' <param name="ori"></param>
    ''' <param name="listlinr"></param>
    ''' <param name="listzj"></param>
    ''' <remarks></remarks>
    Private Sub dxz(ori As originClass, listlinr As Curve, ByRef listzj As Dictionary(Of String, List(Of ZJDataClass)),
                    ByRef listqd As Dictionary(Of String, List(Of ZJDataClass)), ByRef qdheight As Dictionary(Of String, List(Of Double)),
                    ByRef listpipe As List(Of PipeCapClass))
        ' Station text is reduced to a plain number by stripping Z, Y, K and +, then converted to
        ' feet: ZK12+345.6 becomes 12345.6, times TRANS. A station past the curve's approximate
        ' length adds no row.
        Dim offzh As Double = (CDbl(ori.zhtype.Replace("Z", "").Replace("Y", "").Replace("K", "").Replace("+", "")) * TRANS) ' 转化为米
        If (offzh > listlinr.ApproximateLength) Then
            Return
        End If
        '首先获取桩号在中线的占比

        Dim csp As String = ""
        ' csp is the part of bh after the first dash, for example 1.1号桩基; it stays empty when bh
        ' has no dash.
        If ori.bh.Split("-").Length > 1 Then      'bh不为空
            csp = ori.bh.Split("-")(1)   '获取 "1.1号桩基"，判定在平台的哪个边
        End If
        ' Normalized curve parameter: station distance over approximate length, so a station
        ' halfway along the curve gives 0.5.
        Dim ratio As Double = offzh / listlinr.ApproximateLength   '获取桩号占线的比例
        Dim mpoint As XYZ = listlinr.Evaluate(ratio, True)                                      '获取桩号的xyz
        mpoint = New XYZ(mpoint.X, mpoint.Y, CDbl(ori.zcoord))                                  '设置成地面线的高程
        Dim linrdirection As XYZ = listlinr.ComputeDerivatives(ratio, True).BasisX          '获取桩号处的切向
        ' Crossing the tangent with world Z gives a horizontal normal to the right of travel: a
        ' tangent (1,0,0) yields (0,-1,0), so a positive offset moves toward -Y.
        Dim linrnormal As XYZ = linrdirection.CrossProduct(New XYZ(0, 0, 1)).Normalize      '获取单点的法向
        Dim csoffxyz As XYZ = Nothing
        ' The offset is in meters and converted to feet; Z keeps the raw elevation set just above.
        csoffxyz = mpoint + linrnormal * (CDbl(ori.offset) * TRANS)         '此处为侧面

        ' getzjHeight looks up a fixed table by the number part, so 1.1号 gives 26 and an unlisted
        ' number gives 0.
        Dim csheight As Double = getzjHeight(csp.Replace("桩基", ""))
        Dim mInspara As InsParaClass = New InsParaClass
        mInspara.height = csheight
        Dim paras As String = GetExcelFamilyPara(ori.famtype)
        ' Pile row at the offset point, carrying the spreadsheet elevation text and the Excel
        ' parameter string of this family.
        Dim piepcap As PipeCapClass = New PipeCapClass(ori.famtype, ori.zhtype, csoffxyz.X, csoffxyz.Y, ori.zcoord, 0, paras)
        listpipe.Add(piepcap)
        '-----------------------------添加桥墩----------------------------------------------
        If csp.Contains("桩基") Then           '若是桩基
            Dim csnum As String = csp.Replace("桩基", "")
            For Each ori1 In listOriginClass                '遍历所有的桩基
                If Not ori1.famtype = "典型桥墩" Then
                    Continue For
                Else
                    Dim sp As String = ori1.bh.Split("-")(1)
                    ' The matching pier is the first 典型桥墩 row on the same bridge whose bh after
                    ' the dash contains the pile number, such as 1.1号; it is placed at the pile's
                    ' XY with its own elevation.
                    If sp.Contains(csnum) And ori1.whichbridge = ori.whichbridge Then
                        ' Pier height comes from the fixed table in getheight (default 10) and
                        ' overwrites 桥墩高度 both in this row's parameter string and in the shared
                        ' paradata entry, so 典型桥墩 must be a loaded type or the dictionary lookup
                        ' throws.
                        csheight = getheight(csnum)
                        mInspara = New InsParaClass
                        mInspara.height = csheight

                        paras = GetExcelFamilyPara(ori1.famtype)
                        Dim paralist As List(Of ParaClass) = DealWithInfo(paras)     '获取当前桥墩的数据并将其中可能的高度数据，替换掉
                        For Each para1 In paralist            '----------------------表格生成的字典中参数数据的更新----------------
                            If para1.Para = "桥墩高度" Then
                                para1.Dataval = csheight
                            End If
                        Next
                        For Each para1 In paradata("典型桥墩")     '--------------------右侧参数数据修改，第一次导入数据，当前族并没有加载，所以通过原始数据为基础修改excel存储的数据
                            If para1.Para = "桥墩高度" Then
                                para1.Dataval = csheight
                            End If
                        Next

                        Dim paraStr As String = ""
                        TransToInfo(paraStr, paralist)              '转化为基本的数据

                        ' The pier's parameter string carries the height just computed.
                        Dim piepcap1 As PipeCapClass = New PipeCapClass(ori1.famtype, ori1.zhtype, csoffxyz.X, csoffxyz.Y, ori1.zcoord, 0, paraStr)
                        listpipe.Add(piepcap1)
                        ' The pier edge drops the sub-number: 1.1号桩基 and 1.2号桩基 both give 1号桥墩, so
                        ' the piers of one bent share an edge, which dxl and gl later pair up.
                        Dim domnum As String = csp.Split(".")(0) + "号桥墩"
                        If Not listqd.ContainsKey(ori.whichbridge) Then
                            listqd.Add(ori.whichbridge, New List(Of ZJDataClass))
                        End If
                        If Not qdheight.ContainsKey(ori.whichbridge + "," + domnum) Then
                            qdheight.Add(ori.whichbridge + "," + domnum, New List(Of Double))
                        End If
                        listqd(ori.whichbridge).Add(New ZJDataClass(domnum, New XYZ(csoffxyz.X, csoffxyz.Y, CDbl(ori1.zcoord)), offzh))        '传的是桩号的xyz
                        ' qdheight collects every pier height of the edge; gl averages them.
                        qdheight(ori.whichbridge + "," + domnum).Add(csheight)
                        Exit For
                    End If
                End If
            Next
        Else                                                        '桩基转墩柱台帽长，传的是桩号的高度
            ' For abutment piles the pile length is the elevation difference between the matching
            ' abutment row and this pile row (see GetQtHeight), and the row's family type becomes
            ' 典型桩-桥台.
            Dim height As Double = GetQtHeight(csp, listOriginClass, ori.whichbridge, ori.zcoord)
            piepcap.Zcoord = piepcap.Zcoord
            piepcap.Familytype = "典型桩-桥台"
            paras = GetExcelFamilyPara(ori.famtype)
            Dim paralist As List(Of ParaClass) = DealWithInfo(paras)
            For Each para1 In paralist
                If para1.Para = "桩基长度" Then
                    para1.Dataval = height
                End If
            Next

            Dim paraStr As String = ""
            TransToInfo(paraStr, paralist)              '转化为基本的数据

            ' The length is written into the shared 典型桩-桥台 list, which must therefore exist in
            ' paradata.
            For Each para1 In paradata("典型桩-桥台")
                If para1.Para = "桩基长度" Then
                    para1.Dataval = height
                End If
            Next
        End If
        ' Pile edges also drop the sub-number: 1.2号桩基 becomes 1号桩基, so the piles of one bent share
        ' an edge for zxl.
        csp = csp.Split(".")(0) + "号桩基"
        If Not listzj.ContainsKey(ori.whichbridge) Then
            listzj.Add(ori.whichbridge, New List(Of ZJDataClass))
        End If

        ' zh is stored in feet (station times TRANS) and the point is the offset pile point at
        ' ground elevation.
        listzj(ori.whichbridge).Add(New ZJDataClass(csp, csoffxyz, offzh))

    End Sub

    ''' <summary>
    ''' 桩基系梁
    ''' </summary>
    ''' <param name="ori"></param>
    ''' <param name="listlinr"></param>
    ''' <param name="listzj"></param>
    ''' <remarks></remarks>
    Private Sub zxl(ori As originClass, listlinr As Curve, listzj As Dictionary(Of String, List(Of ZJDataClass)), ByRef listpipe As List(Of PipeCapClass))
        ' Finds the piles of this bridge whose edge equals the text after the dash in bh, takes
        ' the first two as the beam ends and places one beam at their midpoint. The edge needs at
        ' least two piles, and whichbridge must be a key of listzj.
        Dim verstr As String = ori.bh.Split("-")(1)             '这是所在的边
        Dim tmlist As List(Of ZJDataClass) = listzj(ori.whichbridge)
        Dim zhxyzlist As List(Of XYZ) = New List(Of XYZ)        '添加一个获取桩基相应边的两个xyz的方法 // 后续可以根据桥台的平台轮廓边和点的绝对值来进行系梁的方向设置
        Dim zhlist As List(Of Double) = New List(Of Double)     '桩号的获取
        For Each zjdata In tmlist
            If zjdata.edge = verstr Then
                zhxyzlist.Add(zjdata.xyzlist)
                zhlist.Add(zjdata.zh)
            End If
        Next
        If zhxyzlist.Count = 0 Then
            Return
        End If
        Dim xyz0 As XYZ = zhxyzlist(0)
        Dim xyz1 As XYZ = zhxyzlist(1)
        Dim xyzm As XYZ = (xyz0 + xyz1) / 2
        ' Plan distance between the two piles in meters, for example piles 16.4 ft apart give
        ' about 5.0; it replaces 桩基间距.
        Dim distance As Double = New XYZ(xyz0.X, xyz0.Y, 0).DistanceTo(New XYZ(xyz1.X, xyz1.Y, 0)) * 0.3048

        ' Both ends of the direction line sit at xyz0's height so the angle is measured in plan.
        Dim cceclin As Line = Line.CreateBound(xyz0, New XYZ(xyz1.X, xyz1.Y, xyz0.Z))
        ' CalculateAngleLines is unsigned, and the right bridge uses its negative, so beams on the
        ' two sides get mirrored rotations.
        Dim dirang As Double = CalculateAngleLines(cceclin.Direction)
        xyzm = New XYZ(xyzm.X, xyzm.Y, CDbl(ori.zcoord))              '获取中间的点
        Dim mInspara As InsParaClass = New InsParaClass

        If ori.whichbridge = "左桥" Then
            mInspara.angle = dirang
        ElseIf ori.whichbridge = "右桥" Then
            mInspara.angle = -dirang
        ElseIf ori.whichbridge = "" Then
            mInspara.angle = dirang
        End If
        Dim paras As String = GetExcelFamilyPara(ori.famtype)
        Dim paralist As List(Of ParaClass) = DealWithInfo(paras)

        For Each para1 In paralist
            If para1.Para = "桩基间距" Then
                para1.Dataval = distance
            End If
        Next
        Dim paraStr As String = ""
        TransToInfo(paraStr, paralist)

        ' The same spacing goes into the shared 典型桩系梁 list so the parameter grid shows it; that
        ' type must be loaded.
        For Each para1 In paradata("典型桩系梁")
            If para1.Para = "桩基间距" Then
                para1.Dataval = distance
            End If
        Next
        ' The station label comes from the average zh of the piles found; see TransToStandard for
        ' the format.
        Dim tm As String = TransToStandard(zhlist.Average, ori.whichbridge)
        Dim piepcap As PipeCapClass = New PipeCapClass(ori.famtype, tm, xyzm.X, xyzm.Y, xyzm.Z, mInspara.angle, paraStr)
        listpipe.Add(piepcap)           '这一次生成的是中部的一个位置
    End Sub

    ''' <summary>
    ''' 墩系梁
    ''' </summary>
    ''' <param name="ori"></param>
    ''' <param name="listlinr"></param>
    ''' <param name="listzj"></param>
    ''' <param name="listpipe"></param>
    ''' <remarks></remarks>
    Private Sub dxl(ori As originClass, listlinr As Curve, listzj As Dictionary(Of String, List(Of ZJDataClass)), ByRef listpipe As List(Of PipeCapClass))
        ' Same procedure as zxl, but the third argument is the pier dictionary, so edges are names
        ' like 1号桥墩, and the computed spacing replaces 桥墩间距.
        Dim verstr As String = ori.bh.Split("-")(1)             '这是所在的边
        Dim tmlist As List(Of ZJDataClass) = listzj(ori.whichbridge)
        Dim zhxyzlist As List(Of XYZ) = New List(Of XYZ)        '添加一个获取桩基相应边的两个xyz的方法 // 后续可以根据桥台的平台轮廓边和点的绝对值来进行系梁的方向设置
        Dim zhlist As List(Of Double) = New List(Of Double)     '桩号的获取
        For Each zjdata In tmlist
            If zjdata.edge = verstr Then
                zhxyzlist.Add(zjdata.xyzlist)
                zhlist.Add(zjdata.zh)
            End If
        Next
        If zhxyzlist.Count = 0 Then
            Return
        End If
        Dim xyz0 As XYZ = zhxyzlist(0)
        Dim xyz1 As XYZ = zhxyzlist(1)
        Dim xyzm As XYZ = (xyz0 + xyz1) / 2
        Dim distance As Double = New XYZ(xyz0.X, xyz0.Y, 0).DistanceTo(New XYZ(xyz1.X, xyz1.Y, 0)) * 0.3048

        Dim cceclin As Line = Line.CreateBound(xyz0, New XYZ(xyz1.X, xyz1.Y, xyz0.Z))
        Dim dirang As Double = CalculateAngleLines(cceclin.Direction)
        xyzm = New XYZ(xyzm.X, xyzm.Y, CDbl(ori.zcoord))              '获取中间的点
        Dim mInspara As InsParaClass = New InsParaClass

        If ori.whichbridge = "左桥" Then
            mInspara.angle = dirang
        ElseIf ori.whichbridge = "右桥" Then
            mInspara.angle = -dirang
        ElseIf ori.whichbridge = "" Then
            mInspara.angle = dirang
        End If
        Dim paras As String = GetExcelFamilyPara(ori.famtype)
        Dim paralist As List(Of ParaClass) = DealWithInfo(paras)

        For Each para1 In paralist
            If para1.Para = "桥墩间距" Then
                para1.Dataval = distance
            End If
        Next
        Dim paraStr As String = ""
        TransToInfo(paraStr, paralist)              '转化为基本的数据

        For Each para1 In paradata("典型墩系梁")
            If para1.Para = "桥墩间距" Then
                para1.Dataval = distance
            End If
        Next
        Dim tm As String = TransToStandard(zhlist.Average, ori.whichbridge)
        Dim piepcap As PipeCapClass = New PipeCapClass(ori.famtype, tm, xyzm.X, xyzm.Y, xyzm.Z, mInspara.angle, paraStr)
        listpipe.Add(piepcap)           '这一次生成的是中部的一个位置
    End Sub

    ''' <summary>
    ''' 桥台
    ''' </summary>
    ''' <param name="ori"></param>
    ''' <param name="listlinr"></param>
    ''' <param name="listzj"></param>
    ''' <remarks></remarks>
    Private Sub qt(ori As originClass, listlinr As Curve, listpipe As List(Of PipeCapClass), listzj As Dictionary(Of String, List(Of ZJDataClass)), listOriginClass As List(Of originClass))
        '统一流程是偏移一定的量，去获取台帽的中部位置，然后按照桥台的模式生成不同的族
        '设置切向方向为单位向量
        Dim listqt As String() = {"台帽", "背墙", "挡块（桥台）", "垫石", "耳墙", "典型肋身"}
        ' Places one abutment: the station point and normal are found as in dxz, the abutment's
        ' pads are gathered from listOriginClass, and the work goes to SingleLineStart or
        ' SingleLineFinal when whichbridge is empty, otherwise to DoubleLineStart or
        ' DoubleLineFinal.
        Dim csl As Double = 4.2650918635170605                  '垫石间距
        Dim qtcx As Double = 5.2493438320209975             '台盖长度
        Dim xtgg As Double = 7.611548556430446              '肋板间的中间距离

        ' qtele is the part of famtype after the dash; 起始点 selects the start abutment, any other
        ' text the end abutment.
        Dim qtele As String = ori.famtype.Split("-")(1)
        Dim offcsd As Double = -0.010000000000000009                  '到达桩的距离
        Dim tmlength As Double = GetTmLength()  '台帽的长度
        Dim offallrespect As Double = -0.010000000000000009           '整体的偏移值，一般是台帽横坡的调节
        Dim sidebk As Double = 0.7 '侧面第一个档块的宽度
        Dim outdkwid As Double = 1.29 '侧面第二个挡块的宽度
        ' Only ZK and + are stripped here, so stations for abutments must use the ZK prefix or
        ' none.
        Dim offzh As Double = (CDbl(ori.zhtype.Replace("ZK", "").Replace("+", "")) * TRANS) ' 转化为米
        If (offzh > listlinr.ApproximateLength) Then
            Return
        End If
        '首先获取桩号在中线的占比

        Dim csp As String = ""
        If ori.bh.Split("-").Length > 1 Then      'bh不为空
            csp = ori.bh.Split("-")(1)   '获取 "1.1号桩基"，判定在平台的哪个边
        End If
        Dim ratio As Double = offzh / listlinr.ApproximateLength   '获取桩号占线的比例
        Dim mpoint As XYZ = listlinr.Evaluate(ratio, True)                                      '获取桩号的xyz
        mpoint = New XYZ(mpoint.X, mpoint.Y, CDbl(ori.zcoord))                                  '设置成地面线的高程
        Dim linrdirection As XYZ = listlinr.ComputeDerivatives(ratio, True).BasisX          '获取桩号处的切向
        Dim z As XYZ = New XYZ(0, 0, 1)
        Dim linrnormal As XYZ = linrdirection.CrossProduct(z).Normalize      '获取单点的法向
        Dim firpoint As XYZ = Nothing
        Dim dirang As Double = 0
        Dim h As Double = 0
        Dim dszx As Double = GetParaInfo("垫石", "垫石纵长") / 2
        Dim beforelist As List(Of Collection) = New List(Of Collection)

        ' Every row's bh needs a dash here, since sp(1) is read for all rows. Each matching pad
        ' row is wrapped in a one-item Collection keyed by its elevation and read back later as
        ' info(1), Collection being 1-based.
        For Each ori1 In listOriginClass
            Dim sp As String() = ori1.bh.Split("-")
            If sp(0) = "垫石" AndAlso sp(1) = "丹阳台" AndAlso ori1.whichbridge = ori.whichbridge Then
                Dim key As String = ori1.zcoord
                Dim value As Collection = New Collection
                value.Add(ori1, key)
                beforelist.Add(value)
            End If
        Next
        ' Start-abutment pads are taken in reverse file order; the end abutment rebuilds the list
        ' from 陀市台 pad rows and keeps file order.
        beforelist.Reverse()
        If qtele = "起始点" Then
            ' Heading angle: the reversed normal's unsigned angle to -X, plus π.
            dirang = CalculateAngleLines(-linrnormal) + Math.PI
            firpoint = mpoint + (linrnormal * (offcsd * TRANS))                       ' 获取存在偏移的起始点
            Dim tmhei As String = GetParaInfo("台帽", "台口高")
            If ori.whichbridge = "" Then
                Dim mZhClass = New ZhClass()
                mZhClass.dis = offzh
                mZhClass.oriline = listlinr
                ' The single-line start also gets the station distance and the curve, which
                ' SingleFLs needs to place the ribs along the route.
                SingleLineStart(listqt, listzj, dirang, beforelist, mpoint, ori, linrnormal, listpipe, linrdirection, mZhClass)
            Else
                DoubleLineStart(listqt, dirang, beforelist, mpoint, ori, linrnormal, listpipe, linrdirection)
            End If
        Else
            '首先获取所有的起始桩后5.6的长度，有一个左右的差异 -- 起始桩5.6 ，栗溪池3.6，但是可以用台帽的整体长度（-小长度/2）和每一个桩的实体到台帽远端桩号来处理
            beforelist.Clear()
            For Each ori1 In listOriginClass
                Dim sp As String() = ori1.bh.Split("-")
                If sp(0) = "垫石" AndAlso sp(1) = "陀市台" AndAlso ori1.whichbridge = ori.whichbridge Then
                    Dim key As String = ori1.zcoord
                    Dim value As Collection = New Collection
                    value.Add(ori1, key)
                    beforelist.Add(value)
                End If
            Next
            dirang = CalculateAngleLines(-linrnormal) + Math.PI
            If ori.whichbridge = "" Then
                SingleLineFinal(listqt, dirang, beforelist, mpoint, ori, linrnormal, listpipe, linrdirection)
            Else
                DoubleLineFinal(listqt, dirang, beforelist, mpoint, ori, linrnormal, listpipe, linrdirection)
            End If
        End If

    End Sub

    Private Sub SingleLineStart(listqt As String(), listzj As Dictionary(Of String, List(Of ZJDataClass)),
                                angleRadians As Double, beforelist As List(Of Collection), firpt As XYZ, ori As originClass,
                                tagxyz As XYZ, listpipe As List(Of PipeCapClass), tangentDirection As XYZ, mZhClass As ZhClass)
        ' Positions start-abutment parts for a single-line bridge in listqt order. Cap parts sit
        ' half the cap length along the normal from the shifted point and record that point in
        ' soffxyz; pads are spaced along the normal and pushed forward along the tangent; the rib
        ' entry uses soffxyz, so 典型肋身 must stay after at least one cap part in listqt.
        Dim axis As Plane = Nothing
        Dim dszx As Double = GetParaInfo("垫石", "垫石纵长") / 2
        Dim tmlength As Double = GetTmLength()
        Dim csl As Double = 4.2650918635170605
        Dim qtcx As Double = 5.2493438320209975
        Dim xtgg As Double = 7.611548556430446
        Dim offcsd As Double = -0.010000000000000009
        Dim offallrespect As Double = -0.010000000000000009
        Dim mpt As XYZ = firpt + (tagxyz * (offallrespect * TRANS))         '判定
        Dim soffxyz As XYZ = Nothing
        For Each dorletor In listqt
            If dorletor = "垫石" Then
                Dim dsoffset As Double = csl
                ' Pad k (counting from 0) lies csl + k·xtgg along the normal, these constants
                ' already being feet, then moves back half the cap length and forward along the
                ' tangent by half the pad length plus 0.64 m.
                For Each info In beforelist
                    Dim zcoord = info(1)
                    Dim dsjour As XYZ = firpt + (tagxyz * dsoffset)                     '垫石偏移
                    dsoffset += xtgg                                                                        '垫石间距
                    Dim hei As String = GetParaInfo("垫石", "垫石厚")           '获取垫石的厚度
                    Dim mInspara As InsParaClass = New InsParaClass
                    mInspara.angle = angleRadians
                    mInspara.length = 0             '设置高度或者长度信息
                    mInspara.glline = tagxyz
                    Dim dsxyz As XYZ = dsjour + (mInspara.glline * (mInspara.length * TRANS))
                    dsxyz -= mInspara.glline * (tmlength / 2 * TRANS)
                    dsxyz += tangentDirection.Normalize * ((dszx + 0.64) * TRANS)
                    Dim tmstr As String = GetExcelFamilyPara(dorletor, ori.whichbridge)
                    ' Pad elevation is the pad row's elevation minus the pad thickness from the
                    ' Excel parameters; both strings are converted to numbers by the subtraction.
                    Dim pidszh As PipeCapClass = New PipeCapClass(dorletor, "", dsxyz.X, dsxyz.Y, zcoord.zcoord - hei, mInspara.angle, tmstr)      '与第一块同高
                    listpipe.Add(pidszh)
                Next
            ElseIf dorletor = "典型肋身" Then
                SingleFLs(dorletor, soffxyz, angleRadians, listpipe, listzj, tangentDirection.Normalize, tagxyz, mZhClass)      '单线的模型定位方法
            Else
                ' At least three points whose edge contains 丹阳台 must be found in the first bridge
                ' of listzj, because the line below runs from the first to the third.
                Dim zxyzlist As List(Of XYZ) = New List(Of XYZ)            '获取两个端点，一端是第一个垫石的中心点，一端是中线（中线平台的左边端点向右偏移8.2）的
                Dim tmlist As List(Of ZJDataClass) = listzj(listzj.Keys(0))
                For Each v3 In tmlist
                    If v3.edge.Contains("丹阳台") Then
                        zxyzlist.Add(v3.xyzlist)
                    End If
                Next
                Dim linr As Line = Line.CreateBound(zxyzlist(0), zxyzlist(2))
                Dim hang As Double = tagxyz.AngleTo(linr.Direction)
                '主要步骤：实例高度的设置，实例的方向的设置，实例的位置
                Dim tmstr As String = GetExcelFamilyPara(dorletor)
                Dim mInspara As InsParaClass = New InsParaClass
                mInspara.angle = angleRadians
                mInspara.length = 0
                mInspara.glline = tagxyz
                Dim ftmxyz As XYZ = mpt + (mInspara.glline * (mInspara.length * TRANS))
                ' The cap centre is half the cap length along the normal from mpt; the same point
                ' is kept in soffxyz for the ribs.
                ftmxyz = mpt + (mInspara.glline * (tmlength / 2 * TRANS))
                soffxyz = ftmxyz
                Dim pidszh As PipeCapClass = New PipeCapClass(dorletor, "", ftmxyz.X, ftmxyz.Y, ftmxyz.Z, mInspara.angle, tmstr)      '与第一块同高
                listpipe.Add(pidszh)
            End If
        Next
    End Sub
    Private Sub DoubleLineStart(listqt As String(), angleRadians As Double, beforelist As List(Of Collection), firpt As XYZ, ori As originClass, tagxyz As XYZ, ByRef listpipe As List(Of PipeCapClass), tangentDirection As XYZ)
        ' Positions start-abutment parts for one side of a double-line bridge; ribs are not placed
        ' on this path. The left side spaces pads from csl and shifts them back a full cap length;
        ' the right side starts from qtcx, reverses the pad list, turns pads by π and leaves them
        ' unshifted.
        Dim axis As Plane = Nothing
        Dim dszx As Double = GetParaInfo("垫石", "垫石纵长") / 2
        Dim tmlength As Double = GetTmLength()
        Dim csl As Double = 4.2650918635170605
        Dim qtcx As Double = 5.2493438320209975
        Dim xtgg As Double = 7.611548556430446
        Dim offcsd As Double = -0.010000000000000009
        Dim offallrespect As Double = -0.010000000000000009
        Dim mpt As XYZ = firpt + (tagxyz * (offallrespect * TRANS))         '判定
        For Each dorletor In listqt
            If dorletor = "垫石" Then
                Dim dsoffset As Double = csl
                If ori.whichbridge = "右桥" Then
                    dsoffset = qtcx
                    ' Reverse acts on the caller's list; qt has already reversed it once, so the
                    ' right side ends up in file order.
                    beforelist.Reverse()
                End If
                For Each info In beforelist
                    Dim zcoord = info(1)
                    Dim dsjour As XYZ = firpt + (tagxyz * dsoffset)                     '垫石偏移
                    dsoffset += xtgg                                                                        '垫石间距
                    Dim hei As String = GetParaInfo("垫石", "垫石厚")           '获取垫石的厚度
                    Dim mInspara As InsParaClass = New InsParaClass
                    mInspara.length = 0
                    If ori.whichbridge = "左桥" Then
                        mInspara.angle = angleRadians
                        mInspara.glline = tagxyz
                        mInspara.length = tmlength
                    Else
                        mInspara.angle = angleRadians + Math.PI
                        mInspara.glline = tagxyz
                        mInspara.length = 0
                    End If
                    Dim dsxyz As XYZ = dsjour - (mInspara.glline * (mInspara.length * TRANS))
                    dsxyz += tangentDirection.Normalize * ((dszx + 0.64) * TRANS)
                    Dim tmstr As String = GetExcelFamilyPara(dorletor, ori.whichbridge)
                    Dim pidszh As PipeCapClass = New PipeCapClass(dorletor, "", dsxyz.X, dsxyz.Y, zcoord.zcoord - hei, mInspara.angle, tmstr)      '与第一块同高
                    listpipe.Add(pidszh)
                Next
            ElseIf dorletor = "典型肋身" Then
                Continue For
            Else
                '主要步骤：实例高度的设置，实例的方向的设置，实例的位置
                Dim tmstr As String = GetExcelFamilyPara(dorletor, ori.whichbridge)
                Dim mInspara As InsParaClass = New InsParaClass
                If ori.whichbridge = "左桥" Then
                    mInspara.angle = angleRadians
                    mInspara.length = 0
                    mInspara.glline = tagxyz
                Else
                    mInspara.angle = angleRadians
                    mInspara.glline = tagxyz
                    mInspara.length = tmlength
                    ' On the right side the reference point is reset to firpt moved against
                    ' offcsd, and the part is then moved a full cap length along the normal; mpt
                    ' keeps this value for the parts after it.
                    mpt = firpt - (tagxyz * (offcsd * TRANS))
                End If
                ' Right-side block widths are fixed at 1.29 for the outer top and bottom and 0.7
                ' for the inner top and bottom, replacing the Excel values before the string is
                ' rebuilt.
                If ori.whichbridge = "右桥" Then
                    Dim paralist As List(Of ParaClass) = DealWithInfo(tmstr)
                    For Each para In paralist
                        If para.Para = "外挡块下部宽" Then
                            para.Dataval = 1.29
                        End If
                        If para.Para = "外挡块上部宽" Then
                            para.Dataval = 1.29
                        End If
                        If para.Para = "内挡块上部宽" Then
                            para.Dataval = 0.7
                        End If
                        If para.Para = "内挡块下部宽" Then
                            para.Dataval = 0.7
                        End If
                    Next
                    tmstr = ""
                    TransToInfo(tmstr, paralist)
                End If
                Dim ftmxyz As XYZ = mpt + (mInspara.glline * (mInspara.length * TRANS))

                Dim pidszh As PipeCapClass = New PipeCapClass(dorletor, "", ftmxyz.X, ftmxyz.Y, ftmxyz.Z, mInspara.angle, tmstr)      '与第一块同高
                listpipe.Add(pidszh)
            End If
        Next
    End Sub

    Private Sub SingleLineFinal(listqt As String(), angleRadians As Double, beforelist As List(Of Collection), firpt As XYZ, ori As originClass, tagxyz As XYZ, listpipe As List(Of PipeCapClass), tangentDirection As XYZ)
        ' End-abutment counterpart of SingleLineStart: pads move back half the cap length and
        ' backward along the tangent instead of forward, their parameter strings are parsed and
        ' rejoined unchanged, ribs are skipped, and other parts get a vertical placement plane
        ' from GetAxis through the PipeCapClass constructor that takes a Plane.
        Dim axis As Plane = Nothing
        Dim dszx As Double = GetParaInfo("垫石", "垫石纵长") / 2
        Dim tmlength As Double = GetTmLength()
        Dim csl As Double = 4.2650918635170605
        Dim qtcx As Double = 5.2493438320209975
        Dim xtgg As Double = 7.611548556430446
        Dim offcsd As Double = -0.010000000000000009
        Dim offallrespect As Double = -0.010000000000000009
        Dim mpt As XYZ = firpt + (tagxyz * (offallrespect * TRANS))         '判定
        For Each dorletor In listqt
            If dorletor = "垫石" Then
                Dim dsoffset As Double = csl
                For Each info In beforelist
                    Dim mInspara As InsParaClass = New InsParaClass
                    Dim zcoord = info(1)
                    Dim dsjour As XYZ = firpt + (tagxyz * dsoffset)                     '垫石偏移
                    dsoffset += xtgg                                                                        '垫石间距
                    Dim hei As String = GetParaInfo("垫石", "垫石横宽")           '获取垫石的横宽
                    mInspara.angle = angleRadians
                    mInspara.glline = tagxyz
                    mInspara.length = tmlength
                    Dim tmstr As String = GetExcelFamilyPara(dorletor, ori.whichbridge)
                    Dim hei1 As String = GetParaInfo("垫石", "垫石厚")
                    Dim paralist As List(Of ParaClass) = DealWithInfo(tmstr)
                    Dim paraInfo As String = ""
                    TransToInfo(paraInfo, paralist)
                    Dim dsxyz As XYZ = dsjour - (mInspara.glline * (mInspara.length * TRANS))     '位置
                    dsxyz = dsjour - (mInspara.glline * (tmlength / 2 * TRANS))     '位置
                    dsxyz -= tangentDirection.Normalize * ((dszx + 0.64) * TRANS)
                    Dim pidszh As PipeCapClass = New PipeCapClass(dorletor, "", dsxyz.X, dsxyz.Y, zcoord.zcoord - hei1, mInspara.angle, paraInfo)      '与第一块同高
                    listpipe.Add(pidszh)
                Next
            ElseIf dorletor = "典型肋身" Then
                Continue For
            Else
                '主要步骤：实例高度的设置，实例的方向的设置，实例的位置
                Dim tmstr As String = GetExcelFamilyPara(dorletor, ori.whichbridge)
                Dim mInspara As InsParaClass = New InsParaClass
                mInspara.angle = angleRadians
                mInspara.length = 0
                mInspara.glline = tagxyz
                Dim ftmxyz As XYZ = mpt + (mInspara.glline * (mInspara.length * TRANS))
                ftmxyz = mpt + (mInspara.glline * (tmlength / 2 * TRANS))
                axis = GetAxis(ftmxyz, tagxyz)

                Dim pidszh As PipeCapClass = New PipeCapClass(dorletor, "", ftmxyz.X, ftmxyz.Y, ftmxyz.Z, axis, mInspara.angle, tmstr)      '与第一块同高
                listpipe.Add(pidszh)
            End If
        Next
    End Sub
    Private Sub DoubleLineFinal(listqt As String(), angleRadians As Double, beforelist As List(Of Collection), firpt As XYZ, ori As originClass, tagxyz As XYZ, ByRef listpipe As List(Of PipeCapClass), tangentDirection As XYZ)
        ' End-abutment counterpart of DoubleLineStart: an empty side is handled like the left,
        ' pads go backward along the tangent, and non-pad parts also receive a plane from GetAxis.
        Dim axis As Plane = Nothing
        Dim dszx As Double = GetParaInfo("垫石", "垫石纵长") / 2
        Dim tmlength As Double = GetTmLength()
        Dim csl As Double = 4.2650918635170605
        Dim qtcx As Double = 5.2493438320209975
        Dim xtgg As Double = 7.611548556430446
        Dim offcsd As Double = -0.010000000000000009
        Dim offallrespect As Double = -0.010000000000000009
        Dim mpt As XYZ = firpt + (tagxyz * (offallrespect * TRANS))         '判定
        For Each dorletor In listqt
            If dorletor = "垫石" Then
                Dim dsoffset As Double = csl
                If ori.whichbridge = "右桥" Then
                    dsoffset = qtcx
                    beforelist.Reverse()
                End If
                For Each info In beforelist
                    Dim mInspara As New InsParaClass
                    Dim zcoord = info(1)
                    Dim dsjour As XYZ = firpt + (tagxyz * dsoffset)                     '垫石偏移
                    dsoffset += xtgg                                                                        '垫石间距
                    Dim hei As String = GetParaInfo("垫石", "垫石横宽")           '获取垫石的横宽
                    If ori.whichbridge = "左桥" OrElse ori.whichbridge = "" Then  '单线的左桥，右桥一定是双线
                        mInspara.angle = angleRadians
                        mInspara.glline = tagxyz
                        mInspara.length = tmlength
                    Else                ''此为双线
                        mInspara.angle = angleRadians + Math.PI
                        mInspara.glline = tagxyz
                        mInspara.length = 0
                    End If
                    Dim tmstr As String = GetExcelFamilyPara(dorletor, ori.whichbridge)
                    Dim hei1 As String = GetParaInfo("垫石", "垫石厚")
                    Dim paralist As List(Of ParaClass) = DealWithInfo(tmstr)
                    Dim paraInfo As String = ""
                    TransToInfo(paraInfo, paralist)
                    Dim dsxyz As XYZ = dsjour - (mInspara.glline * (mInspara.length * TRANS))     '位置
                    dsxyz -= tangentDirection.Normalize * ((dszx + 0.64) * TRANS)
                    Dim pidszh As PipeCapClass = New PipeCapClass(dorletor, "", dsxyz.X, dsxyz.Y, zcoord.zcoord - hei1, mInspara.angle, paraInfo)      '与第一块同高
                    listpipe.Add(pidszh)
                Next
            ElseIf dorletor = "典型肋身" Then
                Continue For
            Else
                '主要步骤：实例高度的设置，实例的方向的设置，实例的位置
                Dim tmstr As String = GetExcelFamilyPara(dorletor, ori.whichbridge)
                Dim mInspara As New InsParaClass
                If ori.whichbridge = "左桥" OrElse ori.whichbridge = "" Then
                    mInspara.angle = angleRadians
                    mInspara.length = 0
                    mInspara.glline = tagxyz
                Else
                    mInspara.angle = angleRadians
                    mInspara.glline = tagxyz
                    mInspara.length = tmlength
                    mpt = firpt - (tagxyz * (offcsd * TRANS))
                End If
                If ori.whichbridge = "右桥" Then
                    Dim paralist As List(Of ParaClass) = DealWithInfo(tmstr)
                    For Each para In paralist
                        If para.Para = "外挡块下部宽" Then
                            para.Dataval = 1.29
                        End If
                        If para.Para = "外挡块上部宽" Then
                            para.Dataval = 1.29
                        End If
                        If para.Para = "内挡块上部宽" Then
                            para.Dataval = 0.7
                        End If
                        If para.Para = "内挡块下部宽" Then
                            para.Dataval = 0.7
                        End If
                    Next
                    tmstr = ""
                    TransToInfo(tmstr, paralist)
                End If
                Dim ftmxyz As XYZ = mpt + (mInspara.glline * (mInspara.length * TRANS))
                axis = GetAxis(ftmxyz, tagxyz)

                Dim pidszh As PipeCapClass = New PipeCapClass(dorletor, "", ftmxyz.X, ftmxyz.Y, ftmxyz.Z, axis, mInspara.angle, tmstr)      '与第一块同高
                listpipe.Add(pidszh)
            End If
        Next
    End Sub
    Private Sub SingleFLs(qtele As String,
                          soffxyz As XYZ,
                          angle As Double,
                          listpipe As List(Of PipeCapClass),
                          listzj As Dictionary(Of String, List(Of ZJDataClass)),
                          tangentDirection As XYZ,
                          tagxyz As XYZ,
                          mZhClass As ZhClass
                          ) '单线的肋身模型定位
        ' Places the two rib walls and the I-shaped pile cap of a single-line start abutment. The
        ' heights are Excel strings converted to Double, so each named parameter must exist in
        ' listExcelClass. The elevation drops from the cap centre by 台口高 plus 台帽高, then by 肋身高.
        Dim tmloweihgt As Double = GetParaInfo("台帽", "台帽高")         '获取台帽的高度
        Dim btkgg As Double = GetParaInfo("台帽", "台口高")          '获取背台口高
        Dim blg As Double = GetParaInfo("耳墙", "背墙顶宽")
        Dim jtkg As Double = GetParaInfo("典型肋身", "肋台宽") / 2
        Dim lsgg As Double = GetParaInfo("典型肋身", "肋身高")
        Dim lsdk As Double = GetParaInfo("典型肋身", "肋身底宽") / 2
        Dim gzctc As Double = GetParaInfo("工字承台", "承台长") / 2
        Dim gzcth As Double = GetParaInfo("工字承台", "承台高")
        soffxyz = New XYZ(soffxyz.X, soffxyz.Y, soffxyz.Z - (btkgg + tmloweihgt))
        tangentDirection = New XYZ(tangentDirection.X, tangentDirection.Y, 0)
        soffxyz = New XYZ(soffxyz.X, soffxyz.Y, soffxyz.Z - (lsgg))
        Dim tmstr As String = GetExcelFamilyPara(qtele)    '台帽添加
        ' The rib station lies dif meters from the abutment station: minus 背墙顶宽, plus 0.2, plus
        ' half 肋身底宽. Example: 0.5 and 1.2 give -0.5 + 0.2 + 0.6 = 0.3 m, about 0.98 ft added to
        ' the distance before dividing by the curve length.
        Dim dif As Double = (-blg + 0.2 + lsdk)               '第一到定位点的偏差
        Dim tpar As Double = (dif * TRANS + mZhClass.dis) / mZhClass.oriline.ApproximateLength

        ' Evaluated on the form's listlinr; qt passes that same curve in mZhClass.oriline, so
        ' ratio and curve agree.
        Dim tpoint As XYZ = listlinr.Evaluate(tpar, True) '这是沿着线方向偏移
        Dim tdirection As XYZ = listlinr.ComputeDerivatives(tpar, True).BasisX
        Dim z As XYZ = New XYZ(0, 0, 1)
        Dim linrnormal As XYZ = tdirection.CrossProduct(z).Normalize      '获取单点的法向
        ' The heading is recomputed at the rib station rather than reusing the abutment's.
        angle = CalculateAngleLines(-linrnormal) + Math.PI

        ' The ribs stand 3.25 m on each side of the route line along the local normal.
        Dim lsxyz As XYZ = tpoint + linrnormal * (3.25 * TRANS)
        Dim lspie As PipeCapClass = New PipeCapClass(qtele, "", lsxyz.X, lsxyz.Y, soffxyz.Z, angle, tmstr)      '冲程
        Dim tlxyz As XYZ = New XYZ(lsxyz.X, lsxyz.Y, soffxyz.Z)
        listpipe.Add(lspie)

        lsxyz = tpoint - linrnormal * (3.25 * TRANS)
        lsxyz = New XYZ(lsxyz.X, lsxyz.Y, soffxyz.Z)
        Dim sdpie As PipeCapClass = New PipeCapClass(qtele, "", lsxyz.X, lsxyz.Y, soffxyz.Z, angle, tmstr)      '冲程
        Dim trxyz As XYZ = New XYZ(lsxyz.X, lsxyz.Y, soffxyz.Z)
        listpipe.Add(sdpie)
        Dim lstjx As Line = Line.CreateBound(tlxyz, trxyz)
        Dim lsmid As XYZ = lstjx.Evaluate(0.5, True)   '获取肋身的中间点
        ' The I-shaped cap centre starts midway between the ribs and moves along the tangent by
        ' half 承台长 minus half 肋身底宽 minus zdk, all in meters.
        lsmid += ((gzctc - lsdk - zdk) * TRANS * tdirection.Normalize)           '延伸一端的间距
        soffxyz = New XYZ(lsmid.X, lsmid.Y, soffxyz.Z)                              '合成高度
        '----------------------------工字承台添加
        tmstr = GetExcelFamilyPara("工字承台")
        Dim gzctpipe As PipeCapClass = New PipeCapClass("工字承台", "", soffxyz.X, soffxyz.Y, soffxyz.Z, angle, tmstr)
        listpipe.Add(gzctpipe)
    End Sub

    ''' <summary>
    ''' 垫石单线定位，注意降高
    ''' </summary>
    ''' <param name="dsDic"></param>
    ''' <param name="listpipe"></param>
    ''' <remarks></remarks>
    Private Sub ds(dsDic As Dictionary(Of String, List(Of Double)), glLineList As Dictionary(Of String, GlDataClass), ByRef listpipe As List(Of PipeCapClass))
        '遍历字典，获得坐标点，默认都是单线，需要从左向右，分桥。
        Dim consdis As Double = 2.2965879265091864 '垫石
        ' Places pier pads on each cap beam line: the line from gl is reversed and pad i sits at
        ' distance consdis + i·tmlength along it (both already feet), evaluated as a normalized
        ' parameter. Every dsDic key needs a cap beam in glLineList, and pad elevations are used
        ' as given.
        Dim tmlength As Double = 7.611548556430446
        For Each key In dsDic.Keys
            Dim gline As Line = glLineList(key).glline       '获取盖梁的轴线
            gline = gline.CreateReversed()                  '方向至于靠右边
            Dim hei As Double = glLineList(key).height      '盖梁的高度
            Dim info As List(Of Double) = dsDic(key)        '获取当前的桩号列表
            Dim spref As Double = consdis
            '对info进行排序，按照方位进行排序，左桥左下开始，右桥右下开始
            If key.Split(",")(0) = "右桥" Then
                ' The right bridge reverses the elevation list in place, so its pads take
                ' elevations from the last row to the first.
                info.Reverse()
            End If
            For i = 0 To info.Count - 1                                                     '根据桩号列表进行遍历
                ' Example: on a 40 ft line the first pad is at consdis/40 and the next at (consdis
                ' + tmlength)/40.
                Dim dszx As Double = spref / gline.ApproximateLength                        '获取盖梁线中间的点
                Dim mpoint As XYZ = gline.Evaluate(dszx, True)
                '从第一个开始建族
                Dim insp As InsParaClass = New InsParaClass()
                insp.length = 1.8
                insp.width = 1.1
                spref += tmlength                                                           '间距
                ' Left and single-line pads turn by the beam angle plus π, right pads by its
                ' negative plus π.
                Dim glangle As Double = CalculateAngleLines(gline.Direction)
                If key.Split(",")(0) = "左桥" Then
                    insp.angle = glangle + Math.PI
                ElseIf key.Split(",")(0) = "右桥" Then
                    insp.angle = -glangle + Math.PI
                ElseIf key.Split(",")(0) = "" Then
                    insp.angle = glangle + Math.PI
                End If
                Dim tmstr As String = GetExcelFamilyPara("垫石")
                Dim pidszh As PipeCapClass = New PipeCapClass("垫石", "", CDbl(mpoint.X), CDbl(mpoint.Y), CDbl(info(i)), insp.angle, tmstr)      '冲程
                listpipe.Add(pidszh)

            Next
        Next

    End Sub

    Private Sub gl(ori As originClass,
                   listqd As Dictionary(Of String, List(Of ZJDataClass)),
                   glLineList As Dictionary(Of String, GlDataClass),
                   qdheight As Dictionary(Of String, List(Of Double)),
                   ByRef listpipe As List(Of PipeCapClass))
        '首先获取桥墩的点
        Dim verstr As String = ori.bh.Split("-")(1)             '这是所在的边
        ' Finds the piers of this bridge on the edge named after the dash in bh, spans the first
        ' two with one cap beam and records an extended axis line and a height for ds. Needs at
        ' least two piers on the edge and a qdheight entry for "side,edge".
        Dim whichBridge As String = ori.whichbridge
        Dim tmlist As List(Of ZJDataClass) = listqd(ori.whichbridge)
        Dim qdext As Double = 8.202099737532809                 '端部距离 //2.5米
        Dim zhxyzlist As List(Of XYZ) = New List(Of XYZ)        '添加一个获取桩基相应边的两个xyz的方法 // 后续可以根据桥台的平台轮廓边和点的绝对值来进行系梁的方向设置
        Dim zhlist As List(Of Double) = New List(Of Double)     '桩号的获取
        For Each zjdata In tmlist
            If zjdata.edge = verstr Then                                        '如果等于当前方向
                zhxyzlist.Add(zjdata.xyzlist)
                zhlist.Add(zjdata.zh)
            End If
        Next
        If zhxyzlist.Count = 0 Then
            Return
        End If
        Dim xyz0 As XYZ = zhxyzlist(0)
        Dim xyz1 As XYZ = zhxyzlist(1)
        ' Average of all pier heights on the edge, for example 12.021 and 11.778 give 11.8995.
        Dim cheight As Double = qdheight(whichBridge + "," + verstr).Average                   '从字典中获取相应的高度
        Dim xyzm As XYZ = (xyz0 + xyz1) / 2                                                    '以xyz0为参照点
        Dim distance As Double = New XYZ(xyz0.X, xyz0.Y, 0).DistanceTo(New XYZ(xyz1.X, xyz1.Y, 0)) * 0.3048   '由xyz0到xyz1 的向量
        ' Raises the midpoint by cheight·10/304.8; with cheight 11.8995 that is about 0.390.
        xyzm = New XYZ(xyzm.X, xyzm.Y, xyzm.Z + cheight * 10 / 304.8)         '盖梁降低加上局势点的高度// 得到垫石的中心点
        '计算方向
        Dim cceclin As Line = Line.CreateBound(xyz0, New XYZ(xyz1.X, xyz1.Y, xyz0.Z))
        Dim dirang As Double = CalculateAngleLines(cceclin.Direction)
        '创建模型盖梁---------
        Dim mInspara As InsParaClass = New InsParaClass
        If ori.whichbridge = "左桥" Then
            mInspara.angle = dirang
        ElseIf ori.whichbridge = "右桥" Then
            mInspara.angle = -dirang
        ElseIf ori.whichbridge = "" Then
            mInspara.angle = dirang
        End If
        Dim paras As String = GetExcelFamilyPara(ori.famtype)
        Dim zhstr As String = TransToStandard(zhlist.Average, ori.whichbridge)
        Dim paralist As List(Of ParaClass) = DealWithInfo(paras)
        For Each para1 In paralist
            If para1.Para = "桥墩间距" Then
                para1.Dataval = distance
            End If
        Next
        Dim paraStr As String = ""
        TransToInfo(paraStr, paralist)              '转化为基本的数据
        For Each para1 In paradata("盖梁")
            If para1.Para = "桥墩间距" Then
                para1.Dataval = distance
            End If
        Next
        ' The beam row keeps the spreadsheet elevation and the average station of the two piers.
        Dim glpie As PipeCapClass = New PipeCapClass(ori.famtype, zhstr, xyzm.X, xyzm.Y, ori.zcoord, mInspara.angle, paraStr)      '添加冲程
        listpipe.Add(glpie)


        Dim xyzz1 As XYZ = xyz1 + (xyz1 - xyz0).Normalize * (qdext)
        Dim xyzz2 As XYZ = xyz0 + (xyz0 - xyz1).Normalize * (qdext)

        Dim jxx As Line = Line.CreateBound(xyzz1, xyzz2)
        Dim glcreatd As GlDataClass = New GlDataClass
        glcreatd.glline = jxx
        glcreatd.height = (cheight * 10 / 304.8) + 7.217847769028871
        ' Dictionary.Add throws on a repeated key, so only one cap beam row per side and edge is
        ' allowed.
        glLineList.Add(whichBridge + "," + verstr, glcreatd)
    End Sub

    ''' <summary>
    ''' 获取(拆分,拼接)后的信息
    ''' </summary>
    ''' <param name="famtype"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFamilyPara(famtype As String, Optional bri As String = "") As String
        ' Builds the name:value string for a family type from the family definitions. GetPara
        ' re-reads every family first, so values written into paradata by the placement methods
        ' are replaced by the families' own values. For the right bridge a positive 横坡 is negated
        ' with its degree sign removed; zero or negative values stay as read.
        GetPara()
        Dim str As String = ""
        '-----------------------------------------------映射sbtype  help:famtype-----------------------------------------
        For Each key As String In paradata.Keys
            If Not key = famtype Then
                Continue For
            End If
            Dim classlist As List(Of ParaClass) = paradata(key)         '获取类中参数列表
            For Each para In classlist
                If Not bri = "" Then
                    If bri = "右桥" Then
                        If para.Para = "横坡" Then          '遇到横坡，则进行正负号颠倒
                            If CDbl(para.Dataval.Replace("°", "")) > 0 Then
                                para.Dataval = -CDbl(para.Dataval.Replace("°", ""))
                            End If

                        End If
                    End If
                End If
                ' Example: parameters A=1 and B=2 give "A:1,B:2" once the trailing comma is cut
                ' below; an unknown type gives an empty string.
                Dim paraInfo As String = para.Para + ":" + para.Dataval
                str += paraInfo + ","
            Next
        Next
        If str.Length = 0 Then
            Return str
        End If
        str = str.Substring(0, str.Length - 1)
        Return str
    End Function

    ''' <summary>
    ''' 从ExcelClass的列表中遍历获取相应的参数拼接成串形式
    ''' </summary>
    ''' <param name="famtype"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetExcelFamilyPara(famtype As String, Optional bri As String = "") As String
        ' Builds the same kind of string from spreadsheet parameters. Every ExcelClass with this
        ' family name contributes, so repeated names are concatenated. For the right bridge 横坡 is
        ' always negated: 2° becomes -2 and -2° becomes 2, unlike GetFamilyPara, which flips
        ' positive values only.
        Dim exc As ExcelClass = Nothing
        Dim str As String = ""
        For Each exc1 In listExcelClass
            exc = exc1
            If Not exc.famname = famtype Then
                Continue For
            Else
                Dim paralist As List(Of ParaClass) = New List(Of ParaClass)
                For Each key In exc.paralist.Keys
                    Dim paraInfo As String = ""
                    If Not bri = "" AndAlso bri = "右桥" AndAlso key = "横坡" Then      '若是右桥，则将横坡的度数变成负号
                        Dim fh As String = CStr(-CDbl(exc.paralist(key).Replace("°", "")))
                        paraInfo = key + ":" + fh
                    Else
                        paraInfo = key + ":" + exc.paralist(key)
                    End If
                    str += paraInfo + ","
                Next
            End If
        Next
        If str.Length = 0 Then
            Return str
        End If
        str = str.Substring(0, str.Length - 1)
        Return str
    End Function
    ''' <summary>
    ''' 将时数据转化为参数的串形式
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="paralist"></param>
    ''' <remarks></remarks>
    Private Sub TransToInfo(ByRef info As String, paralist As List(Of ParaClass))
        ' Appends to whatever info already holds, so callers pass an empty string; the last comma
        ' is dropped, and an empty list leaves info unchanged.
        For Each para1 In paralist
            Dim paraInfo As String = para1.Para + ":" + para1.Dataval
            info += paraInfo + ","
        Next
        If info.Length > 0 Then
            info = info.Substring(0, info.Length - 1)
        End If
    End Sub
    ''' <summary>
    ''' 将处理结果转化为标准的形式
    ''' </summary>
    ''' <param name="average"></param>
    ''' <param name="whichbridge"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TransToStandard(average As Double, whichbridge As String) As String
        ' Splits a distance into thousands and remainder: 12345.678 gives Floor(12.345678) = 12
        ' and 12345.678 - 12000 = 345.678, so the result is ZK12+345.678 for the left bridge and
        ' YK12+345.678 for any other side, including an empty one.
        Dim res As String = ""
        Dim exceptd As String = Math.Floor(average / 1000).ToString
        If whichbridge = "左桥" Then               '左桥包含的信息
            res = "ZK" + exceptd + "+" + (average - CDbl(exceptd) * 1000).ToString("0.000")
        Else
            res = "YK" + exceptd + "+" + (average - CDbl(exceptd) * 1000).ToString("0.000")
        End If
        Return res

    End Function

    ''' <summary>
    ''' 获取背墙的定位params TangentDirection 切向共用
    ''' </summary>
    ''' <param name="qtpoixyz"></param>
    ''' <param name="glline"></param>
    ''' <param name="hei"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDsLine(qtPoiXyz As XYZ, glLine As Line, hei As String, tangentDirection As XYZ) As Line
        '获取矩形
        Dim dszlong As Double = 2.099737532808399 ' 垫石在最外侧肋身边的距离
        ' Builds a horizontal line at pad base height: the pad centre is projected onto the plan
        ' line between the cap line ends, the line is shifted along the tangent by dszlong minus
        ' the projection distance, and both ends are set to qtPoiXyz.Z minus hei. Project's
        ' Distance is from the pad centre to that line.
        Dim fdsz As Double = qtPoiXyz.Z - hei '得到底座的高度
        Dim dsxyz0 As XYZ = New XYZ(qtPoiXyz.X, qtPoiXyz.Y, 0) '底座中心投影到平面上的点
        Dim xyz0 As XYZ = glLine.GetEndPoint(0)        '台帽盖梁线最左侧的原点
        Dim xyz01 As XYZ = glLine.GetEndPoint(1)
        Dim xyz1 As XYZ = New XYZ(xyz0.X, xyz0.Y, 0)     '以立柱最左侧的点投影到平面上 出来的点
        Dim ya As XYZ = New XYZ(xyz01.X, xyz01.Y, 0)     '以立柱最右侧的点投影到平面上的点
        Dim trnline As Line = Line.CreateBound(xyz1, ya)           '最左侧点到最右侧点的线
        Dim rzlt As IntersectionResult = trnline.Project(dsxyz0)      '投影到底线上结果
        Dim mxyz As XYZ = rzlt.XYZPoint                  '得到投影的点是垫石放置点
        Dim pzcd As Double = rzlt.Distance               '得到投影的点到最左侧点的距离
        Dim lnndup As XYZ = tangentDirection                                      '获取横截面在桥梁线路方向向量（与其垂直方向
        trnline = Line.CreateBound(xyz1 + (dszlong - pzcd) * lnndup.Normalize, ya + (dszlong - pzcd) * lnndup.Normalize)   '获取最终的线
        trnline = Line.CreateBound(New XYZ(trnline.GetEndPoint(0).X, trnline.GetEndPoint(0).Y, fdsz), New XYZ(trnline.GetEndPoint(1).X, trnline.GetEndPoint(1).Y, fdsz))
        Return trnline
    End Function

    ''' <summary>
    ''' 获取台帽的长度
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTmLength() As Double
        ' Returns 台帽横长 of the last 台帽 entry, converted from its string, or 0 when there is no 台帽
        ' entry; a 台帽 entry without that key makes First throw.
        Dim res As Double
        Dim min As Double
        For Each exc In listExcelClass
            If exc.famname = "台帽" Then
                min = exc.paralist.Where(Function(value) value.Key = "台帽横长").First().Value
            End If
        Next
        res = min
        Return res
    End Function
    ''' <summary>
    ''' 获取桥台的平台高度
    ''' </summary>
    ''' <param name="bh"></param>
    ''' <param name="listOriginClass"></param>
    ''' <param name="whichbridge"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetQtHeight(bh As String, listOriginClass As List(Of originClass), whichbridge As String, zcoord As String) As Double
        ' Scans rows on the same bridge whose bh contains 桥台 and also contains the given text; the
        ' last such row wins and the result is its elevation minus zcoord. Example: 312.5 and
        ' 300.0 give 12.5; no match gives 0.
        Dim height As Double = 0
        'bh= "1.1号桥台"
        For Each ori In listOriginClass
            If Not ori.whichbridge = whichbridge Then
                Continue For
            Else
                If Not ori.bh.Contains("桥台") Then
                    Continue For
                End If
                If ori.bh.Contains(bh) Then     '大小里程相等或者包含
                    height = CDbl(ori.zcoord) - CDbl(zcoord)
                End If
            End If
        Next
        Return height
    End Function

    ''' <summary>
    ''' 根据定位点的偏移获取到台帽和桥台肋身的定位线,参数包括平台高度为A1的长度
    ''' </summary>
    ''' <param name="soffxyz"></param>
    ''' <param name="tagxyz"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAxis(soffxyz As XYZ, tagxyz As XYZ) As Plane
        ' The plane passes through soffxyz, a point 5 ft along tagxyz and a point 5 ft up, so it
        ' is vertical and contains the normal direction; tagxyz must be neither zero nor vertical
        ' or the three points are collinear.
        Dim pd As XYZ = soffxyz + tagxyz * (5)                            '获取沿着切向方向偏移后的点
        Dim pz As XYZ = soffxyz + XYZ.BasisZ * 5
        Dim ipla As Plane = Plane.CreateByThreePoints(soffxyz, pd, pz)    '得到更新后的坐标系
        Return ipla
    End Function
    ''' <summary>
    ''' 计算两点的方向角，往外
    ''' </summary>
    ''' <param name="direction"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalculateAngleLines(direction As XYZ) As Double
        ' AngleTo gives the unsigned angle in [0, π] to -X: (-1,0,0) gives 0, (0,1,0) and (0,-1,0)
        ' both give π/2, and (1,0,0) gives π. The sign is lost, so callers separate mirrored
        ' directions themselves.
        Dim targetDir As XYZ = New XYZ(-1, 0, 0)
        Dim angleRadians As Double = direction.AngleTo(targetDir)
        Return angleRadians
    End Function
    ''' <summary>
    ''' 获取桥墩的相应的高度
    ''' </summary>
    ''' <param name="num"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getheight(num As String) As Double
        ' Fixed pier heights by pier number; any number not listed gets 10.
        Dim numheight As Double = 10
        Select Case num
            Case "1.1号"
                numheight = 12.020999999999999
            Case "1.2号"
                numheight = 11.777999999999999
            Case "2.1号"
                numheight = 13.126
            Case "2.2号"
                numheight = 12.883
            Case "3.1号"
                numheight = 6.746
            Case "3.2号"
                numheight = 6.502999999999999
        End Select
        Return numheight
    End Function

    '桩基的高度
    Private Function getzjHeight(num As String) As Double
        ' Fixed pile lengths: 26 for bents 1 and 2, 35 for bent 3, and 0 for any other number.
        Dim numheight As Double = 0
        Select Case num
            Case "1.1号"
                numheight = 26
            Case "1.2号"
                numheight = 26
            Case "2.1号"
                numheight = 26
            Case "2.2号"
                numheight = 26
            Case "3.1号"
                numheight = 35
            Case "3.2号"
                numheight = 35
        End Select
        Return numheight
    End Function

    ''' <summary>
    ''' 获取参数信息
    ''' </summary>
    ''' <param name="v1"></param>
    ''' <param name="v2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetParaInfo(v1 As String, v2 As String) As String
        ' Returns the value of v2 from the last listExcelClass entry named v1 that has it, or an
        ' empty string; callers that use the result as a number need the parameter to exist.
        Dim res As String = ""
        For Each exc In listExcelClass
            If Not exc.famname = v1 Then
                Continue For
            Else
                Dim dic As Dictionary(Of String, String) = exc.paralist
                If dic.ContainsKey(v2) Then
                    res = dic(v2)
                End If
            End If
        Next
        Return res
    End Function

#End Region

#Region "Excel数据抽离"
    ''' <summary>
    ''' 处理从excel中获取数据，存入类数组
    ''' </summary>
    ''' <param name="workbook"></param>
    ''' <param name="listExcelClass"></param>
    ''' <remarks></remarks>
    Private Sub GetParaExcel(workbook As IWorkbook, ByRef listExcelClass As List(Of ExcelClass))
        ' Reads family parameter sets from the second sheet. Each merged region in column 0 names
        ' a family, and every row inside it adds column 1 as name and column 2 as value; rows
        ' whose first cell is not merged, including a family with a single parameter row, are
        ' skipped.
        Dim sheet As ISheet = workbook.GetSheetAt(1)     '第二张工作表
        Dim firstRowNum As Integer = 1                  '第二行开始
        Dim lastRowNum As Integer = sheet.LastRowNum    '获取表格的行数
        For rowIndex As Integer = firstRowNum To lastRowNum
            Dim row As IRow = sheet.GetRow(rowIndex)
            If row(0).IsMergedCell Then                                 '若改行为合并单元格
                Dim cellRegion As CellRangeAddress = Nothing
                For Each cell As CellRangeAddress In sheet.MergedRegions
                    If cell.IsInRange(rowIndex, 0) Then                 '遍历所有的合并单元格
                        cellRegion = cell
                        Exit For
                    End If
                Next
                Dim cexx As ExcelClass = New ExcelClass
                If cellRegion IsNot Nothing Then
                    cexx.famname = row(0).StringCellValue
                    Dim pairs As Dictionary(Of String, String) = New Dictionary(Of String, String)()
                    For j As Integer = cellRegion.FirstRow To cellRegion.LastRow
                        row = sheet.GetRow(j)
                        Dim str1 As String = getCellValue(row(1))
                        Dim str2 As String = getCellValue(row(2))
                        ' Dictionary.Add throws on a repeated parameter name within one family
                        ' block.
                        pairs.Add(str1, str2)
                    Next
                    rowIndex = cellRegion.LastRow
                    cexx.paralist = pairs
                End If
                ' An ExcelClass is added even when no region was found, leaving famname and
                ' paralist unset.
                listExcelClass.Add(cexx)
            Else
                Continue For
            End If

        Next
    End Sub
    ''' <summary>
    ''' Numbers and Booleans become text through VB's implicit string conversion and strings stay as
    ''' they are; formula, blank and missing cells give an empty string.
    ''' </summary>
    Private Function getCellValue(cell As ICell) As String
        Dim value As String = ""
        If Not cell Is Nothing Then
            Select Case cell.CellType
                Case NPOI.SS.UserModel.CellType.Numeric
                    value = cell.NumericCellValue
                Case NPOI.SS.UserModel.CellType.String
                    value = cell.StringCellValue
                Case NPOI.SS.UserModel.CellType.Boolean
                    value = cell.BooleanCellValue
                Case NPOI.SS.UserModel.CellType.Formula
            End Select
        Else
            value = ""
        End If
        Return value
    End Function
#End Region

#Region "事件"

    ''' <summary>
    ''' Import order: read both sheets, refresh family parameters and the combo boxes, then build
    ''' rows; TransInfoClass writes into paradata, so it must run after the refresh.
    ''' </summary>
    Private Sub importExcel_Click_1(sender As Object, e As EventArgs) Handles importExcel.Click
        If Not GetExcelData() Then                          '选择要导入的桩基数据表格文件
            Return
        End If
        GetPara()
        GetComboboxData()
        Dim listpipe As List(Of PipeCapClass) = New List(Of PipeCapClass)
        TransInfoClass(listpipe)
        ' Binding the new list replaces any rows already shown.
        GridControl1.DataSource = listpipe                  '初始化数据，值是空，info是空，但其他有信息
    End Sub

    ''' <summary>
    ''' Hands the document, both grid controls and this form to the handler and raises the external
    ''' event; the handler runs afterwards in Revit's API context and receives the controls
    ''' themselves rather than a copy of their data.
    ''' </summary>
    Private Sub applyBtn_Click_1(sender As Object, e As EventArgs) Handles applyBtn.Click
        MHandler.Doc = Doc
        MHandler.uidoc = uidoc
        MHandler.Controldata = GridControl1
        MHandler.Paradata = GridControl2
        MHandler.subme = Me
        ' gn tells the handler which task to run: QL here, 在线 for SimpleButton1.
        MHandler.gn = "QL"
        MExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Refills cbox3 with the type names of the family chosen in cbox2; cbox3.Tag becomes the
    ''' family id, and setting SelectedIndex to 0 fires cbox3_SelectedValueChanged.
    ''' </summary>
    Private Sub cbox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox2.SelectedIndexChanged
        Dim str As String = cbox2.Text
        cbox3.Properties.Items.Clear()                                  '清空type右侧的值
        For Each famid In FamDica.Keys
            Dim elename As String = Doc.GetElement(famid).Name
            If Not str.Equals(elename) Then
                Continue For                                          '名称不同进行查找
            End If
            For Each sid In FamDica(famid)
                Dim tmpele As Element = Doc.GetElement(sid)
                Dim typename As String = tmpele.Name
                cbox3.Properties.Items.Add(typename)
                cbox3.Tag = famid
                cbox3.SelectedIndex = 0
            Next
        Next

    End Sub

    ''' <summary>
    ''' Two paths: after a row focus change (isrowclick) it shows that row's stored parameters and
    ''' consumes the flag; after a user choice it shows the family defaults and rewrites the
    ''' selected row's type and parameters through ChangeInfo.
    ''' </summary>
    Private Sub cbox3_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbox3.SelectedValueChanged
        If isrowclick Then
            isrowclick = False
            Dim ids As Integer() = GridView1.GetSelectedRows()
            If ids.Length = 0 Then
                Return
            End If
            Dim pp As PipeCapClass = GridView1.GetRow(ids(0))
            GridControl2.DataSource = DealWithInfo(pp.ParaInfo)
            Exit Sub
        End If
        Dim tag As Object = cbox3.Tag
        SetParaData(tag)
        ChangeInfo(cbox3.Text)
    End Sub

    Private Sub ChangeInfo(ByVal text As String)     '从combox中选择族，先执行获取族的参数，默认获取第一个参数
        ' Takes the type name from cbox3 itself; GetFamilyPara re-reads all families, and only the
        ' first selected row receives the new type and parameter string.
        Dim fyp As String = cbox3.Text        ''第一个值为参数
        Dim paras As String = GetFamilyPara(fyp)
        Dim ids As Integer() = GridView1.GetSelectedRows()
        If ids.Length = 0 Then
            Return
        End If
        Dim pp As PipeCapClass = GridView1.GetRow(ids(0))
        pp.Familytype = fyp
        pp.ParaInfo = paras
        GridControl1.RefreshDataSource()
    End Sub

    Private Sub GridView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        ' Syncs the combo boxes to the focused row: when the row's family type equals a family
        ' name, the flag is set before cbox2 changes so the chain of selection events shows the
        ' row's parameters instead of overwriting them. A row whose type matches no family name
        ' leaves the combo boxes as they were.
        Dim pp As PipeCapClass = GridView1.GetRow(e.FocusedRowHandle)
        If pp Is Nothing Then
            Return
        End If
        For Each famid In FamDica.Keys
            Dim elename As String = Doc.GetElement(famid).Name
            If Not pp.Familytype = elename Then
                Continue For                                          '名称不同进行查找
            End If
            isrowclick = True
            Dim paras As String = pp.ParaInfo
            cbox2.Text = elename
            cbox2.SelectedText = elename
        Next
    End Sub

    '----------------点击按钮或者右键菜单弹出在线族库-----------
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        MHandler.gn = "在线"
        MExEvent.Raise()
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)
    End Sub

    '-------------------------------------------------------添加数据按钮-----------------------------------
    Private Sub addbtn_Click(sender As Object, e As EventArgs) Handles addbtn.Click
        ' New row with placeholder station K0+000.000, zero coordinates and angle, and the current
        ' type's parameters. With no data source a new list is bound; otherwise the row is added
        ' to the bound list through late binding.
        Dim fyp As String = cbox3.Text        ''第一个值为参数
        Dim paras As String = GetFamilyPara(fyp)
        Dim pipeInfo As PipeCapClass = New PipeCapClass(fyp, "K0+000.000", 0, 0, 0, 0, paras)
        Dim lpipeinfo As List(Of PipeCapClass) = New List(Of PipeCapClass)
        lpipeinfo.Add(pipeInfo)
        If GridControl1.DataSource Is Nothing Then
            GridControl1.DataSource = lpipeinfo
        Else
            GridControl1.DataSource.Add(pipeInfo)
        End If
        isrowclick = False
        GridControl1.RefreshDataSource()
    End Sub
    Private Sub delbtn_Click(sender As Object, e As EventArgs) Handles delbtn.Click
        '遍历数据，获取到要删除的索引信息
        Dim ids As Integer() = GridView1.GetSelectedRows()
        If ids.Length = 0 Then
            Return
        End If
        Dim pp As PipeCapClass = GridView1.GetRow(ids(0))
        Dim lpip As List(Of PipeCapClass) = GridControl1.DataSource
        lpip.Remove(pp)
        isrowclick = False
        GridControl1.RefreshDataSource()
    End Sub

    '-----------------------------------导出%数据按钮%EXCCEL%-------
    Private Sub exportBtn_Click(sender As Object, e As EventArgs) Handles exportBtn.Click
        ' ExportToXlsx writes the OOXML format whichever extension is chosen in the dialog.
        Dim dialog As SaveFileDialog = New SaveFileDialog
        dialog.InitialDirectory = "C:\Users\Administrator\Desktop\"
        dialog.Title = "保存文件"
        dialog.FileName = "下部结构坐标数据表"
        dialog.Filter = "Excel(*.xlsx)|*.xlsx|Excel(*.xls)|*.xls"
        dialog.FilterIndex = 1
        dialog.RestoreDirectory = True            '退出时是否还原工作目录的内容

        If dialog.ShowDialog = DialogResult.OK Then
            Dim filename As String = dialog.FileName
            GridView1.ExportToXlsx(filename)
        End If
    End Sub

    '------------------------导入数据--------------------------
    Private Sub importBTn_Click(sender As Object, e As EventArgs) Handles importBTn.Click
        ' Loads rows laid out in seven columns on the first sheet: family type, station, X, Y, Z,
        ' angle and parameter string, the order PipeCapClass takes them. The local paradata
        ' shadows the field, keeps the parameter list of the first row of each family type, and
        ' replaces the field only after GetComboboxData has run.
        Dim mFileDialog As OpenFileDialog = New OpenFileDialog
        mFileDialog.Filter = "Excel(*.xlsx)|*.xlsx|Excel(*.xls)|*.xls"
        Dim paradata As Dictionary(Of String, List(Of ParaClass))
        '获取或的文件内容
        If Not mFileDialog.ShowDialog() = DialogResult.Cancel Then
            Dim fileExt As FileStream
            Try
                fileExt = New FileStream(mFileDialog.FileName, FileMode.Open, FileAccess.Read)
            Catch
                MsgBox("该文件被另一程序打开", vbOKOnly, "提示")
                Return
            End Try
            '当导入的所有数据都在一张表单上时

            Dim book As IWorkbook

            If Path.GetExtension(mFileDialog.FileName).ToLower = ".xlsx" Then
                book = New NPOI.XSSF.UserModel.XSSFWorkbook(fileExt)
            Else
                book = New HSSFWorkbook(fileExt)
            End If
            If book Is Nothing Then
                Return
            End If
            Dim sheet As ISheet = book.GetSheetAt(0)        '第一张表单
            Dim listpipe As List(Of PipeCapClass) = New List(Of PipeCapClass)
            paradata = New Dictionary(Of String, List(Of ParaClass))
            Try
                For i = 1 To sheet.LastRowNum        '转化信息到listpiep
                    Dim rq As IRow = sheet.GetRow(i)
                    Dim piepc As PipeCapClass = New PipeCapClass(getCellValue(rq(0)), getCellValue(rq(1)), getCellValue(rq(2)), getCellValue(rq(3)), getCellValue(rq(4)), getCellValue(rq(5)), getCellValue(rq(6)))
                    listpipe.Add(piepc)
                    If Not paradata.ContainsKey(getCellValue(rq(0))) Then
                        Dim pal As List(Of ParaClass) = DealWithInfo(getCellValue(rq(6)))
                        paradata.Add(getCellValue(rq(0)), pal)
                    End If
                Next
            Catch ex As Exception
                ' Any failure while reading rows discards the whole import and leaves the grid
                ' unchanged.
                MsgBox("请导入合适的数据", vbOKOnly + vbInformation, "提示")
                Return
            End Try
            ' An empty sheet leaves the grid and the parameters untouched.
            If listpipe.Count > 0 Then
                GridControl1.DataSource = listpipe
                GetComboboxData()
                Me.paradata = paradata

            End If
        End If
    End Sub

    Public Function DealWithInfo(v As String) As List(Of ParaClass)
        ' Inverse of TransToInfo: "A:1,B:2" gives two ParaClass items and an empty string gives an
        ' empty list; every comma-separated piece needs a colon.
        Dim res As List(Of ParaClass) = New List(Of ParaClass)
        If Not v = "" Then
            Dim sp As String() = v.Split(",")
            For Each spch In sp
                Dim splc As String() = spch.Split(":")
                Dim par As ParaClass = New ParaClass(splc(0), splc(1))
                res.Add(par)
            Next
        End If
        Return res
    End Function

    Private Sub GridView2_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView2.CellValueChanged
        ' After a value edit, rebuilds the parameter string from every row of the parameter grid
        ' and writes it to all rows sharing the selected row's family type, not only the selected
        ' one.
        If Not e.Column.FieldName = "Dataval" Then
            Return
        End If
        Dim ids As Integer() = GridView1.GetSelectedRows()
        If ids.Length = 0 Then
            Return
        End If
        Dim pp As PipeCapClass = GridView1.GetRow(ids(0))
        Dim fa As String = pp.Familytype

        Dim paraInfo As String = ""
        For i = 0 To GridView2.RowCount - 1
            Dim para As ParaClass = GridView2.GetRow(i)
            Dim drow As DataRow = GridView2.GetDataRow(i)

            Dim str As String = para.Para + ":" + para.Dataval
            paraInfo += str + ","

        Next
        ' Example: parameter rows A=1 and B=2 give "A:1,B:2".
        paraInfo = paraInfo.Substring(0, paraInfo.Length - 1)
        For Each piee As PipeCapClass In GridControl1.DataSource
            If piee.Familytype = fa Then
                piee.ParaInfo = paraInfo
            End If
        Next
        GridControl1.RefreshDataSource()
    End Sub


    Private Sub GridView2_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles GridView2.ValidatingEditor
        '控制参数的更新范围
        Dim ids As Integer() = GridView2.GetSelectedRows()
        Dim pp As ParaClass = GridView2.GetRow(ids(0))
        Dim paly As String = pp.Dataval
        ' An entry that RoadCommonClass.FloatNumberMatch does not accept is marked invalid and the
        ' earlier value is written back.
        If Not RoadCommonClass.FloatNumberMatch(e.Value, 999, True, False) Then
            e.Valid = False
            GridView2.SetRowCellValue(ids(0), "Dataval", paly)
            GridControl2.RefreshDataSource()
            Return
        End If
        e.Valid = True
    End Sub
#End Region
End Class
