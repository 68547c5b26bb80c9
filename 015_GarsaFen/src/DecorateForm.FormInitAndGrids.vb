' Runs a modeless Revit dialog for placing decoration elements of one class, chosen by the class
' id given to Init. Init sets the window up for that class, loads filter rules from the document's
' data storage, and binds a DevExpress grid to the class's element types, filtered by thickness
' and name keywords. A second, collapsible grid shows the editable properties of the selected
' type. Placement, type edits and property writes are not made by the form itself. Buttons and
' validated edits set shared state (m_TypeId, m_drawType, handler fields) and then raise an
' ExternalEvent, so DecorateTransaction does the work in the Revit API context. Two flags switch
' off the change handlers while the grids are refilled.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik
Imports GraphicsMathLib
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Views.Grid
Imports GarsaFen.NewUserControlProjectLorleRel
Public Class DecorateForm
    ''' <summary>
    ''' Shared fields keep one value per field for the whole process, shared by every DecorateForm
    ''' instance rather than held per open form.
    ''' </summary>
    Private Shared m_selectTP As String = ""  '选择的类型
    Private Shared m_selectLDM As String = ""  '选择的类型
    Private Shared m_selectTJX As String = ""  '选择的类型
    Private Shared m_selectNQM As String = ""  '选择的类型
    Private Shared m_selectQQ As String = ""  '选择的类型
    Private Shared m_selectWQM As String = ""  '选择的类型
    Private Shared m_selectZSZM As String = ""  '选择的类型
    Private Shared m_selectZSWM As String = ""  '选择的类型
    Private Shared m_selectJZMJ As String = ""  '选择的类型
    Private Shared m_selectJSJ As String = ""  '选择的类型
    Private Shared m_selectLCZS As String = ""  '选择的类型
    Private Shared m_selectZBW As String = ""  '选择的类型
    Private Shared m_selectLBW As String = ""  '选择的类型
    Private Shared m_selectWQFS As String = ""  '选择的类型
    Private Shared m_selectDTJB As String = ""  '选择的类型
    Private Shared m_selectWMQJ As String = ""  '选择的类型


    '定义变量
    Private m_doc As Document = Nothing
    ''' <summary>
    ''' Class id passed to Init. It selects the window setup, the pick mode in Button2 and the
    ''' validation branch in both grid validators.
    ''' </summary>
    Public m_classId As Integer = 0
    ''' <summary>
    ''' Shared, so each Init overwrites it for every instance, and an id that Init does not match
    ''' keeps the previous value. It prefixes type property names, so a class name followed by 底高度
    ''' names the bottom-height property read into the grid.
    ''' </summary>
    Public Shared m_className As String
    ''' <summary>
    ''' Maps a type name (the key) to its ElementId. UpdateTypeGrid rebuilds it on every refresh,
    ''' and the placement buttons resolve the focused row's TypeValue through it; a name missing
    ''' here makes them return silently.
    ''' </summary>
    Public m_TypeIdColl As Collection
    ''' <summary>
    ''' Display text of the focused type-grid cell, captured in GridView1_CellValueChanging before
    ''' the new value is committed.
    ''' </summary>
    Public m_oldValue As String = ""
    '踢脚线默认
    Public jheight As String = "300"
    Public tepWidth As String = "0"

    ''' <summary>
    ''' Property-grid cell value captured in PropertyGrid_CellClick. The validators compare each
    ''' edit with it to ignore unchanged values, and PropertyGridValueChange writes it back into the
    ''' cell when input is rejected.
    ''' </summary>
    Private oldProperty As String = ""

    ''' <summary>
    ''' Levels chosen in the level dialog by Button3 or Button7. Each such click clears it first,
    ''' Cancel clears it again, and the raised event reads it when it runs.
    ''' </summary>
    Public m_selectLevels As New List(Of Level)  '选择的楼层
    ''' <summary>
    ''' Type whose properties the property grid shows and validates. Init sets it to the first grid
    ''' row's id; with an empty grid it stays Nothing, which makes the property readers and the
    ''' property change handler return early.
    ''' </summary>
    Public m_SelectTypeId As ElementId '选择的类型id
    Public m_Mats As List(Of String)
    ''' <summary>
    ''' Records which grid opened the drop-down; PropertyGrid_CellClick sets it to 2.
    ''' </summary>
    Public m_GridIndex As Integer = 1

    ''' <summary>
    ''' Last clicked property-grid cell. ComboBoxCol_SelectedIndexChanged hides the combo box only
    ''' once this is set.
    ''' </summary>
    Public m_Cell As DataGridViewCellEventArgs = Nothing
    ''' <summary>
    ''' Gate for GridView1_CellValueChanged. UpdateTypeGrid clears it while it rebinds the data
    ''' source, so the refill is not taken as user edits, and sets it back afterwards even when the
    ''' refill fails.
    ''' </summary>
    Public m_bCellValueChangedMsg As Boolean = False
    ''' <summary>
    ''' The same kind of gate for the property grid, cleared by ReadOtherProperty while it inserts
    ''' rows.
    ''' </summary>
    Public m_bCellValueChangedMsg_ As Boolean = False


    ''' <summary>
    ''' Whether the property panel is expanded. The Button5 handlers flip it only after resizing.
    ''' </summary>
    Public m_bShowProperty As Boolean = False

    Public m_PlanViewGenLevel As ElementId = Nothing

    ''' <summary>
    ''' Handler run by m_ExEvent. Each caller sets funName and any inputs on it before Raise,
    ''' because the handler runs later in the Revit API context and reads them at that time.
    ''' </summary>
    Public m_Handler As DecorateTransaction
    Public m_ExEvent As ExternalEvent
    ''' <summary>
    ''' Rule settings used by CheckRule: m_check1 turns on the thickness limit m_text1 (in mm), and
    ''' m_check2 turns on the keyword filter m_text2. GetZSRules loads them in Init and LinkLabel1
    ''' edits them.
    ''' </summary>
    Public m_check1 As Boolean = True
    Public m_check2 As Boolean = False
    Public m_text1 As String = ""
    Public m_text2 As String = ""

    ''' <summary>
    ''' Chooses what thickness CheckRule measures: 0 reads the slab thickness of the type, and 1
    ''' reads a wall type's width. Init sets 1 for tjxClassid, nqmClassid and qqClassid.
    ''' </summary>
    Public m_index As Integer = 0 '楼板底板标识  0表示楼板，1表示底板

    ''' <summary>
    ''' Data storage object that holds the rule strings, created inside a transaction in Init.
    ''' </summary>
    Public m_data As DataSaveInDataStorage
    Public m_newlist As New List(Of String)
    ''' <summary>
    ''' New value typed into the type grid, captured in GridView1_CellValueChanging.
    ''' TypeGridValueChange validates this value.
    ''' </summary>
    Public changevalue As String = ""
    ''' <summary>
    ''' Sets the form up for one decoration class, and the order of steps matters. The Select Case
    ''' sets Text, m_className and m_index. GetZSRules, the CheckRule calls inside UpdateTypeGrid
    ''' and AddItems all depend on those, and the rules must be loaded before UpdateTypeGrid filters
    ''' the types. Room settings are read inside a committed transaction only while m_roomDataCol is
    ''' still Nothing.
    ''' </summary>
    Public Sub Init(doc As Document, classId As Integer)

        Dim roomTran As Transaction
        If m_roomDataCol Is Nothing Then
            roomTran = New Transaction(doc, "Other")
            roomTran.Start()
            m_roomDataCol = SettingClass.ReadRoomSet(doc)
            roomTran.Commit()
        End If
        Me.Size = New Size(466, 300)
        SplitProperty.Panel2Collapsed = True
        ' The handler gets its back-reference to this form before the ExternalEvent is created
        ' around it, so the form is already set when the handler first runs.
        m_Handler = New DecorateTransaction
        m_Handler.ZsForm = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)
        SetType(doc)

        m_doc = doc
        m_TypeIdColl = New Collection
        m_classId = classId


        ' Each case sets the window title, funName, the class name used as a property prefix, the
        ' width, and which buttons and grid columns show. An id that matches no case leaves Text
        ' at its designer value and m_className at whatever the last Init set.
        Select Case classId
            Case tpClassid
                Me.Text = "布置天棚"
                funcName = "布置天棚"
                m_className = "天棚"
                Me.Size = New Size(400, Me.Size.Height)
                Button9.Visible = True  '选面布置
                Button11.Visible = True '批量布置
            Case ldmClassid
                Me.Text = "布置楼地面"
                funcName = "布置楼地面"
                Me.Size = New Size(460, Me.Size.Height)
                GridView1.Columns(3).Visible = True
                m_className = "楼地面"
                Button9.Visible = True  '选面布置
                Button11.Visible = True '批量布置
            Case tjxClassid
                Me.Text = "布置踢脚线"
                funcName = "布置踢脚线"
                m_className = "踢脚线"
                Me.Size = New Size(520, Me.Size.Height)
                ' Column 3 shows only for the classes that turn it on here. Column 2 shows for
                ' tjxClassid, nqmClassid and qqClassid, and two of them rename it to match the
                ' 无连接高度 property.
                GridView1.Columns(2).Visible = True
                GridView1.Columns(2).Caption = "无连接高度"
                GridView1.Columns(3).Visible = True
                Button11.Visible = True '批量布置
                m_index = 1

            Case nqmClassid
                Me.Text = "布置内墙面"
                funcName = "布置内墙面"

                m_className = "内墙面"
                Me.Size = New Size(520, Me.Size.Height)

                GridView1.Columns(2).Visible = True
                GridView1.Columns(3).Visible = True

                Button11.Visible = True '批量布置
                m_index = 1
            Case qqClassid
                Me.Text = "布置墙裙"
                funcName = "布置墙裙"

                m_className = "墙裙"
                Me.Size = New Size(520, Me.Size.Height)
                GridView1.Columns(2).Visible = True
                GridView1.Columns(2).Caption = "无连接高度"

                GridView1.Columns(3).Visible = True

                Button11.Visible = True '批量布置
                m_index = 1
            Case wqmClassid
                Me.Text = "布置外墙面"
                funcName = "布置外墙面"

                m_className = "外墙面"
                ' This class also grows the height to 350 instead of the 300 set at the start.
                Me.Size = New Size(490, 350)
                GridView1.Columns(3).Visible = True
            Case dlzmClassid
                Me.Text = "布置柱面"
                funcName = "布置柱面"
                m_className = "独立柱面"
            Case lczsClassid
                Me.Text = "布置梁侧装饰"
                funcName = "布置梁侧装饰"
                m_className = "梁侧装饰"
            Case zbwClassid
                Me.Text = "布置柱保温"
                funcName = "布置柱保温"
                m_className = "柱保温"
            Case lbwClassid
                Me.Text = "布置梁保温"
                funcName = "布置梁保温"
                m_className = "梁保温"
            Case wqfsClassid
                Me.Text = "布置外墙防水"
                funcName = "布置外墙防水"
                m_className = "外墙防水"
            Case dtjbClassid
                Me.Text = "布置电梯井壁"
                funcName = "布置电梯井壁"
                m_className = "电梯井壁"
            Case wmqjClassid
                Me.Text = "布置屋面起卷"
                funcName = "布置屋面起卷"
                Button4.Location = New System.Drawing.Point(12, 60)
                m_className = "屋面起卷"
            Case wmClassid
                Me.Text = "布置屋面"
                funcName = "布置屋面"
                Button12.Visible = True
                m_className = "屋面装饰"
            Case jzmjClassid
                Me.Text = "布置建筑面积"
                funcName = "布置建筑面积"
                m_className = "建筑面积"
            Case jsjClassid
                Me.Text = "布置脚手架"
                funcName = "布置脚手架"
                m_className = "外墙脚手架"
            Case Else
        End Select

        GridView1.BestFitColumns()

        ' On failure the transaction rolls back, the stack trace is shown, and m_data keeps
        ' whatever value it had before.
        Dim tran As New Transaction(m_doc, "生成数据集")
        Try
            tran.Start()

            m_data = New DataSaveInDataStorage(m_doc)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
        '更新规则设置
        DecorateForm.GetZSRules(doc, Text, m_data, m_check1, m_check2, m_text1, m_text2)
        ' An empty exemption list sends every type through CheckRule.
        Dim newlist As New List(Of String)
        UpdateTypeGrid(classId, newlist)
        ' Preselects the first row's type for the property panel; with an empty grid
        ' m_SelectTypeId stays Nothing.
        If GridView1.RowCount <> 0 Then m_SelectTypeId = New ElementId(DirectCast(GridView1.GetRow(0), DecoratrRowClass).Id)

        m_Mats = ComponentFunctionLib.GeometryClass.GetWallMaterials(doc)

        ' Fills the height drop-downs. AddItems appends items without clearing, and Init calls it
        ' once.
        AddItems()
    End Sub

    '获取窗体文本名称和标识
    Public Shared Function GetZSText(classId As Integer) As String
        ' Uses the same title table as Init, plus titles for the two slab ids; any other id
        ' returns an empty string.
        Dim funcName As String = ""
        Select Case classId
            Case tpClassid
                funcName = "布置天棚"
            Case ldmClassid
                funcName = "布置楼地面"
            Case tjxClassid
                funcName = "布置踢脚线"
            Case nqmClassid
                funcName = "布置内墙面"
            Case qqClassid
                funcName = "布置墙裙"
            Case wqmClassid
                funcName = "布置外墙面"
            Case dlzmClassid
                funcName = "布置柱面"
            Case lczsClassid
                funcName = "布置梁侧装饰"
            Case zbwClassid
                funcName = "布置柱保温"
            Case lbwClassid
                funcName = "布置梁保温"
            Case wqfsClassid
                funcName = "布置外墙防水"
            Case dtjbClassid
                funcName = "布置电梯井壁"
            Case wmqjClassid
                funcName = "布置屋面起卷"
            Case wmClassid
                funcName = "布置屋面"
            Case jzmjClassid
                funcName = "布置建筑面积"
            Case jsjClassid
                funcName = "布置脚手架"
            Case baseFloorClassid
                funcName = "底板"
            Case floorClassid
                funcName = "楼板"
            Case Else
                Return ""
        End Select
        Return funcName
    End Function

    '获取closrules
    Public Shared Sub GetZSRules(doc As Document, FormName As String, data As DataSaveInDataStorage, ByRef check1 As Boolean, ByRef check2 As Boolean, ByRef text1 As String, ByRef text2 As String)
        '获取数据集
        Dim tran As New Transaction(doc, "获取数据集")
        ' GetRule may write default rule strings into the data storage, so it runs inside a
        ' transaction. Any exception rolls the transaction back and is only shown, leaving the
        ' ByRef values as far as GetRule had set them.
        Try
            tran.Start()
            GetRule(FormName, data, check1, check2, text1, text2)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the type grid and m_TypeIdColl for one class. A type is skipped if its name repeats
    ''' one already added, with a message. It is also skipped if CheckRule rejects it, unless its id
    ''' string is in newlist. For each kept type it reads three text properties named by prefixing
    ''' m_className, then binds the list. Names are VB Collection keys, which compare without regard
    ''' to case, so names that differ only in letter case also count as repeats.
    ''' </summary>
    Public Sub UpdateTypeGrid(classId As Integer, newlist As List(Of String))
        '清除类型信息
        Me.m_TypeIdColl.Clear()
        Dim ZsTypeList As List(Of Element) = Nothing

        ZsTypeList = Decorate.GetZsType(m_doc, classId).ToList()
        '更新装饰类型
        m_bCellValueChangedMsg = False
        Dim deRowCls As List(Of DecoratrRowClass) = New List(Of DecoratrRowClass)
        Try
            For i As Integer = 0 To ZsTypeList.Count - 1
                If m_TypeIdColl.Contains(ZsTypeList(i).Name) Then
                    MsgBox("构件类型名称重复(" & ZsTypeList(i).Name & ")！", vbOKOnly, "提示：")
                    Continue For
                End If
                ' The id string serves both as the exemption key in newlist and, through CInt, as
                ' the row's Id. An id beyond Integer range throws, and the Catch then ends the
                ' whole refill.
                Dim EID = ZsTypeList(i).Id.ToString
                If Not newlist.Contains(EID) Then
                    If Not CheckRule(ZsTypeList(i)) Then
                        Continue For
                    End If
                End If
                Dim title As String = ZsTypeList(i).Name
                Dim clastr As String = Me.m_className
                Dim UpHeight As String = ""
                ' Rows for the 踢脚线 and 墙裙 classes use the 无连接高度 property as their top value; every
                ' other class uses 顶高度. AddItems follows the same rule, so the drop-down offers
                ' choices for the same property.
                If clastr = "踢脚线" Or clastr = "墙裙" Then
                    UpHeight = RevitDBOClass.GetPropertyValue(ZsTypeList(i), clastr & "无连接高度", m_doc)
                Else
                    UpHeight = RevitDBOClass.GetPropertyValue(ZsTypeList(i), clastr & "顶高度", m_doc)
                End If
                Dim DownHeight As String = RevitDBOClass.GetPropertyValue(ZsTypeList(i), clastr & "底高度", m_doc)
                Dim Remark As String = RevitDBOClass.GetPropertyValue(ZsTypeList(i), clastr & "描述", m_doc)
                Dim drc As DecoratrRowClass = New DecoratrRowClass(CInt(EID), title, UpHeight, DownHeight, Remark)
                deRowCls.Add(drc)
                ' The name is added only after its row is built, so the duplicate check sees the
                ' names of accepted types only. A type that CheckRule rejected does not block a
                ' later type with the same name.
                m_TypeIdColl.Add(ZsTypeList(i).Id, ZsTypeList(i).Name)
            Next
            ' Binding happens once, after the loop. If any property read throws, the grid keeps
            ' its previous data source while m_TypeIdColl is already partly rebuilt.
            GridControl1.DataSource = deRowCls
            GridView1.RefreshData()
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try


        m_bCellValueChangedMsg = True

    End Sub

    ''' <summary>
    ''' Fills the property grid with the selected type's editable properties. Their definitions come
    ''' from RevitDBOClass.m_GJPropertyColl under the key read from the type's 构件类型 value; an
    ''' unknown key leaves the grid empty. Rows keep definition order because each is inserted at
    ''' the running count. Change events stay gated off until all rows are in.
    ''' </summary>
    Public Sub ReadOtherProperty()
        PropertyGrid.Rows.Clear()

        If m_SelectTypeId Is Nothing Then Return

        m_bCellValueChangedMsg_ = False

        Dim ele As Element = m_doc.GetElement(m_SelectTypeId)
        Dim type As String = RevitDBOClass.GetProperValue(ele, m_doc, "构件类型")
        Dim count As Integer = 0
        If RevitDBOClass.m_GJPropertyColl IsNot Nothing AndAlso RevitDBOClass.m_GJPropertyColl.ContainsKey(type) Then
            Dim propertys As Collection = RevitDBOClass.m_GJPropertyColl.Item(type)
            If propertys IsNot Nothing Then
                For Each item As PropertyData In propertys
                    ' Properties in this name list, and 楼层位置, get no row; all others go on to the
                    ' per-type checks below.
                    If Not (item.propertyName <> "构件类型" AndAlso item.propertyName <> "所属房间" AndAlso
                         item.propertyName <> "描述" AndAlso item.propertyName <> "显示类型" AndAlso item.propertyName <> "平面位置" AndAlso item.propertyName <> "是否为拆分装饰" AndAlso item.propertyName <> "是否为异形踢脚线" AndAlso item.propertyName <> "卷起高度") OrElse item.propertyName = "楼层位置" Then
                    Else
                        ' The thickness row is listed only for the three type names named here;
                        ' every other type skips it.
                        If item.propertyName = "厚度" Then
                            If type <> "梁保温" AndAlso type <> "天棚" AndAlso type <> "柱保温" Then Continue For
                        End If
                        Select Case type
                            Case "内墙面", "墙裙", "外墙面"
                                If item.propertyName = "依附墙体材质" OrElse item.propertyName = "保温基层" Then
                                    Continue For
                                End If
                            Case "梁侧装饰"
                                If item.propertyName = "顶高度" OrElse item.propertyName = "底高度" Then
                                    Continue For
                                End If
                            Case "屋面装饰"
                                If item.propertyName = "屋面类型" OrElse item.propertyName = "底标高" OrElse item.propertyName = "底高度" Then
                                    Continue For
                                End If
                            Case "梁保温"
                                If item.propertyName = "顶高度" OrElse item.propertyName = "底高度" Then
                                    Continue For
                                End If
                            ' For these two types, Exit For ends the loop at the first property
                            ' that reaches this point, so their grid stays empty.
                            Case "外墙脚手架"
                                Exit For
                            Case "建筑面积"
                                Exit For
                            Case Else
                        End Select

                        Dim infoValue As String = RevitDBOClass.GetProperValue(ele, m_doc, item.propertyName)
                        ' A missing value shows as an empty cell.
                        If infoValue Is Nothing Then infoValue = ""
                        PropertyGrid.Rows.Insert(count)

                        PropertyGrid.Rows(count).Cells(0).Value = item.propertyName
                        ' Shown under a display name. PropertyGridValueChange and
                        ' PropertyGrid_CellClick map this name back to 厚度 before they look up the
                        ' definition.
                        If item.propertyName = "厚度" Then
                            PropertyGrid.Rows(count).Cells(0).Value = "保温厚度mm"
                        End If
                        PropertyGrid.Rows(count).Cells(1).Value = infoValue

                        count += 1

                    End If


                Next
            End If
        End If

        m_bCellValueChangedMsg_ = True
    End Sub

    Public Sub ReadSomeProperty()
        If m_SelectTypeId Is Nothing Then Return
        If Me.Text = "布置建筑面积" Then
            Dim ele As Element = m_doc.GetElement(m_SelectTypeId)
        End If
        If Me.Text = "布置脚手架" Then
            Dim ele As Element = m_doc.GetElement(m_SelectTypeId)
        End If

    End Sub


    Private Sub ShowComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, Optional ByVal GridIndex As Integer = 1)

    End Sub

    Private Sub ExitComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal GridIndex As Integer)
    End Sub


    ''' <summary>
    ''' Manual placement. It resolves the focused row's type name to an ElementId, sets the shared
    ''' type and draw mode, and queues the handler's CreateZS step. The handler runs after this
    ''' method returns, which is why every input is set before Raise. With no focused row the user
    ''' gets a message; a name not in m_TypeIdColl returns without one.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Dim rowStr As String = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        If Not m_TypeIdColl.Contains(rowStr) Then
            Return
        End If

        m_TypeId = CType(m_TypeIdColl.Item(rowStr), ElementId)
        m_drawType = DrawType.Manual
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return
    End Sub

    '选房间绘制
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Dim rowStr As String = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        If Not m_TypeIdColl.Contains(rowStr) Then
            Return
        End If
        m_TypeId = CType(m_TypeIdColl.Item(rowStr), ElementId)

        ' The pick mode depends on the class: column classes pick columns, lczsClassid picks
        ' beams, and every other class, wmClassid included, picks rooms.
        Select Case m_classId
            Case dlzmClassid, zbwClassid
                Decorate.m_drawType = DrawType.PickColumn       '选择柱绘制
            Case wmClassid
                Decorate.m_drawType = DrawType.PickRoom     '选择屋面绘制
            Case lczsClassid
                Decorate.m_drawType = DrawType.PickBeam       '选择梁绘制
            Case Else
                Decorate.m_drawType = DrawType.PickRoom     '选择房间绘制
        End Select
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return
    End Sub

    '选板绘制
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Dim rowStr As String = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        If Not m_TypeIdColl.Contains(rowStr) Then
            Return
        End If
        m_TypeId = CType(m_TypeIdColl.Item(rowStr), ElementId)
        ' Same checks as Button1, but with the slab-pick mode.
        Decorate.m_drawType = DrawType.PickFloor       '选板绘制
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return
    End Sub

    '楼层布置
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Cleared first, so levels from an earlier run never carry into this one, even when the
        ' row checks below return early.
        m_selectLevels.Clear()
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Dim rowStr As String = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        If Not m_TypeIdColl.Contains(rowStr) Then
            Return
        End If
        m_TypeId = CType(m_TypeIdColl.Item(rowStr), ElementId)
        Decorate.m_drawType = DrawType.ForLevels       '选择楼层绘制
        Dim levels As New List(Of Level)
        levels = RevitFloorClass.GetFloorLevels(m_doc)

        '弹出界面选择楼层
        Dim SelectFloorForm As New SelectLevelForm
        SelectFloorForm.Init(levels, m_doc)
        Dim result As DialogResult = SelectFloorForm.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK Then
            For Each lvl As Level In levels
                ' Levels are matched by text. Each checked item is split at 层 and 第 is removed
                ' from the first part, so an item reading 第3层 yields 3 and selects every level
                ' whose 楼层编号 property is exactly 3. A level matched by several checked items is
                ' added once per match, and the list follows the order returned by GetFloorLevels.
                Dim floorindexRevit As String = RevitDBOClass.GetPropertyValue(lvl, "楼层编号", m_doc)
                For i As Integer = 0 To SelectFloorForm.FloorList.CheckedItems.Count - 1
                    Dim floorName() As String = Split(SelectFloorForm.FloorList.CheckedItems(i).ToString, "层")
                    Dim floorIndex As String = floorName(0).Replace("第", "")
                    If floorIndex = floorindexRevit Then
                        m_selectLevels.Add(lvl)
                    Else
                        Continue For
                    End If
                Next
            Next

            ' The event is raised only on OK, after m_selectLevels is complete; Cancel leaves
            ' nothing selected.
            m_Handler.funName = "CreateZS"
            m_ExEvent.Raise()
        ElseIf result = System.Windows.Forms.DialogResult.Cancel Then
            m_selectLevels.Clear()
        End If
    End Sub

    '手动布置
    Private Sub Button6_Click(sender As Object, e As EventArgs)
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Dim rowStr As String = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        If Not m_TypeIdColl.Contains(rowStr) Then
            Return
        End If
        m_TypeId = CType(m_TypeIdColl.Item(rowStr), ElementId)
        ' Same flow as Button1, but it sets the mode through Decorate.m_drawType.
        Decorate.m_drawType = DrawType.Manual       '手动绘制
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return
    End Sub

    '选房间布置
    Private Sub Button8_Click(sender As Object, e As EventArgs)
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Dim rowStr As String = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        If Not m_TypeIdColl.Contains(rowStr) Then
            Return
        End If
        m_TypeId = CType(m_TypeIdColl.Item(rowStr), ElementId)
        '选择房间绘制
        Decorate.m_drawType = DrawType.PickRoom
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return
    End Sub

    '楼层布置
    Private Sub Button7_Click(sender As Object, e As EventArgs)

        ' Same level-selection flow as Button3, including the clear at the start and the text
        ' matching of checked items.
        m_selectLevels.Clear()
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Dim rowStr As String = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        If Not m_TypeIdColl.Contains(rowStr) Then
            Return
        End If
        m_TypeId = CType(m_TypeIdColl.Item(rowStr), ElementId)
        Decorate.m_drawType = DrawType.ForLevels       '选择楼层绘制
        Dim levels As New List(Of Level)
        levels = RevitFloorClass.GetFloorLevels(m_doc)

        '弹出界面选择楼层
        Dim SelectFloorForm As New SelectLevelForm
        SelectFloorForm.Init(levels, m_doc)
        Dim result As DialogResult = SelectFloorForm.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK Then
            For Each lvl As Level In levels
                Dim floorindexRevit As String = RevitDBOClass.GetPropertyValue(lvl, "楼层编号", m_doc)
                For i As Integer = 0 To SelectFloorForm.FloorList.CheckedItems.Count - 1
                    Dim floorName() As String = Split(SelectFloorForm.FloorList.CheckedItems(i).ToString, "层")
                    Dim floorIndex As String = floorName(0).Replace("第", "")
                    If floorIndex = floorindexRevit Then
                        m_selectLevels.Add(lvl)
                    Else
                        Continue For
                    End If
                Next
            Next

            m_Handler.funName = "CreateZS"
            m_ExEvent.Raise()
        ElseIf result = System.Windows.Forms.DialogResult.Cancel Then
            m_selectLevels.Clear()
        End If
    End Sub

    '选择构件类型
    Private Sub TypeGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs)
        Dim proterty As Collection = RevitDBOClass.m_GJPropertyColl.Item("装饰构件")
    End Sub

    Private Sub CBBItems(ByRef Elems As List(Of Element), ByRef WallT As String)
        If Elems.Count = 0 OrElse Elems Is Nothing Then Return
        Dim Materials As New List(Of String)
        For i As Integer = 0 To Elems.Count - 1
            ' In VB, comparing a String with Nothing is true for an empty string too, so both
            ' tests amount to requiring a non-empty material name. ComboBoxCol then receives each
            ' distinct material once.
            If Not RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", m_doc) = "" OrElse Not RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", m_doc) = Nothing Then
                If Not ComboBoxCol.Items.Contains(RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", m_doc)) Then
                    ComboBoxCol.Items.Add(RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", m_doc))
                End If

            End If

        Next
    End Sub

    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)

    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        ' The handler adds, copies and deletes types. These buttons only pick the step and raise
        ' the event, and copy and delete first need a focused row.
        Me.m_Handler.funName = "AddType"
        Me.m_ExEvent.Raise()
        Return
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请选择一个构件类型", vbOKOnly, "提示")
            Return
        End If
        Me.m_Handler.funName = "CopyType"
        Me.m_ExEvent.Raise()
        Return
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        If GridView1.FocusedRowHandle = -1 Then Return
        Me.m_Handler.funName = "DeleteType"
        Me.m_ExEvent.Raise()
        Return
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs)
        ' Toggles the property panel by testing the old state before flipping it. Collapsing sets
        ' the height to 350 for the 布置内墙面 and 布置墙裙 titles and to 300 for the rest; expanding sets
        ' it to 520. The width is the left panel's width plus 20. Properties are reloaded only
        ' when the panel is now shown.
        If m_bShowProperty Then
            If Me.Text = "布置内墙面" OrElse Me.Text = "布置墙裙" Then
                Me.Size = New Size(SplitProperty.Panel1.ClientSize.Width + 20, 350)
            Else
                Me.Size = New Size(SplitProperty.Panel1.ClientSize.Width + 20, 300)
            End If
            SplitProperty.Panel2Collapsed = True

        Else
            Me.Size = New Size(SplitProperty.Panel1.ClientSize.Width + 20, 520)
            SplitProperty.Panel2Collapsed = False
        End If

        m_bShowProperty = Not m_bShowProperty
        ReadSomeProperty()
        If m_bShowProperty Then
            ReadOtherProperty()
        End If

    End Sub

    Private Sub PropertyGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles PropertyGrid.CellValueChanged
        ' Ignored while ReadOtherProperty fills rows, or when no type is selected. A change that
        ' passes PropertyGridValueChange is handed to the handler as the raw cell event.
        If Not m_bCellValueChangedMsg_ Then Return
        If m_SelectTypeId Is Nothing Then Return
        If PropertyGridValueChange(e) Then
            Me.m_Handler.PropertyChangeCell = e
            Me.m_Handler.funName = "PropertyGridValueChange"
            Me.m_ExEvent.Raise()
        End If
    End Sub
    '属性栏内容改变
    Public Function PropertyGridValueChange(e As DataGridViewCellEventArgs) As Boolean
        ' Validates one property-grid edit before the handler writes it; True means the handler
        ' should apply it. The allowed values come from the property definition's valueList, found
        ' under the type's 构件类型 value and then the property name. Collection.Item throws for an
        ' unknown key. Rejected input shows a message and puts an earlier value back into the
        ' cell.
        Dim curType As Element = m_doc.GetElement(m_SelectTypeId)
        Dim Pname As String = Me.PropertyGrid.Rows(e.RowIndex).Cells(0).Value
        Dim Pvalue As String = Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        If Pname = "保温厚度mm" Then Pname = "厚度"
        Dim con As String = RevitDBOClass.GetProperValue(curType, m_doc, "构件类型")
        Dim proterty As Collection = RevitDBOClass.m_GJPropertyColl.Item(con)
        Dim datalist() As String = (DirectCast(proterty.Item(Pname), PropertyData)).valueList
        ' This material property is accepted as it is, before the unchanged-value check.
        If Pname = "保温层材料" Then
            Return True
        Else

            ' A value equal to oldProperty, captured when the cell was clicked, needs no write.
            If Pvalue = Me.oldProperty Then
                Return False
            End If

            Select Case m_classId
                Case tpClassid, tjxClassid, qqClassid, lczsClassid
                    ' The free-text names 做法描述 and 备注, and 显示类型, are accepted without checks.
                    If Not (Pname <> "做法描述" AndAlso Pname <> "备注") OrElse Pname = "显示类型" Then
                        Return True
                    Else
                        ' Names that contain 是否 accept only an entry from the value list.
                        If Pname.Contains("是否") Then
                            If datalist IsNot Nothing Then
                                For Each stra In datalist
                                    If stra = Pvalue Then
                                        GoTo here
                                    End If
                                Next
                            End If
                            MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                            Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                            Return False
                        End If
                        ' Thickness must be a number above zero.
                        If Pname = "厚度" Then
                            If Pvalue <> "" AndAlso IsNumeric(Pvalue) AndAlso CDbl(Pvalue) > 0 Then
                                GoTo here
                            Else
                                MsgBox("输入格式有误，请重新输入", MsgBoxStyle.OkOnly, "提示")
                                Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                                Return True
                            End If
                        End If
                        ' These two names accept any number, zero and negative included.
                        If Pname = "天棚吊顶高度" OrElse Pname = "支撑点底高度" Then
                            If Pvalue <> "" AndAlso IsNumeric(Pvalue) Then
                                GoTo here
                            Else
                                MsgBox("输入格式有误，请重新输入", MsgBoxStyle.OkOnly, "提示")
                                Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                                Return True
                            End If
                        End If
                        ' Any other property accepts a listed value or a number above zero. For
                        ' example, 0 and -5 are rejected while 120 passes.
                        If datalist IsNot Nothing Then
                            For Each stra In datalist
                                If stra = Pvalue Then
                                    GoTo here
                                End If
                            Next
                        End If
                        If Pvalue <> "" AndAlso IsNumeric(Pvalue) AndAlso CDbl(Pvalue) > 0 Then
                            GoTo here
                        End If
                        MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                        Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                        Return False
                    End If

                Case ldmClassid
                    If Pname = "底高度" Then
                        ' The floor bottom height accepts a number, one of three keywords, or 层底标高
                        ' followed by a number. For 层底标高+200, Replace leaves +200, which IsNumeric
                        ' accepts; 层底标高abc leaves abc and is rejected.
                        If Pvalue <> "同板顶" AndAlso Pvalue <> "随板顶" AndAlso Pvalue <> "层底标高" AndAlso Not IsNumeric(Pvalue) Then
                            If Pvalue.Contains("层底标高") AndAlso IsNumeric(Pvalue.Replace("层底标高", "")) Then
                                GoTo here
                            Else
                                MsgBox("请输入具体数值，同板顶，层底标高±数值，比如200，同板顶，层底标高+200，层底标高-200", vbOKOnly, "提示")
                                Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                                Return False
                            End If
                        End If
                    Else
                        If Not (Pname <> "做法描述" AndAlso Pname <> "备注") OrElse Pname = "显示类型" Then
                            Return True
                        Else
                            If Pname.Contains("是否") Then
                                If datalist IsNot Nothing Then
                                    For Each stra In datalist
                                        If stra = Pvalue Then
                                            GoTo here
                                        End If
                                    Next
                                End If
                                MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                                ' For ldmClassid the cell is restored from the type's current
                                ' property value rather than from oldProperty.
                                Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = RevitDBOClass.GetPropertyValue(curType, Pname, m_doc)
                                Return False
                            Else

                                Dim num As Double
                                If datalist IsNot Nothing Then
                                    For Each stra In datalist
                                        If stra = Pvalue Then
                                            GoTo here
                                        End If
                                    Next
                                End If
                                num = -1
                                ' TryParse sets num to 0 on failure, so the num > 0 test rejects
                                ' non-numbers. An accepted number is written back as the parsed
                                ' Double, so 0200 shows as 200.
                                Double.TryParse(Pvalue, num)

                                If Pvalue <> "" AndAlso IsNumeric(Pvalue) AndAlso num > 0 Then
                                    Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = num

                                    GoTo here
                                End If
                                MsgBox("输入格式有误", MsgBoxStyle.Information, "提示")
                                Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = RevitDBOClass.GetPropertyValue(curType, Pname, m_doc)
                                Return False


                            End If
                        End If
                    End If
                ' Keeps each height pair in order. A numeric top height must be above the type's
                ' bottom height, and a numeric bottom height below the top; the check runs only
                ' when the stored partner value is numeric. With a bottom of 100, a top of 3000
                ' passes and 50 is rejected. Non-numeric heights must match the value list.
                Case dtjbClassid, nqmClassid, wqmClassid, dlzmClassid, wqfsClassid, lbwClassid, zbwClassid
                    '输入是数字
                    If Pname = "顶高度" Then
                        If Pvalue <> "" AndAlso IsNumeric(Pvalue) Then
                            Dim BotHeight As String = RevitDBOClass.GetPropertyValue(curType, "底高度", m_doc)
                            If IsNumeric(BotHeight) Then
                                If CDbl(Pvalue) <= CDbl(BotHeight) Then
                                    MsgBox("顶高度要高于底高度！", vbOKOnly, "提示")
                                    Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                                    Return False
                                End If
                            End If
                        Else
                            If datalist IsNot Nothing Then
                                For Each stra In datalist
                                    If stra = Pvalue Then
                                        GoTo here
                                    End If
                                Next
                            End If
                            MsgBox("请输入数字！", vbOKOnly, "提示")
                            Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                        End If

                    Else
                        If Pname = "底高度" Then
                            If Pvalue <> "" AndAlso IsNumeric(Pvalue) Then
                                Dim TopHeight As String = RevitDBOClass.GetPropertyValue(curType, "顶高度", m_doc)
                                If IsNumeric(TopHeight) Then
                                    If CDbl(Pvalue) >= CDbl(TopHeight) Then
                                        MsgBox("顶高度要高于底高度！", vbOKOnly, "提示")
                                        Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                                        Return False
                                    End If
                                End If
                            Else
                                If datalist IsNot Nothing Then
                                    For Each stra In datalist
                                        If stra = Pvalue Then
                                            GoTo here
                                        End If
                                    Next
                                End If
                                MsgBox("请输入数字！", vbOKOnly, "提示")
                                Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                            End If

                        Else
                            If Pname = "厚度" Then
                                If Pvalue <> "" AndAlso IsNumeric(Pvalue) Then
                                    ' Thickness in this group allows zero, unlike the first group,
                                    ' which needs a value above zero.
                                    If CDbl(Pvalue) > 0 OrElse CDbl(Pvalue) = 0 Then
                                        GoTo here
                                    Else
                                        MsgBox("请输入正整数！", vbOKOnly, "提示")
                                        Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                                    End If
                                Else
                                    MsgBox("请输入数字！", vbOKOnly, "提示")
                                    Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                                End If
                            Else
                                If Not (Pname <> "做法描述" AndAlso Pname <> "备注") OrElse Pname = "显示类型" Then
                                Else
                                    If Pname.Contains("是否") Then
                                        If datalist IsNot Nothing Then
                                            For Each stra In datalist
                                                If stra = Pvalue Then
                                                    GoTo here
                                                End If
                                            Next
                                        End If
                                        MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                                        Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                                        Return False
                                    Else
                                        ' The 防水材料层 property may be cleared to an empty string or
                                        ' set to a listed value.
                                        If Pname = "防水材料层" Then
                                            If Pvalue = "" Then
                                                GoTo here
                                            ElseIf datalist IsNot Nothing Then
                                                For Each stra In datalist
                                                    If stra = Pvalue Then
                                                        GoTo here
                                                    End If
                                                Next
                                            End If
                                            MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                                            Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                                            Return False
                                        Else
                                            If datalist IsNot Nothing Then
                                                For Each stra In datalist
                                                    If stra = Pvalue Then
                                                        GoTo here
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If

                                End If

                            End If

                        End If
                    End If

                Case Else
                    ' Other classes defer to OtherClass.InspectValue, keyed by class name,
                    ' property and value, and the cell is restored when that check fails.
                    If OtherClass.InspectValue(m_className, Pname, Pvalue) = False Then
                        Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldProperty
                        Return False
                    End If
            End Select
