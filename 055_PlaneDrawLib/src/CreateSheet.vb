' Builds an editable table of Revit drawing sheets, one row per sheet with its number, name,
' placed views, discipline, title block, orientation and sort order, and sends the edits back to
' Revit. On load, SetData reads every ViewSheet in the document, merges it with the discipline and
' order values stored in the pub_cpt_class_viewMajor table, and binds the resulting SheetProperty
' list to the grid. Child dialogs add, batch-create or re-assign views, and RemoveData keeps each
' view on only one row. OK and Apply first reject duplicate sheet numbers, then rewrite the table,
' then hand the grid and the pending view deletions to the shared ViewEventHandler through an
' ExternalEvent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports NewUserControlProjectGongJinag
''' <summary>
''' Every button and grid handler below edits the same List(Of SheetProperty) bound to PicHost, so
''' changes made by one handler are seen by the next one and by the external event handler.
''' </summary>
Public Class CreateSheet
    Inherits System.Windows.Forms.Form
   ''' <summary>
   ''' One grid row. The grid binds to the properties by field name, such as "major", "direction",
   ''' "title" and "OrderID", so renaming a property breaks the columns and the GetRowCellValue
   ''' lookups in BatchModify_Click.
   ''' </summary>
   Public Class SheetProperty '图纸属性
        Public _sheetName As String
        Public _sheetId As ElementId
        Public _sheetNumber As String
        Public _viewName As String
        ''' <summary>
        ''' Holds view ids and schedule ids. For a schedule placed on a sheet this is the
        ''' ViewSchedule id, not the sheet instance id, which lets RemoveData cast every entry to
        ''' View.
        ''' </summary>
        Public _viewId As List(Of ElementId)
        Public _major As String
        ''' <summary>
        ''' Grouping key for the ordering buttons (up, down, top, bottom). It starts equal to major,
        ''' but the major combo can change it on its own.
        ''' </summary>
        Public _majorStyle As String
        Public _title As String
        Public _direction As String
        ''' <summary>
        ''' Sort position. Rows are compared by this value in CustomColumnSort, and it is stored in
        ''' the database by SaveToSql.
        ''' </summary>
        Public _orderId As Integer
        Public Property OrderID As Integer
            Get
                Return _orderId
            End Get
            Set(value As Integer)
                _orderId = value
            End Set
        End Property
        Public Property ViewId As List(Of ElementId)
            Get
                Return _viewId
            End Get
            Set(value As List(Of ElementId))
                _viewId = value
            End Set
        End Property
        ''' <summary>
        ''' The parameter _sheetId has the same name as the field, so the field must be reached
        ''' through Me. The majorStyle argument is passed the same value as major by SetData.
        ''' </summary>
        Public Sub New(sheetName As String, _sheetId As ElementId, sheetNumber As String, viewName As String, major As String, majorStyle As String, title As String, direction As String)
            Me._sheetName = sheetName
            Me._sheetId = _sheetId
            Me._sheetNumber = sheetNumber
            Me._viewName = viewName
            Me._major = major
            Me._majorStyle = majorStyle
            Me._title = title
            Me._direction = direction
        End Sub
        ''' <summary>
        ''' Used by the batch-create and batch-modify paths, which fill the row through the property
        ''' setters.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Property sheetName As String
            Get
                Return _sheetName
            End Get
            Set(value As String)
                ' A name that NewFrm.JudgeStr rejects is silently dropped, so the old value
                ' (Nothing on a new row) stays. BatchNew_Click strips characters beforehand for
                ' this reason.
                If NewFrm.JudgeStr(value) Then
                    _sheetName = value
                End If

            End Set
        End Property
        Public Property sheetNumber As String
            Get
                Return _sheetNumber
            End Get
            Set(value As String)
                ' The same guard as sheetName: a rejected number leaves _sheetNumber unchanged.
                ' This applies to find-and-replace results as well.
                If NewFrm.JudgeStr(value) Then
                    _sheetNumber = value
                End If

            End Set
        End Property
        Public Property viewName As String
            Get
                Return _viewName
            End Get
            Set(value As String)
                _viewName = value
            End Set
        End Property
        Public Property major As String
            Get
                Return _major
            End Get
            Set(value As String)
                _major = value
            End Set
        End Property
        Public Property title As String
            Get
                Return _title
            End Get
            Set(value As String)
                _title = value
            End Set
        End Property
        Public Property direction As String
            Get
                Return _direction
            End Get
            Set(value As String)
                _direction = value
            End Set
        End Property
        Public Property majorStyle As String
            Get
                Return _majorStyle
            End Get
            Set(value As String)
                _majorStyle = value
            End Set
        End Property
        Public Property sheetId As ElementId
            Get
                Return _sheetId
            End Get
            Set(value As ElementId)
                _sheetId = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Shared across all instances. Load points it at the same list object that the grid is bound
    ''' to, so it reflects later edits to the rows.
    ''' </summary>
    Public Shared datalistA As New List(Of CreateSheet.SheetProperty)
    Public doc As Document
    Public uidoc As UIDocument
    Public m_Handler As New ViewEventHandler()
    ''' <summary>
    ''' Every Revit change (delete, create, apply) goes through this event. Raise only queues
    ''' ViewEventHandler to run when Revit next allows API calls, so the form's state must be copied
    ''' into m_Handler before each Raise.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    ''' <summary>
    ''' Key is a sheet name and the value is the views to remove from that sheet. It is filled by
    ''' merging the NewFrm and AddView dialogs' own dictionaries without duplicate ids, and it is
    ''' passed to the handler on OK or Apply.
    ''' </summary>
    Public listRemove As New Dictionary(Of String, List(Of ElementId)) '需要删除的东西.将同一图纸的所有需要删除的视图记录到key下面

    Private Sub CreateSheet_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The order here matters. The combos are filled before the grid is bound, so the cell
        ' editors already hold every choice that SetData may put in a row.
        DevOperatingClass.SetGridViewAppearance(GvwCompentPic)
        Dim majorList As New List(Of String) From {"结构", "建筑", "无"}
        For Each mStr In majorList
            majorCom.Items.Add(mStr)
        Next
        ' Passing Nothing as the first argument sends the title block names to the repository
        ' combo titleCom. "无" is added afterwards to match SetData's value for sheets without a
        ' title block.
        CreateSheet.AddTitleBlock(Nothing, titleCom, doc)
        titleCom.Items.Add("无")
        Dim diectList As New List(Of String) From {"横向", "竖向"}
        For Each direcStr In diectList
            direcCom.Items.Add(direcStr)
        Next
        Dim datalist As New List(Of SheetProperty)
        CreateSheet.SetData(datalist, doc)
        GvwCompentPic.IndicatorWidth = 50
        ' The grid is bound to the local list. Later handlers cast DataSource back to List(Of
        ' SheetProperty) and mutate it in place.
        Me.PicHost.DataSource = datalist
        '设置datalistA显示的内容.测试用
        datalistA = Me.PicHost.DataSource

    End Sub
    ''' <summary>
    ''' Lists every title block type as "Family : Type", or as the type name alone when both names
    ''' are equal, for example "A1" rather than "A1 : A1". SetData builds titles the same way, so a
    ''' row's title matches a combo item.
    ''' </summary>
    Friend Shared Sub AddTitleBlock(title_amend As DevExpress.XtraEditors.ComboBoxEdit, conm As DevExpress.XtraEditors.Repository.RepositoryItemComboBox, doc As Document) ' '加载标题栏
        Dim FamSymList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements()
        For Each symb As FamilySymbol In FamSymList
            Dim typeName As String = symb.Name '类型名称
            Dim FamName As String = symb.FamilyName '族名称
            Dim name As String = ""
            If typeName = FamName Then
                name = typeName
            Else
                name = FamName + " : " + typeName
            End If
            If title_amend Is Nothing Then
                conm.Items.Add(name)
            Else
                title_amend.Properties.Items.Add(name)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds one SheetProperty per ViewSheet. Major and order come from the database when it has a
    ''' row for the sheet number; otherwise they are derived from the model or the next free order
    ''' value.
    ''' </summary>
    Public Shared Sub SetData(ByRef datalist As List(Of SheetProperty), doc As Document) ' 设置表单的所有数据
        Dim sheetViewDict As New Dictionary(Of ViewSheet, HashSet(Of ElementId))
        Dim sheetList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements()
        ' Schedule instances are collected once and then matched to each sheet through
        ' OwnerViewId, because GetAllPlacedViews is not relied on here for schedules.
        Dim scheduleSheetList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ScheduleSheetInstance)).ToList()
        For Each sheet As ViewSheet In sheetList
            Dim viewId As HashSet(Of ElementId) = sheet.GetAllPlacedViews()
            Dim viewIdList As New HashSet(Of ElementId)
            For Each viewsch As Element In scheduleSheetList '将图纸列表内的明细表加进去
                ' Schedule instances whose name contains "修订明细表" are left out, so they never
                ' appear in the view list or the ids.
                If viewsch.OwnerViewId = sheet.Id AndAlso Not viewsch.Name.Contains("修订明细表") Then
                    viewIdList.Add(viewsch.Id)
                End If
            Next
            For Each id As ElementId In viewId
                viewIdList.Add(id)
            Next
            sheetViewDict.Add(sheet, viewIdList)
        Next
        ' Unit axes used to classify the first title block's HandOrientation as landscape (±X) or
        ' portrait (±Y).
        Dim xVector As New XYZ(1, 0, 0)
        Dim yVector As New XYZ(0, 1, 0)
        ' Declared outside the sheet loop. A title block whose orientation matches neither axis
        ' therefore keeps the value from the previous sheet.
        Dim directionMark As String = "无"
        '获取图章头下面的固定构件
        Dim elelist As List(Of Element) = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements()
        Dim elelistDict As New Dictionary(Of ElementId, List(Of Element))
        For i = 0 To elelist.Count - 1
            Dim ele As Element = elelist(i)
            ' Title blocks are grouped by the view that owns them, which for a sheet's title block
            ' is the sheet id, so that each sheet can look up its own.
            If Not ele.OwnerViewId Is Nothing Then
                If Not elelistDict.ContainsKey(ele.OwnerViewId) Then
                    elelistDict.Add(ele.OwnerViewId, New List(Of Element))
                End If
                elelistDict(ele.OwnerViewId).Add(ele)
            End If
        Next
        ' Starts at 1. GetmaxOrderIDFromSql raises it to (largest stored orderId + 1) only when
        ' that value is at least 1. An empty table leaves it at 1, and a stored maximum of 5 gives
        ' 6.
        Dim maxOrderID As Integer = 1
        Dim addsheetCount As Integer = 0
        GetmaxOrderIDFromSql(maxOrderID)
        For Each sheet As ViewSheet In sheetViewDict.Keys

            elelist = New List(Of Element)
            Dim hasCommon As Boolean = True
            ' A sheet with no title block is treated as "横向", and its title is later set to "无".
            If Not elelistDict.ContainsKey(sheet.Id) Then
                hasCommon = False
                directionMark = "横向"
            Else
                elelist = elelistDict(sheet.Id)
                ' Only the first title block on the sheet decides the orientation and the title.
                Dim handerOrientation As XYZ = CType(elelist.Item(0), FamilyInstance).HandOrientation
                If GridClass.IsSameXYZPt(handerOrientation, xVector) OrElse GridClass.IsSameXYZPt(handerOrientation, -xVector) Then
                    directionMark = "横向"
                ElseIf GridClass.IsSameXYZPt(handerOrientation, yVector) OrElse GridClass.IsSameXYZPt(handerOrientation, -yVector) Then
                    directionMark = "竖向"
                End If
            End If

            Dim viewNameList As New List(Of String)
            Dim viewIdList As New List(Of ElementId)
            Dim dataElelist As New List(Of Element)
            For Each viewID As ElementId In sheetViewDict(sheet)
                Dim name As Element = doc.GetElement(viewID)

                viewNameList.Add(name.Name)
                ' A schedule instance is stored as its ScheduleId so later View casts work, but
                ' its own element still goes into dataElelist for GetMajorName.
                If TypeOf doc.GetElement(viewID) Is ScheduleSheetInstance Then
                    viewIdList.Add(CType(doc.GetElement(viewID), ScheduleSheetInstance).ScheduleId)
                Else
                    viewIdList.Add(viewID)
                End If

                dataElelist.Add(name)
            Next
            Dim viewC As String = ""
            Dim major As String = ""
            Dim orderid As Integer = 0
            GetMajorFromSql(sheet.SheetNumber, major)
            GetOrderIDFromSql(sheet.SheetNumber, orderid)

            ' Sheets with no stored order are numbered after the stored maximum in enumeration
            ' order. With maxOrderID 6 and three unstored sheets, they get 6, 7 and 8.
            If orderid = 0 Then
                orderid = maxOrderID + addsheetCount
                addsheetCount = addsheetCount + 1
            End If
            ' Fallback chain: the stored major, then the major derived from the first placed view
            ' or schedule, then "无".
            If major = "" Then
                If dataElelist.Count > 0 Then
                    major = GetMajorName(dataElelist(0), doc)
                End If
            End If
            If major = "" Then
                major = "无"
            End If
            '-----------------------------------------------------
            If viewNameList.Count = 1 Then
                viewC = viewNameList(0) ' "建施-01"
            ElseIf (viewNameList.Count > 1) Then
                ' Joins the names with commas, so "平面" and "立面" become "平面,立面". The trailing comma
                ' is cut by the Substring call. RemoveViewFromData later splits on the same comma.
                For Each v In viewNameList
                    viewC = viewC + v + ","
                Next
                viewC = viewC.Substring(0, viewC.Length - 1)
            End If
            '标题栏----------------------------------------------------可能遇到重名的族,影响找图块
            Dim title As String = ""
            If hasCommon Then
                Dim typeName As String = CType(doc.GetElement(elelist.Item(0).GetTypeId()), FamilySymbol).Name
                Dim familyName As String = CType(doc.GetElement(elelist.Item(0).GetTypeId()), FamilySymbol).FamilyName
                Dim name As String = ""
                If typeName = familyName Then
                    name = typeName
                Else
                    name = familyName + " : " + typeName
                End If
                title = name
            Else
                title = "无"
            End If
            ' The constructor receives major twice, so majorStyle starts equal to the stored or
            ' derived major.
            Dim sheetP As New SheetProperty(sheet.Name, sheet.Id, sheet.SheetNumber, viewC, major, major, title, directionMark)
            sheetP._orderId = orderid
            sheetP._viewId = viewIdList
            datalist.Add(sheetP)
        Next
    End Sub
    ''' <summary>
    ''' Reads the whole table on every call and scans every row. If several rows share the sheet
    ''' number, the last one wins, and orderid stays 0 when none match, which SetData takes as "not
    ''' stored".
    ''' </summary>
    Private Shared Sub GetOrderIDFromSql(sheetNumber As String, ByRef orderid As Integer)
        Dim sqlCmd1 As String
        sqlCmd1 = "select * from pub_cpt_class_viewMajor"
        Dim sqlData1 As DataSet = Nothing
        SqlDbOperating.g_db.SqlParameters.Clear()
        SqlDbOperating.g_db.QueryInterfacePara(sqlCmd1, sqlData1, Nothing)
        If Not sqlData1 Is Nothing Then
            If sqlData1.Tables.Count > 0 Then
                If sqlData1.Tables(0).Rows.Count > 0 Then
                    For Each lrw As DataRow In sqlData1.Tables(0).Rows
                        If lrw("sheetID") = sheetNumber Then
                            orderid = lrw("orderId")
                        Else
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    Private Shared Sub GetmaxOrderIDFromSql(ByRef maxid As Integer)
        Dim sqlCmd1 As String
        sqlCmd1 = "select * from pub_cpt_class_viewMajor"
        Dim sqlData1 As DataSet = Nothing
        SqlDbOperating.g_db.SqlParameters.Clear()
        SqlDbOperating.g_db.QueryInterfacePara(sqlCmd1, sqlData1, Nothing)
        ' Sentinel below any real order value, so an empty or missing result keeps maxid unchanged
        ' by the check below.
        Dim orderIDmax As Integer = -99999
        If Not sqlData1 Is Nothing Then
            If sqlData1.Tables.Count > 0 Then
                If sqlData1.Tables(0).Rows.Count > 0 Then
                    For Each lrw As DataRow In sqlData1.Tables(0).Rows
                        If lrw("orderId") > orderIDmax Then
                            orderIDmax = lrw("orderId")
                        End If
                    Next
                End If
            End If
        End If
        If orderIDmax >= maxid Then
            maxid = orderIDmax + 1
        End If

    End Sub
    ''' <summary>
    ''' The same full-table scan as GetOrderIDFromSql. major is left as passed in (an empty string
    ''' in SetData) when no row matches the sheet number.
    ''' </summary>
    Public Shared Sub GetMajorFromSql(sheetNumber As String, ByRef major As String)
        Dim sqlCmd1 As String
        sqlCmd1 = "select * from pub_cpt_class_viewMajor"
        Dim sqlData1 As DataSet = Nothing
        SqlDbOperating.g_db.SqlParameters.Clear()
        SqlDbOperating.g_db.QueryInterfacePara(sqlCmd1, sqlData1, Nothing)
        If Not sqlData1 Is Nothing Then
            If sqlData1.Tables.Count > 0 Then
                If sqlData1.Tables(0).Rows.Count > 0 Then
                    For Each lrw As DataRow In sqlData1.Tables(0).Rows
                        If lrw("sheetID") = sheetNumber Then
                            major = lrw("major")
                        Else
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes the type name of the view, or of the schedule behind a schedule instance, and looks it
    ''' up in the Profession lists. The structural list is checked before the architectural one, and
    ''' "无" is returned when neither contains the name.
    ''' </summary>
    Public Shared Function GetMajorName(view As Object, doc As Document)
        Dim majorMark As String = "无"
        Dim profession As New Profession
        Dim typeName As String = ""
        If TypeOf view Is ScheduleSheetInstance Then
            typeName = doc.GetElement(doc.GetElement(CType(view, ScheduleSheetInstance).ScheduleId).GetTypeId()).Name
        Else
            typeName = doc.GetElement(CType(view, View).GetTypeId()).Name
        End If
        If profession.Structurep.Contains(typeName) Then
            majorMark = "结构"
        ElseIf profession.Arcticturep.Contains(typeName) Then
            majorMark = "建筑"
        End If
        Return majorMark
    End Function

    ''' <summary>
    ''' Puts a 1-based row number in the indicator column, so row handle 0 shows "1". Negative
    ''' handles (group rows) keep their default text.
    ''' </summary>
    Private Sub TableRight_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles GvwCompentPic.CustomDrawRowIndicator
        e.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        e.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        If e.Info.IsRowIndicator Then
            If e.RowHandle >= 0 Then
                e.Info.DisplayText = (e.RowHandle + 1).ToString '显示序号  
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns each checked view node from BatchNewFrm into a new row, sharing the chosen title block
    ''' and direction. Numbers are generated against the rows already in the grid.
    ''' </summary>
    Private Sub BatchNew_Click(sender As Object, e As EventArgs) Handles BatchNew.Click
        Dim batchFrm As New BatchNewFrm
        batchFrm.listSheetP = PicHost.DataSource
        If batchFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim metric As String = batchFrm.TitleMetricCob.SelectedItem.ToString
            Dim direction As String = batchFrm.DirecCom.SelectedItem.ToString
            'get选择的节点
            Dim list As List(Of DevExpress.XtraTreeList.Nodes.TreeListNode) = batchFrm.BatchTreelist.GetAllCheckedNodes
            Dim sheetPList As New List(Of SheetProperty)


            Dim majorStr As String = "无"
            Dim emptyCount As Integer = 0
            For i = 0 To list.Count - 1
                ' Nodes without a Tag carry no view id and are skipped. emptyCount is subtracted
                ' from i so that skipped nodes do not use up a sheet number.
                If list.Item(i).Tag Is Nothing Then '有的节点名称是这样-- ,父节点的tag没有
                    emptyCount = emptyCount + 1
                Else
                    Dim selView As View = doc.GetElement(list.Item(i).Tag)
                    majorStr = GetMajorName(selView, doc)
                    Dim sheetP As New SheetProperty
                    sheetP.viewName = list.Item(i).GetDisplayText(0)
                    Dim IDList As New List(Of ElementId)
                    IDList.Add(list.Item(i).Tag)
                    sheetP.ViewId = IDList
                    sheetP.major = majorStr
                    sheetP.majorStyle = majorStr
                    ' Getsheet only sees the rows already in the grid, not sheetPList, so the
                    ' running index (i - emptyCount) supplies the offset. With "建施-03" as the
                    ' highest existing number, the first new architectural view gets "建施-04" and
                    ' the second "建施-05". The index counts across all majors, so a structural view
                    ' at index 1 with no existing "结施" numbers gets "结施-02".
                    sheetP.sheetNumber = Getsheet(i - emptyCount, majorStr, PicHost)
                    If NewFrm.JudgeStr(list.Item(i).GetDisplayText(0)) Then
                        sheetP.sheetName = list.Item(i).GetDisplayText(0)
                    Else
                        ' Strips \ : { } [ ] | ; < > ? ` ~ from the node text before it goes
                        ' through the sheetName setter.
                        Dim exp As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("(\\|\:|\{|\}|\[|\]|\||\;|\<|\>|\?|\`|\~)")
                        sheetP.sheetName = exp.Replace(list.Item(i).GetDisplayText(0), "") ''有些非法字符要删除,却没有很好的封装,尴尬
                    End If
                    ' Uses i, which includes skipped nodes, so order values can jump where a
                    ' parent node was checked.
                    sheetP.OrderID = GetMaxOrderID(PicHost) + i
                    sheetP.direction = direction
                    sheetP.title = metric
                    sheetPList.Add(sheetP)
                End If
            Next
            'set  科目和排序 
            Dim listD As List(Of SheetProperty) = PicHost.DataSource
            ' The new rows are appended to the bound list in place. RefreshDataSource makes the
            ' grid show them.
            listD.AddRange(sheetPList)
            PicHost.DataSource = listD
            PicHost.RefreshDataSource()
        End If
    End Sub

    ''' <summary>
    ''' Returns the largest OrderID in the grid plus 1, and 1 for an empty grid, because the scan
    ''' starts at 0.
    ''' </summary>
    Public Shared Function GetMaxOrderID(picHost As DevExpress.XtraGrid.GridControl)
        Dim maxOrderID As Integer = 0
        For Each s As SheetProperty In picHost.DataSource
            If s.OrderID > maxOrderID Then
                maxOrderID = s.OrderID
            End If

        Next
        Return maxOrderID + 1
    End Function

    ''' <summary>
    ''' 获取当前图纸号
    ''' </summary>
    ''' <param name="index">第几个?从0开始</param>
    Public Shared Function Getsheet(index As Integer, major As String, picHost As DevExpress.XtraGrid.GridControl) As String

        Dim sheet As String = ""
        Dim sheetList As List(Of SheetProperty) = picHost.DataSource
        Dim sheetNumberList As New List(Of String)
        For Each s As SheetProperty In sheetList
            sheetNumberList.Add(s.sheetNumber)
        Next
        'get建筑结构最大的编号
        Dim dictN As New Dictionary(Of String, List(Of Integer)) 'string种类如建筑,结构 ,List为序号,方便比较,可能是复合列表
        For Each s As String In sheetNumberList
            ' Only numbers of the form prefix-number count. "建施-02" adds 2 under "建施". Numbers
            ' without a dash, or with a non-numeric second part such as "建施-A", are ignored.
            If Not s.Contains("-") Then
                Continue For
            End If
            ' Only the first two parts are read, so "建施-02-1" counts as 2.
            Dim list As List(Of String) = s.Split("-").ToList '将编号切割成列表方便判断
            If dictN.ContainsKey(list(0)) Then
                If IsNumeric(list(1)) Then
                    dictN(list(0)).Add(CInt(list(1)))
                Else
                    Continue For
                End If

            Else
                If IsNumeric(list(1)) Then
                    dictN.Add(list(0), New List(Of Integer))
                    dictN(list(0)).Add(CInt(list(1)))
                Else
                    Continue For
                End If
            End If
        Next

        Select Case major '根据专业初始化创建的图纸编号.
            Case "建筑"
                If dictN.ContainsKey("建施") Then
                    ' n starts at 0, so a prefix that exists only with zero or negative suffixes
                    ' behaves like a missing one.
                    Dim n As Integer = 0
                    For Each i As Integer In dictN.Item("建施")
                        If i > n Then
                            n = i
                        End If
                    Next
                    Dim index1 As Integer = n + index + 1 'n是已有的编号中最大的.再加上已新建的数量.然后从0起加.所以+1.如1建施,创建时编号从2开始
                    sheet = "建施-" & NeedZero(index1)
                Else
                    Dim index1 As Integer = index + 1
                    sheet = "建施-" & NeedZero(index1)
                End If
            Case "结构"
                If dictN.ContainsKey("结施") Then
                    Dim n As Integer = 0
                    For Each i As Integer In dictN.Item("结施")
                        If i > n Then
                            n = i
                        End If
                    Next
                    Dim index1 As Integer = n + index + 1 'n是已有的编号中最大的.再加上已新建的数量.然后从0起加.所以+1.如1建施,创建时编号从2开始
                    sheet = "结施-" & NeedZero(index1)
                Else
                    Dim index1 As Integer = index + 1
                    sheet = "结施-" & NeedZero(index1)
                End If
            Case "无"
                If dictN.ContainsKey("Cx") Then
                    Dim n As Integer = 0
                    For Each i As Integer In dictN.Item("Cx")
                        If i > n Then
                            n = i
                        End If
                    Next
                    Dim index1 As Integer = n + index + 1 'n是已有的编号中最大的.再加上已新建的数量.然后从0起加.所以+1.如1建施,创建时编号从2开始
                    sheet = "Cx-" & NeedZero(index1)
                Else
                    Dim index1 As Integer = index + 1
                    sheet = "Cx-" & NeedZero(index1)
                End If
        End Select
        Return sheet
    End Function
    ''' <summary>
    ''' 1变成01
    ''' </summary>
    Public Shared Function NeedZero(num As Integer)
        Dim numStr As String = ""
        If num.ToString.Length = 1 Then
            numStr = "0" & CStr(num)
        Else
            numStr = CStr(num)
        End If
        Return numStr
    End Function

    ''' <summary>
    ''' Opens NewFrm with the shared external event, so it can act in Revit, and then appends the
    ''' sheet it defines to the grid.
    ''' </summary>
    Private Sub BtnNew_Click(sender As Object, e As EventArgs) Handles BtnNew.Click '新建
        Dim newForm As New NewFrm
        newForm.PicHost = PicHost
        newForm.doc = doc
        newForm.m_ExEvent = m_ExEvent
        newForm.m_Handler = m_Handler

        If newForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim listD As List(Of SheetProperty) = PicHost.DataSource
            ' The dialog's removal list is merged into the form-level listRemove by sheet name,
            ' skipping ids already recorded, so the deletions run together on OK or Apply.
            For Each s As String In newForm.listRemove.Keys '因为删除后才加入的,所以不用对其他加入的视图删除操作起作用,只是记录新建时候删除的
                If Not listRemove.ContainsKey(s) Then
                    listRemove.Add(s, New List(Of ElementId))
                End If
                For Each i As ElementId In newForm.listRemove.Item(s)
                    If Not listRemove.Item(s).Contains(i) Then
                        listRemove.Item(s).Add(i)
                    End If
                Next
            Next
            newForm.newSheetProperty.OrderID = GetMaxOrderID(PicHost)
            listD.Add(newForm.newSheetProperty)
            ' The new sheet takes its views away from every other row. Only rows with the same
            ' sheet number are left alone.
            RemoveData(PicHost, newForm.newSheetProperty.ViewId, newForm.newSheetProperty)
            PicHost.DataSource = listD
            PicHost.RefreshDataSource()

        End If
    End Sub


    ''' <summary>
    ''' For each row except the one named key, rebuilds the name string and id list by pairing every
    ''' name in the row with every id in list and keeping the pairs whose element name differs.
    ''' </summary>
    Private Sub RemoveViewFromData(key As String, list As List(Of ElementId), ByRef newl As List(Of SheetProperty))
        Dim str As String = ""

        For Each s As SheetProperty In newl
            If s.sheetName = key Then
                Continue For

            Else
                str = ""
                Dim listE As New List(Of ElementId)
                Dim viewNameList As List(Of String) = s.viewName.Split(",").ToList
                Dim idList As List(Of ElementId) = s.ViewId
                For Each i As String In viewNameList
                    For Each e As ElementId In list
                        Dim v As Element = doc.GetElement(e)
                        If Not v.Name = i Then
                            str = str & i & ","
                            listE.Add(e)
                        End If
                    Next

                Next
                If Not str.Length = 0 Then
                    str = str.Remove(str.Length - 1)
                End If

                s.viewName = str
                s.ViewId = listE
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lets the user edit the focused row's views in AddView. Afterwards, the chosen views are
    ''' removed from every other row and the dialog's pending deletions are merged into listRemove.
    ''' </summary>
    Private Sub viewBtn_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles viewBtn.ButtonClick
        Dim viewCom As DevExpress.XtraEditors.ButtonEdit = sender
        Dim viewStr As String = viewCom.EditValue
        Dim addViewForm As New AddView
        addViewForm.doc = doc
        addViewForm.beforeStr = GvwCompentPic.GetFocusedRow.ViewId
        addViewForm.PicHost = PicHost
        addViewForm.outSheetName = GvwCompentPic.GetFocusedRow.sheetName
        addViewForm.listSheetP = PicHost.DataSource
        If addViewForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sheet As SheetProperty = GvwCompentPic.GetFocusedRow()
            ' The ids are always replaced, but the text only changes when liststr is non-empty. An
            ' empty liststr means the dialog returned OK without a new list.
            sheet.ViewId = addViewForm.listviewID
            If Not addViewForm.liststr = "" Then '保存点确定按钮了
                viewCom.Text = addViewForm.liststr
                sheet.viewName = addViewForm.liststr
            End If
            RemoveData(PicHost, sheet.ViewId, sheet)
            For Each sheetName As String In addViewForm.listRemove.Keys
                If Not listRemove.ContainsKey(sheetName) Then
                    listRemove.Add(sheetName, New List(Of ElementId))
                End If
                For Each vid As ElementId In addViewForm.listRemove.Item(sheetName)
                    If Not listRemove.Item(sheetName).Contains(vid) Then
                        listRemove.Item(sheetName).Add(vid)
                    End If
                Next

            Next
        End If
        PicHost.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Rows that share the given sheet's number are skipped. Every other row loses any view in
    ''' listRemove, and its name string is rebuilt from the ids that remain.
    ''' </summary>
    Private Sub RemoveData(picHost As DevExpress.XtraGrid.GridControl, listRemove As List(Of ElementId), sheet As SheetProperty)
        For Each s As SheetProperty In picHost.DataSource

            If s.sheetNumber = sheet.sheetNumber Then '跳过

            Else
                ' Walks backwards so that removing an entry does not shift entries still to be
                ' visited.
                For i = s.ViewId.Count - 1 To 0 Step -1
                    If listRemove.Contains(s.ViewId(i)) Then
                        ' Schedules and legends are kept because Revit lets them appear on more
                        ' than one sheet, while other views can be placed on only one.
                        If Not CType(doc.GetElement(s.ViewId(i)), View).ViewType = ViewType.Schedule AndAlso Not CType(doc.GetElement(s.ViewId(i)), View).ViewType = ViewType.Legend Then
                            s.ViewId.Remove(s.ViewId(i))
                        End If

                    End If
                Next
                Dim viewStr As String = ""
                For Each i As ElementId In s.ViewId

                    ' Names are rebuilt from the document, so the text always follows the ids
                    ' after the removal.
                    viewStr = viewStr & doc.GetElement(i).Name & ","
                Next
                If viewStr.Count > 0 Then
                    viewStr = viewStr.TrimEnd(",")
                End If
                s.viewName = viewStr
            End If

        Next

        picHost.RefreshDataSource()

    End Sub

    Private Sub BatchModify_Click(sender As Object, e As EventArgs) Handles BatchModify.Click
        ' GetSelectedRows can include negative handles for group rows, and they are filtered out
        ' below. The backward loop stores the handles in reverse, so the first element is the last
        ' selected row.
        Dim rowHandleList As List(Of Integer) = GvwCompentPic.GetSelectedRows().ToList '选中行号
        Dim rowHandleList1 As New List(Of Integer) '屏蔽掉表头(选中一行时,结果会多一个数值为-1的表头选择)
        For i = rowHandleList.Count - 1 To 0 Step -1
            If rowHandleList(i) >= 0 Then
                rowHandleList1.Add(rowHandleList(i))
            End If
        Next

        If rowHandleList1.Count = 0 Then
            MsgBox("请选择需要修改的内容", vbInformation + vbOKOnly, "提示")
            Return
        End If

        Dim newPro As New SheetProperty

        ' Values from the first stored row are the defaults. The loop replaces each with "不修改" as
        ' soon as any selected row differs, and once set, it stays.
        Dim major As Object = GvwCompentPic.GetRowCellValue(rowHandleList1.Item(0), "major")
        Dim direction As Object = GvwCompentPic.GetRowCellValue(rowHandleList1.Item(0), "direction")
        Dim title As Object = GvwCompentPic.GetRowCellValue(rowHandleList1.Item(0), "title")

        newPro.major = major '默认第一个值是它,如果别的不一样就用不修改代替
        newPro.direction = direction
        newPro.title = title

        For i = 0 To rowHandleList1.Count - 1  '遍历选择的行.判断值是否不一样,不一样用 不修改 代替
            If Not newPro.major = "不修改" Then
                If GvwCompentPic.GetRowCellValue(rowHandleList1.Item(i), "major") <> major Then
                    newPro.major = "不修改"
                Else
                    newPro.major = major
                End If
            End If
            If Not newPro.direction = "不修改" Then
                If GvwCompentPic.GetRowCellValue(rowHandleList1.Item(i), "direction") <> direction Then
                    newPro.direction = "不修改"
                Else
                    newPro.direction = direction
                End If
            End If
            If Not newPro.title = "不修改" Then
                If GvwCompentPic.GetRowCellValue(rowHandleList1.Item(i), "title") <> title Then
                    newPro.title = "不修改"
                Else
                    newPro.title = title
                End If
            End If
        Next

        Dim batchAmendForm As New BatchAmend
        batchAmendForm.SheetPro = newPro
        If batchAmendForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim newP As SheetProperty = batchAmendForm.newSheetPro
            Dim listP As List(Of SheetProperty) = GvwCompentPic.DataSource
            For i = 0 To rowHandleList1.Count - 1
                Dim sheet As SheetProperty = GvwCompentPic.GetRow(rowHandleList1.Item(i))

                ' "不修改" coming back from BatchAmend means "leave as is". A changed major also
                ' resets majorStyle, so the row regroups under its new major.
                If Not newP.major = "不修改" Then
                    sheet.major = newP.major
                    sheet.majorStyle = newP.major
                End If
                If Not newP.direction = "不修改" Then
                    sheet.direction = newP.direction
                End If
                If Not newP.title = "不修改" Then
                    sheet.title = newP.title
                End If
            Next
            PicHost.RefreshDataSource()
            PicHost.Refresh()
        End If
    End Sub


    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        ' Only collects the rows. The actual deletion is done by ViewEventHandler when Revit runs
        ' the raised event, using listDeleSheet.
        Dim rowhandels() As Integer = GvwCompentPic.GetSelectedRows()
        Dim listP As List(Of SheetProperty) = GvwCompentPic.DataSource
        Dim listDe As New List(Of SheetProperty)
        For Each i As Integer In rowhandels
            If i < 0 Then Continue For
            listDe.Add(GvwCompentPic.GetRow(i))
        Next
        If listDe.Count = 0 Then
            Return
        End If
        m_Handler.doc = doc
        m_Handler.listDeleSheet = listDe
        m_Handler.CreateSheet = Me
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' For each selected row, from first to last, swaps OrderID with the row directly above it.
    ''' Rows with a different majorStyle are skipped, so swaps never cross groups.
    ''' </summary>
    Private Sub BtnUp_Click(sender As Object, e As EventArgs) Handles BtnUp.Click
        Dim rowhandels() As Integer = GvwCompentPic.GetSelectedRows()
        Dim listP As List(Of SheetProperty) = GvwCompentPic.DataSource
        For i = 0 To rowhandels.Count - 1
            Dim a As Integer = rowhandels(i)
            If GvwCompentPic.IsGroupRow(a) Then
                Continue For
            End If
            Dim sheetnow As SheetProperty = GvwCompentPic.GetRow(a)
            Dim sheetbe As SheetProperty = GvwCompentPic.GetRow(a - 1)
            ' The first row has nothing above it. When the neighbour comes back as Nothing, or
            ' shares the same OrderID, the whole loop ends, not just this row.
            If sheetbe Is Nothing Then
                Return
            End If
            If sheetnow.OrderID = sheetbe.OrderID Then Return
            If Not sheetnow.majorStyle = sheetbe.majorStyle Then   ' 顺序不同,不就换
                Continue For
            End If
            Dim b As Integer = sheetnow.OrderID
            sheetnow.OrderID = sheetbe.OrderID
            sheetbe.OrderID = b
            PicHost.RefreshDataSource()
        Next
    End Sub

    Private Sub BtnDown_Click(sender As Object, e As EventArgs) Handles BtnDown.Click
        Dim rowhandels() As Integer = GvwCompentPic.GetSelectedRows()
        Dim listP As List(Of SheetProperty) = GvwCompentPic.DataSource
        ' Walks the selection from last to first, mirroring BtnUp_Click, and swaps each row with
        ' the one directly below it under the same majorStyle rules.
        For i = rowhandels.Count - 1 To 0 Step -1
            Dim a As Integer = rowhandels(i)
            If GvwCompentPic.IsGroupRow(a) Then
                Continue For
            End If
            Dim sheetnow As SheetProperty = GvwCompentPic.GetRow(a)
            Dim sheetbe As SheetProperty = GvwCompentPic.GetRow(a + 1)
            If sheetbe Is Nothing Then
                Return
            End If

            If sheetnow.OrderID = sheetbe.OrderID Then Return
            If Not sheetnow.majorStyle = sheetbe.majorStyle Then   ' 顺序不同,不就换 modif_majorStyle
                Continue For
            End If
            Dim b As Integer = sheetnow.OrderID
            sheetnow.OrderID = sheetbe.OrderID
            sheetbe.OrderID = b
            PicHost.RefreshDataSource()
        Next
    End Sub

    Private Sub SearchChange_Click(sender As Object, e As EventArgs) Handles SearchChange.Click '查找替换
        Dim findForm As New FindReplace
        findForm.PicHost = Me.PicHost
        If findForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim strfind As String = findForm.Text_Find.Text '查找那个字符
            Dim strRe As String = findForm.Replace_Find.Text '替换为
            Dim num As Integer = 0 '计算多少个图纸
            ' Replaces the text only in sheet numbers and counts changed rows, not occurrences.
            ' The sheetNumber setter can still reject the result, and the row is counted anyway.
            For Each sheet As SheetProperty In Me.PicHost.DataSource
                If sheet.sheetNumber.Contains(strfind) Then
                    sheet.sheetNumber = sheet.sheetNumber.Replace(strfind, strRe)
                    num = num + 1
                End If
            Next
            MsgBox("全部完成。完成" & CStr(num) & "处替换", vbInformation + vbOKOnly, "完成替换")
        End If
        PicHost.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Sorts the OrderID column by its numeric value. Other columns keep the grid's default
    ''' comparison.
    ''' </summary>
    Private Sub GvwCompentPic_CustomColumnSort(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles GvwCompentPic.CustomColumnSort
        If e.Column.FieldName = "OrderID" Then
            Dim x As Double = CType(e.RowObject1, SheetProperty).OrderID
            Dim y As Double = CType(e.RowObject2, SheetProperty).OrderID
            e.Handled = True
            e.Result = x.CompareTo(y)
        End If
    End Sub

    ''' <summary>
    ''' Moves each selected row before its group. Its OrderID becomes one less than the lowest
    ''' OrderID among rows with the same majorStyle. With a minimum of 3, the row gets 2, and a row
    ''' already at the minimum drops by one again.
    ''' </summary>
    Private Sub BtnTop_Click(sender As Object, e As EventArgs) Handles BtnTop.Click
        Dim rowhandels() As Integer = GvwCompentPic.GetSelectedRows()
        Dim listP As List(Of SheetProperty) = GvwCompentPic.DataSource
        For i = 0 To rowhandels.Count - 1
            Dim a As Integer = rowhandels(i)
            If GvwCompentPic.IsGroupRow(a) Then
                Continue For
            End If
            Dim sheetnow As SheetProperty = GvwCompentPic.GetRow(a)
            Dim b As Integer = CType(GetMajorMaxOrMin(sheetnow.majorStyle, True), Integer)
            ' GetMajorMaxOrMin returns an index into the data list, so it is turned into a grid
            ' row handle before GetRow.
            Dim asheetvalue As Integer = GvwCompentPic.GetRowHandle(b)
            Dim sheetbe As SheetProperty = GvwCompentPic.GetRow(asheetvalue)
            Dim c As Integer = sheetnow.OrderID
            sheetnow.OrderID = sheetbe.OrderID - 1
        Next
        PicHost.RefreshDataSource()
    End Sub
    ''' <summary>
    ''' Scans rows with the given majorStyle and returns the list index, not the OrderID. With isMAX
    ''' True it returns the index of the lowest OrderID, and with False the index of the highest.
    ''' When no row matches, it returns 0.
    ''' </summary>
    Private Function GetMajorMaxOrMin(majorStyle As String, isMAX As Boolean) '获取处于最大最小值的的图纸编号
        Dim rownum As Integer = 0
        Dim listP As List(Of SheetProperty) = GvwCompentPic.DataSource
        Dim rownum_preMax As Double = Double.MinValue
        Dim rownum_nextMin As Double = Double.MaxValue
        For i = 0 To listP.Count - 1
            If Not listP.Item(i).majorStyle = majorStyle Then
                Continue For
            End If
            If listP.Item(i).OrderID < rownum_nextMin Then
                If isMAX Then
                    rownum_nextMin = listP.Item(i).OrderID
                    rownum = i
                End If
            End If
            If listP.Item(i).OrderID > rownum_preMax Then
                If Not isMAX Then
                    rownum_preMax = listP.Item(i).OrderID
                    rownum = i
                End If
            End If
        Next
        Return rownum
    End Function

    ''' <summary>
    ''' Moves each selected row after its group by setting its OrderID to the highest OrderID in the
    ''' same majorStyle plus 1. A maximum of 9 gives 10.
    ''' </summary>
    Private Sub BtnBottom_Click(sender As Object, e As EventArgs) Handles BtnBottom.Click
        Dim rowhandels() As Integer = GvwCompentPic.GetSelectedRows()
        Dim listP As List(Of SheetProperty) = GvwCompentPic.DataSource
        For i = 0 To rowhandels.Count - 1
            Dim a As Integer = rowhandels(i)
            If GvwCompentPic.IsGroupRow(a) Then
                Continue For
            End If
            Dim sheetnow As SheetProperty = GvwCompentPic.GetRow(a)
            Dim b As Integer = CType(GetMajorMaxOrMin(sheetnow.majorStyle, False), Integer)
            Dim asheetvalue As Integer = GvwCompentPic.GetRowHandle(b)
            Dim sheetbe As SheetProperty = GvwCompentPic.GetRow(asheetvalue)
            Dim c As Integer = sheetnow.OrderID
            sheetnow.OrderID = sheetbe.OrderID + 1
        Next
        PicHost.RefreshDataSource()
    End Sub
    ''' <summary>
    ''' Only changes majorStyle of the focused row. major, which SaveToSql stores, is not touched
    ''' here.
    ''' </summary>
    Private Sub majorCom_SelectedValueChanged(sender As Object, e As EventArgs) Handles majorCom.SelectedValueChanged
        Dim majorCom As DevExpress.XtraEditors.ComboBoxEdit = sender
        Dim str As String = majorCom.Text
        Dim sheet As SheetProperty = GvwCompentPic.GetFocusedRow()
        sheet.majorStyle = str
        PicHost.Refresh()
    End Sub

    ''' <summary>
    ''' The joined view names can be longer than the cell, so the full text is shown as a tooltip on
    ''' hover.
    ''' </summary>
    Private Sub viewBtn_MouseEnter(sender As Object, e As EventArgs) Handles viewBtn.MouseEnter
        Dim btn As DevExpress.XtraEditors.ButtonEdit = sender
        btn.ToolTip = "daw"
        ToolTip1.SetToolTip(btn, btn.Text)
    End Sub
    ''' <summary>
    ''' Reports whether the node's view (its Tag) is used by any grid row or placed on any Revit
    ''' sheet, and returns the name of a Revit sheet holding it. isHave is only ever set to True, so
    ''' the caller must pass False in.
    ''' </summary>
    Public Shared Function JudgeIsHaveSheet(viewName As DevExpress.XtraTreeList.Nodes.TreeListNode,
                                            ByRef isHave As Boolean, doc As Document, picHost As DevExpress.XtraGrid.GridControl)
        Dim isHaveStr As String = ""
        Dim sheetList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements()
        ' The first pass checks grid rows, which can hold assignments not yet written to Revit.
        For Each s As SheetProperty In picHost.DataSource
            If Not s.ViewId Is Nothing Then
                Dim viewIdList As List(Of ElementId) = s.ViewId
                For Each id As ElementId In viewIdList
                    If viewIdList.Contains(viewName.Tag) Then
                        isHave = True
                    End If
                Next
            End If
        Next
        '创功正常的程序,如第一层写值.再后面只判断相对应的,但是Revit可以删除第一层图纸.为了兼容,还要重新再遍历一遍,扣腚.没有list.Cantains的方法,只能多一层遍历,我也是去了曲线,这种我知道.
        For Each sheet As ViewSheet In sheetList
            Dim viewIDlist As HashSet(Of ElementId) = sheet.GetAllPlacedViews()
            For Each viewid As ElementId In viewIDlist
                If viewName.Tag = viewid Then
                    isHave = True
                    isHaveStr = sheet.Name
                    ' Leaves only the inner loop. If the view is found on several sheets,
                    ' isHaveStr ends with the name of the last one scanned.
                    Exit For  '找到就不再找同名
                End If
            Next
        Next

        Return isHaveStr
    End Function

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        If PicHost.DataSource Is Nothing Then
            Me.Close()
        End If


        ' Duplicate numbers are refused before anything is written, because SaveToSql keys rows by
        ' sheet number.
        If JudgeRepetition(PicHost.DataSource) Then
            MsgBox("存在重复图纸编号", vbInformation + vbOKOnly, "提示")
            Return
        End If



        ' The database is rewritten before Revit is changed, so the stored major and order values
        ' match the grid even if the event runs later.
        SaveToSql(PicHost.DataSource)
        m_Handler.doc = doc
        m_Handler.uidoc = uidoc
        m_Handler.PicHost = Me.PicHost
        m_Handler.listRemove = listRemove
        m_Handler.CreateSheet = Me
        ' Marks this run as the final one for the handler. Apply raises the same event without
        ' setting close.
        m_Handler.close = True
        m_ExEvent.Raise()

    End Sub

    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        If PicHost.DataSource Is Nothing Then
            Return
        End If
        If JudgeRepetition(PicHost.DataSource) Then
            MsgBox("存在重复图纸编号", vbInformation + vbOKOnly, "提示")
            Return
        End If
        SaveToSql(PicHost.DataSource)
        m_Handler.doc = doc
        m_Handler.uidoc = uidoc
        m_Handler.listRemove = listRemove
        m_Handler.PicHost = PicHost
        m_Handler.CreateSheet = Me
        m_ExEvent.Raise()

    End Sub
    ''' <summary>
    ''' Returns True when two rows share a sheet number. For example, "建施-01" twice gives three
    ''' numbers but two distinct values.
    ''' </summary>
    Private Function JudgeRepetition(dataSource As List(Of CreateSheet.SheetProperty)) '判断是否有重复图纸编号
        Dim isRepetition As Boolean = False
        Dim listnumber As New List(Of String)
        For Each sheet As SheetProperty In dataSource
            listnumber.Add(sheet.sheetNumber)
        Next
        If Not listnumber.Distinct.Count = listnumber.Count Then
            isRepetition = True
        End If
        Return isRepetition
    End Function
    ''' <summary>
    ''' Replaces the whole table with the grid's contents. Every row is deleted first, then one row
    ''' is inserted per sheet, so rows for sheets no longer in the grid are dropped.
    ''' </summary>
    Private Sub SaveToSql(dataSource As List(Of CreateSheet.SheetProperty)) '保存到sql数据库
        Dim sqlCmd1 As String
        sqlCmd1 = "delete from  pub_cpt_class_viewMajor"

        SqlDbOperating.g_db.SqlParameters.Clear()
        SqlDbOperating.g_db.ExecSQLPara(sqlCmd1, True, "", CommandType.Text)
        For Each sheet As SheetProperty In dataSource
            Dim sqlcmd As String
            sqlcmd = "insert into pub_cpt_class_viewMajor values(?,?,?)"
            SqlDbOperating.g_db.SqlParameters.Clear()
            ' The positional parameters must follow the table's column order (sheet number, major,
            ' order), which is the order the Get*FromSql helpers read back as sheetID, major and
            ' orderId.
            SqlDbOperating.g_db.SqlParameters.Add(sheet.sheetNumber, Nothing, Nothing, Nothing)
            SqlDbOperating.g_db.SqlParameters.Add(sheet.major, Nothing, Nothing, Nothing)
            SqlDbOperating.g_db.SqlParameters.Add(sheet.OrderID, Nothing, Nothing, Nothing)
            SqlDbOperating.g_db.ExecSQLPara(sqlcmd, True, "", CommandType.Text)
        Next

    End Sub


    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    Private Sub GvwCompentPic_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles GvwCompentPic.CustomDrawCell
        ' Paints the sheet-number cell red when another row has the same number. Rows with the
        ' same OrderID as this one, including itself, are not compared. Every row is scanned for
        ' each painted cell.
        If e.Column.Caption = "图纸编号" Then
            Dim listDataSource As List(Of SheetProperty) = PicHost.DataSource
            Dim sheet As SheetProperty = GvwCompentPic.GetRow(e.RowHandle)
            If sheet Is Nothing Then
                Return
            End If
            e.Appearance.BackColor = System.Drawing.Color.White
            For Each sheet1 In listDataSource

                If sheet1.OrderID = sheet.OrderID Then
                    Continue For
                End If

                If sheet.sheetNumber = sheet1.sheetNumber Then
                    e.Appearance.BackColor = System.Drawing.Color.FromArgb(240, 0, 0)
                End If
            Next
        End If
    End Sub
    Private Sub GvwCompentPic_KeyDown(sender As Object, e As KeyEventArgs) Handles GvwCompentPic.KeyDown
        ' The Delete key takes the same path as BtnDel_Click: it collects non-negative row handles
        ' and lets ViewEventHandler delete them through the external event.
        If e.KeyCode = Keys.Delete Then
            Dim rowhandels() As Integer = GvwCompentPic.GetSelectedRows()
            If rowhandels.Count = 0 Then
                Return
            End If
            Dim listP As List(Of SheetProperty) = GvwCompentPic.DataSource
            Dim listDe As New List(Of SheetProperty)
            For Each i As Integer In rowhandels
                If i < 0 Then Continue For
                listDe.Add(GvwCompentPic.GetRow(i))
            Next
            If listDe.Count = 0 Then
                Return
            End If
            m_Handler.doc = doc
            m_Handler.listDeleSheet = listDe
            m_Handler.CreateSheet = Me
            m_ExEvent.Raise()

        End If
    End Sub
End Class