here:
            Return True
        End If

    End Function
    '选择类型表
    Public Function TypeGridValueChange(e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) As Boolean
        ' Validates a type-grid edit. When it passes, the column caption, the new value and the
        ' focused row are stored on the handler for its TypeGridValueChange step. The value comes
        ' from changevalue, set in CellValueChanging, and the definition key joins m_className
        ' with the caption, for example a class name followed by 顶高度.
        Dim curType As Element = m_doc.GetElement(m_SelectTypeId)
        Dim Pname As String = e.Column.GetCaption()
        Dim Pvalue As String = changevalue '将所编辑的单元格的新值赋值给pvalue
        ' Renaming the type skips both validation and the definition lookup.
        If Pname = "类型" Then
            Me.m_Handler.PName = Pname
            Me.m_Handler.Pvalue = Pvalue
            Me.m_Handler.ChangeRow = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass)
            Return True
        End If
        Dim con As String = RevitDBOClass.GetProperValue(curType, m_doc, "构件类型")
        Dim proterty As Collection = RevitDBOClass.m_GJPropertyColl.Item(con)
        ' Collection.Item throws when the joined name has no definition, so every editable column
        ' other than 类型 needs a matching property under this prefix.
        Dim datalist() As String = (DirectCast(proterty.Item(m_className & Pname), PropertyData)).valueList '找到所对应属性的可选值
        If Pvalue = Me.oldProperty Then
            Return False
        End If

        Select Case m_classId
            Case tpClassid, tjxClassid, qqClassid, lczsClassid '天棚 踢脚线 墙裙 梁侧装饰
                ' In this group both heights take a listed value or a number above zero.
                If Pname = "顶高度" OrElse Pname = "底高度" Then '判断所改变的属性是否为顶高度或底高度
                    If datalist IsNot Nothing Then
                        For Each stra In datalist
                            If stra = Pvalue Then
                                GoTo here
                            End If
                        Next
                    End If

                    If Pvalue <> "" AndAlso IsNumeric(Pvalue) AndAlso CDbl(Pvalue) > 0 Then
                        GoTo here
                    End If
                    MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                    Return False

                End If
            Case ldmClassid '楼地面
                If Pname = "底高度" Then
                    ' Same bottom-height rule as in PropertyGridValueChange, but nothing is
                    ' written back to the cell on rejection.
                    If Pvalue <> "同板顶" AndAlso Pvalue <> "随板顶" AndAlso Pvalue <> "层底标高" AndAlso Not IsNumeric(Pvalue) Then
                        If Pvalue.Contains("层底标高") AndAlso IsNumeric(Pvalue.Replace("层底标高", "")) Then
                            GoTo here
                        Else
                            MsgBox("请输入具体数值，同板顶，层底标高±数值，比如200，同板顶，层底标高+200，层底标高-200", vbOKOnly, "提示")
                            Return False
                        End If
                    End If
                End If

            Case dtjbClassid, nqmClassid, wqmClassid, dlzmClassid, wqfsClassid, lbwClassid, zbwClassid '电梯井壁 内墙面
                ' 无连接高度 takes a listed value or a number above zero.
                If Pname = "无连接高度" Then
                    If datalist IsNot Nothing Then
                        For Each stra In datalist
                            If stra = Pvalue Then
                                GoTo here
                            End If
                        Next
                    End If

                    If Pvalue <> "" AndAlso IsNumeric(Pvalue) AndAlso CDbl(Pvalue) > 0 Then
                        GoTo here
                    End If
                    MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                    Return False
                End If
                '输入是数字
                If Pname = "顶高度" Then
                    If Pvalue <> "" AndAlso IsNumeric(Pvalue) Then
                        ' The partner height is read with the class prefix here, while
                        ' PropertyGridValueChange reads the name without a prefix.
                        Dim BotHeight As String = RevitDBOClass.GetPropertyValue(curType, m_className & "底高度", m_doc)
                        If IsNumeric(BotHeight) Then
                            If CDbl(Pvalue) <= CDbl(BotHeight) Then
                                MsgBox("顶高度要高于底高度！", vbOKOnly, "提示")
                                Return False
                            End If
                        End If
                    Else
                        If datalist IsNot Nothing Then
                            For Each stra In datalist
                                If stra = Pvalue Then
                                    GoTo here
                                End If
                            Next
                        End If
                        MsgBox("请输入数字！", vbOKOnly, "提示")
                    End If

                ElseIf Pname = "底高度" Then
                    If Pvalue <> "" AndAlso IsNumeric(Pvalue) Then
                        Dim TopHeight As String = RevitDBOClass.GetPropertyValue(curType, m_className & "顶高度", m_doc)
                        If IsNumeric(TopHeight) Then
                            If CDbl(Pvalue) >= CDbl(TopHeight) Then
                                MsgBox("顶高度要高于底高度！", vbOKOnly, "提示")
                                Return False
                            End If
                        End If
                    Else
                        If datalist IsNot Nothing Then
                            For Each stra In datalist
                                If stra = Pvalue Then
                                    GoTo here
                                End If
                            Next
                        End If
                        MsgBox("请输入数字！", vbOKOnly, "提示")

                    End If
                End If
            Case Else
                ' Classes outside the listed groups defer to OtherClass.InspectValue; a failure
                ' returns False and nothing reaches the handler.
                If OtherClass.InspectValue(m_className, Pname, Pvalue) = False Then
                    Return False
                End If
        End Select
here:
        Me.m_Handler.PName = Pname
        Me.m_Handler.Pvalue = Pvalue
        Me.m_Handler.ChangeRow = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass)
        Return True
    End Function

    Public Function TypeGridValueChange2(ByVal e As EventArgs) As Boolean
        ' Runs the same class checks as TypeGridValueChange, but takes the value from the focused
        ' cell of GridView1. Pname stays empty, so the definition key is m_className alone and no
        ' name-specific branch is taken. Only classes under Case Else get a check, and on success
        ' the empty name is stored on the handler.
        Dim curType As Element = m_doc.GetElement(m_SelectTypeId)
        Dim Pname As String = ""
        If Pname = "顶高度" OrElse Pname = "底高度" Then Return False

        Dim Pvalue As String = GridView1.GetFocusedValue()
        Dim con As String = RevitDBOClass.GetProperValue(curType, m_doc, "构件类型")
        Dim proterty As Collection = RevitDBOClass.m_GJPropertyColl.Item(con)
        Dim datalist() As String = (DirectCast(proterty.Item(m_className & Pname), PropertyData)).valueList
        If Pvalue = Me.oldProperty Then
            Return False
        End If

        Select Case m_classId
            Case tpClassid, tjxClassid, qqClassid, lczsClassid '天棚 踢脚线 墙裙 梁侧装饰
                If Pname = "顶高度" OrElse Pname = "底高度" Then
                    If datalist IsNot Nothing Then
                        For Each stra In datalist
                            If stra = Pvalue Then
                                GoTo here
                            End If
                        Next
                    End If

                    If Pvalue <> "" AndAlso IsNumeric(Pvalue) AndAlso CDbl(Pvalue) > 0 Then
                        GoTo here
                    End If
                    MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                    Return False

                End If
            Case ldmClassid '楼地面
                If Pname = "底高度" Then
                    If Pvalue <> "同板顶" AndAlso Pvalue <> "随板顶" AndAlso Pvalue <> "层底标高" AndAlso Not IsNumeric(Pvalue) Then
                        If Pvalue.Contains("层底标高") AndAlso IsNumeric(Pvalue.Replace("层底标高", "")) Then
                            GoTo here
                        Else
                            MsgBox("请输入具体数值，同板顶，层底标高±数值，比如200，同板顶，层底标高+200，层底标高-200", vbOKOnly, "提示")
                            Return False
                        End If
                    End If
                End If

            Case dtjbClassid, nqmClassid, wqmClassid, dlzmClassid, wqfsClassid, lbwClassid, zbwClassid '电梯井壁 内墙面
                '输入是数字
                If Pname = "顶高度" Then
                    If Pvalue <> "" AndAlso IsNumeric(Pvalue) Then
                        Dim BotHeight As String = RevitDBOClass.GetPropertyValue(curType, m_className & "底高度", m_doc)
                        If IsNumeric(BotHeight) Then
                            If CDbl(Pvalue) <= CDbl(BotHeight) Then
                                MsgBox("顶高度要高于底高度！", vbOKOnly, "提示")
                                Return False
                            End If
                        End If
                    Else
                        If datalist IsNot Nothing Then
                            For Each stra In datalist
                                If stra = Pvalue Then
                                    GoTo here
                                End If
                            Next
                        End If
                        MsgBox("请输入数字！", vbOKOnly, "提示")
                    End If

                ElseIf Pname = "底高度" Then
                    If Pvalue <> "" AndAlso IsNumeric(Pvalue) Then
                        Dim TopHeight As String = RevitDBOClass.GetPropertyValue(curType, m_className & "顶高度", m_doc)
                        If IsNumeric(TopHeight) Then
                            If CDbl(Pvalue) >= CDbl(TopHeight) Then
                                MsgBox("顶高度要高于底高度！", vbOKOnly, "提示")
                                Return False
                            End If
                        End If
                    Else
                        If datalist IsNot Nothing Then
                            For Each stra In datalist
                                If stra = Pvalue Then
                                    GoTo here
                                End If
                            Next
                        End If
                        MsgBox("请输入数字！", vbOKOnly, "提示")

                    End If
                End If
            Case Else
                If OtherClass.InspectValue(m_className, Pname, Pvalue) = False Then
                    Return False
                End If
        End Select
here:
        Me.m_Handler.PName = Pname
        Me.m_Handler.Pvalue = Pvalue
        Me.m_Handler.ChangeRow = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass)
        Return True
    End Function
    Private Sub PropertyGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles PropertyGrid.CellClick
        ' Only clicks on a value cell (column 1) of a data row prepare an edit. It records
        ' oldProperty for the validators, remembers the cell, and rebuilds ComboBoxCol's items
        ' from the property's value list without repeats. Collection.Item throws if the name has
        ' no definition.
        If e.RowIndex <> -1 AndAlso e.ColumnIndex = 1 Then
            If m_SelectTypeId Is Nothing Then Return '如果没有选择构件类型就结束判断
            Dim curType As Element = m_doc.GetElement(m_SelectTypeId)
            Dim con As String = RevitDBOClass.GetProperValue(curType, m_doc, "构件类型")
            Dim Pname As String = Me.PropertyGrid.Rows(e.RowIndex).Cells(0).Value
            Me.oldProperty = Me.PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            If Pname = "保温厚度mm" Then Pname = "厚度"

            Dim proterty As Collection = RevitDBOClass.m_GJPropertyColl.Item(con)
            Dim pdata As PropertyData = proterty.Item(Pname)
            m_Cell = e
            m_GridIndex = 2
            ComboBoxCol.Items.Clear()

            If pdata.valueList IsNot Nothing AndAlso pdata.valueList.Count <> 0 Then
                For Each stra In pdata.valueList
                    If Not ComboBoxCol.Items.Contains(stra) Then
                        ComboBoxCol.Items.Add(stra)
                    End If
                Next
            End If
            ' The wall-material property lists 所有墙体通用 and then the distinct materials of the 砌体, 砼
            ' and 栏板 type groups fetched below, instead of its value list.
            If Pname = "依附墙体材质" Then
                ComboBoxCol.Items.Clear()
                ComboBoxCol.Items.Add("所有墙体通用")
                Dim ElementsSWQ As List(Of Element) = GetRevitElementClass.GetElementType(m_doc, "砌体外墙")
                ElementsSWQ.AddRange(GetRevitElementClass.GetElementType(m_doc, "砌体内墙"))
                Dim ElemntsSQ As List(Of Element) = GetRevitElementClass.GetElementType(m_doc, "砼外墙")
                ElemntsSQ.AddRange(GetRevitElementClass.GetElementType(m_doc, "砼内墙"))
                Dim Elemntslb As List(Of Element) = GetRevitElementClass.GetElementType(m_doc, "栏板")
                CBBItems(ElementsSWQ, ("砌体墙"))
                CBBItems(ElemntsSQ, ("砼墙"))
                CBBItems(Elemntslb, ("栏板"))
            End If
            ' These two yes/no properties get a fixed drop-down list, with 是 and 否 added if the
            ' value list lacked them.
            If Pname = "是否为轮廓编辑" OrElse Pname = "是否为拆分装饰" Then
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDownList
                If Not ComboBoxCol.Items.Contains("是") Then ComboBoxCol.Items.Add("是")
                If Not ComboBoxCol.Items.Contains("否") Then ComboBoxCol.Items.Add("否")
            End If
            ShowComboBox(e.RowIndex, e.ColumnIndex, 2)
        End If
    End Sub

    Private Sub ComboBoxCol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCol.SelectedIndexChanged
        ' Hides the combo box once a choice is made, but only after a property cell has been
        ' clicked.
        If Not m_Cell Is Nothing Then
            ComboBoxCol.Visible = False
        End If
    End Sub

    Private Sub ComboBoxCol_Leave(sender As Object, e As EventArgs) Handles ComboBoxCol.Leave
    End Sub

    Private Sub ComboBoxCol_MouseLeave(sender As Object, e As EventArgs) Handles ComboBoxCol.MouseLeave
    End Sub

    Private Sub SplitProperty_VisibleChanged(sender As Object, e As EventArgs) Handles SplitProperty.VisibleChanged
        ' Refreshes the properties whenever the split container's visibility changes, and fills
        ' the grid only while the panel is expanded.
        ReadSomeProperty()
        If m_bShowProperty Then
            ReadOtherProperty()
        End If
    End Sub

    Private Sub TypeGrid_SelectionChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' Face-pick placement with the same checks as Button1. Init makes Button9 visible for
        ' tpClassid and ldmClassid.
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Dim rowStr As String = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        If Not m_TypeIdColl.Contains(rowStr) Then Return
        m_TypeId = CType(m_TypeIdColl.Item(rowStr), ElementId)
        Decorate.m_drawType = DrawType.PickFace       '选择墙面
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return
    End Sub

    Private Sub TypeGrid_Paint(sender As Object, e As PaintEventArgs)

    End Sub

    Private Sub PropertyGrid_Paint(sender As Object, e As PaintEventArgs) Handles PropertyGrid.Paint
        ' Draws a grey one-pixel border. Width and height are reduced by 1 so the right and bottom
        ' edges fall inside the control.
        Dim myPen As New Pen(System.Drawing.Color.FromArgb(206, 206, 206))
        e.Graphics.DrawRectangle(myPen, New System.Drawing.Rectangle(0, 0, PropertyGrid.Width - 1, PropertyGrid.Height - 1))
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' Batch placement by level and type. Unlike the other placement buttons it sets no
        ' m_TypeId and only needs a focused row.
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("未获取到相关装饰类型！", vbOKOnly, "提示")
            Return
        End If
        Decorate.m_drawType = DrawType.ForLevelAndType       '选择楼层绘制
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return
    End Sub

    Private Sub DecorateForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Drops the form reference held on the module-level handler, so it no longer points at
        ' this closed form.
        FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        ' Same as Button10. Init makes Button11 visible for tpClassid, ldmClassid, tjxClassid,
        ' nqmClassid and qqClassid.
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("未获取到相关装饰类型！", vbOKOnly, "提示")
            Return
        End If
        Decorate.m_drawType = DrawType.ForLevelAndType       '选择楼层绘制
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return
    End Sub

    Private Sub ComboBox1_Leave(sender As Object, e As EventArgs)

    End Sub

    Private Sub ComboBox5_Leave(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' Point-pick placement with the PickPoint_AutoFloor mode. Init makes Button12 visible only
        ' for wmClassid.
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Dim rowStr As String = DirectCast(GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        If Not m_TypeIdColl.Contains(rowStr) Then
            Return
        End If

        m_TypeId = CType(m_TypeIdColl.Item(rowStr), ElementId)
        Decorate.m_drawType = DrawType.PickPoint_AutoFloor       '点选屋面绘制
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Edits the rule settings in a modal dialog prefilled with the current values; nothing
        ' changes unless the dialog returns OK.
        Dim form As New RuleSetting
        form.CheckBox1.Checked = m_check1
        form.CheckBox2.Checked = m_check2
        form.TextBox1.Text = m_text1
        form.TextBox2.Text = m_text2
        ' Classes with m_index 1 measure wall width in CheckRule, so the thickness checkbox gets a
        ' wall-thickness label.
        If m_index = 1 Then '踢脚线 内墙面 墙裙
            form.CheckBox1.Text = "墙体厚度（mm）≤"
        End If
        Dim result As DialogResult = form.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK Then
            m_check1 = form.CheckBox1.Checked
            m_check2 = form.CheckBox2.Checked
            m_text1 = form.TextBox1.Text
            m_text2 = form.TextBox2.Text

            ' Keys are the window title plus a suffix, the same ones GetRule reads. With the title
            ' 布置天棚 they are 布置天棚规则 and 布置天棚关键字.
            Dim key As String = Text & "规则"
            Dim key2 As String = Text & "关键字"

            ' Stored as check1,check2,text1. Booleans concatenate as True or False, giving for
            ' example True,False,20, which GetRule splits on commas and reads back with CBool.
            Dim value As String = m_check1 & "," & m_check2 & "," & m_text1

            '将设置存入数据集
            ' The handler writes them in the host's API context, inside a transaction.
            m_Handler.RuleValues = {key, value, key2, m_text2}
            m_Handler.funName = "SetRule"
            m_ExEvent.Raise()

            '更新Grid
            Dim newlist As New List(Of String)
            ' The grid is filtered again at once from the in-memory rule fields, without waiting
            ' for the raised SetRule step to store them.
            UpdateTypeGrid(m_classId, newlist)
            m_newlist.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Reads the rule and keyword strings for one window title from the data storage. If either is
    ''' empty it returns defaults: both checks off and a limit of 20. Five known titles also get a
    ''' default keyword list, while any other title leaves text2 as it came in. The default rule
    ''' string is written under the rule key, and the keyword key is written with the value that was
    ''' read. Otherwise the rule string must hold three comma-separated parts, the first two
    ''' readable by CBool. Fewer parts throw, and GetZSRules catches that.
    ''' </summary>
    Public Shared Sub GetRule(FormName As String, data As DataSaveInDataStorage, ByRef check1 As Boolean, ByRef check2 As Boolean, ByRef text1 As String, ByRef text2 As String)
        Dim key As String = FormName & "规则"
        Dim key2 As String = FormName & "关键字"


        Dim value As String = data.GetProperValue(key)
        Dim value2 As String = data.GetProperValue(key2)

        If value = "" OrElse value2 = "" Then
            check1 = False
            check2 = False
            text1 = "20"
            Select Case FormName
                Case "布置天棚"
                    text2 = "吊顶,天棚,顶棚,顶,棚,DD,TP,DP"
                Case "布置楼地面"
                    text2 = "楼地面,楼面,地面,楼,地,LDM,LM,DM"
                Case "布置踢脚线"
                    text2 = "踢脚,踢,TJ,T"
                Case "布置内墙面"
                    text2 = "内墙面,内墙,内,NQM,NQ"
                Case "布置墙裙"
                    text2 = "墙裙,QQ"
            End Select
            Dim newvalue As String = check1 & "," & check2 & "," & text1
            data.SetPropertyValue(key, newvalue)
            data.SetPropertyValue(key2, value2)
        Else
            Dim arr() As String = value.Split(","c)
            check1 = CBool(arr(0).Trim())
            check2 = CBool(arr(1).Trim())
            text1 = arr(2).Trim()
            text2 = value2
        End If
    End Sub

    '检查规则
    Public Function CheckRule(ele As Element) As Boolean
        ' Decides whether a type appears in the grid. With the thickness check on, a type thicker
        ' than m_text1 mm is rejected. With the keyword check on, the type name must contain one
        ' of the keywords. When both checks are on, a type must pass both.
        If m_check1 Then
            Dim thick As Integer = 0
            If m_index = 0 Then
                thick = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, ele)   '获取楼板厚度
            ElseIf m_index = 1 Then
                Dim tep As Double = 0.0
                If TypeOf ele Is WallType Then
                    tep = DirectCast(ele, WallType).Width
                End If
                ' Revit stores lengths internally in feet, so width times 304.8 gives millimetres,
                ' rounded to Integer on assignment. A 0.6562 ft wall gives 200, which passes a
                ' limit of 250 but fails the default limit of 20. Non-wall types, and m_index
                ' values other than 0 or 1, measure 0.
                thick = tep * 304.8 '软件中使用mm单位，revit中单位自动转换成英尺
            End If
            ' CInt throws if the limit text is not numeric, and the exception reaches
            ' UpdateTypeGrid's Catch.
            If thick > CInt(m_text1) Then Return False

        End If
        If m_check2 Then
            Dim spliter() As Char = {","c, "，"c}
            ' Keywords are split on both the ASCII and the full-width comma. An empty keyword, as
            ' from a trailing comma, is contained in every name, so it lets every type through.
            Dim arr As String() = m_text2.Split(spliter)
            For Each tep As String In arr
                If ele.Name.Contains(tep) Then
                    Return True
                End If
            Next
            Return False
        End If
        Return True
    End Function

    Public Sub AddItems()
        ' Fills the DevExpress combo editors of the top and bottom height columns with the value
        ' lists of the 装饰构件 definitions, named by class prefix. The top name follows the same rule
        ' for the 踢脚线 and 墙裙 classes as UpdateTypeGrid. Items are appended, never cleared.
        Dim proterty As Collection = RevitDBOClass.m_GJPropertyColl.Item("装饰构件")
        Dim topName As String = ""
        If m_className = "踢脚线" OrElse m_className = "墙裙" Then
            topName = m_className & "无连接高度"
        Else
            topName = m_className & "顶高度"
        End If

        Dim botName As String = m_className & "底高度"

        For Each pData As PropertyData In proterty
            If pData.propertyName = topName Then
                For Each v As String In pData.valueList
                    RepositoryItemComboBox1.Items.Add(v)
                Next

            End If
            If pData.propertyName = botName Then
                For Each v As String In pData.valueList
                    RepositoryItemComboBox2.Items.Add(v)
                Next
            End If
        Next

    End Sub

    Private Sub Button5_Click_1(sender As Object, e As EventArgs) Handles Button5.Click
        ' Same panel toggle as Button5_Click; this is the handler wired to Button5.Click.
        If m_bShowProperty Then
            If Me.Text = "布置内墙面" OrElse Me.Text = "布置墙裙" Then
                Me.Size = New Size(SplitProperty.Panel1.ClientSize.Width + 20, 350)
            Else
                Me.Size = New Size(SplitProperty.Panel1.ClientSize.Width + 20, 300)
            End If
            SplitProperty.Panel2Collapsed = True

        Else
            Me.Size = New Size(SplitProperty.Panel1.ClientSize.Width + 20, 520)
            SplitProperty.Panel2Collapsed = False
        End If

        m_bShowProperty = Not m_bShowProperty
        ReadSomeProperty()
        If m_bShowProperty Then
            ReadOtherProperty()
        End If
    End Sub

    '更新grid信息
    Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        ' Ignored while UpdateTypeGrid rebinds. An edit that passes TypeGridValueChange is applied
        ' by the handler step of the same name.
        If Not m_bCellValueChangedMsg Then Return
        If TypeGridValueChange(e) Then
            Me.m_Handler.funName = "TypeGridValueChange"
            Me.m_ExEvent.Raise()
        End If
    End Sub

    Private Sub DecorateForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GridView1.SetGridViewAppearance()
    End Sub

    Private Sub GridView1_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanging
        ' Runs before the value is committed. It keeps the old display text and the typed value,
        ' which TypeGridValueChange then validates.
        m_oldValue = Me.GridView1.GetFocusedDisplayText.ToString '再点开的时候赋值
        changevalue = e.Value.ToString()  '改变后的值  这个属性值是用户输入的
    End Sub

    Private Sub GridView1_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles GridView1.RowCellClick

    End Sub

    Private Sub GroupBox2_Enter(sender As Object, e As EventArgs) Handles GroupBox2.Enter

    End Sub
End Class
