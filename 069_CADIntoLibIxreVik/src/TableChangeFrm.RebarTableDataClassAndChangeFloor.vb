' Loads column rebar rows into an editable grid model and lets the user reassign the floors each
' row applies to. RebarTableDataClass carries raw strings from a table. PoleRebarTableDataClass
' turns them into a row whose Floor and Kind setters look up the matching family type in
' CPTProTypeCol, collect one instance id and property collection per listed floor, and push the
' values through InsChange and Save. The floor buttons open FloorForm with the row's floors
' pre-checked. Its mainHintEvent handler writes the checked floor numbers back into the focused or
' selected rows and then recomputes every row's IsCF flag.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Data.SqlClient
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik
Imports FuncIxreVik.PublicClass
Imports CADIntoLibIxreVik.JsonToCADDetailBLL
Imports RevitLibIxreVik
Imports RevitLibIxreVik.JsonModelBLL
Imports Newtonsoft.Json
Imports DevExpress.XtraTreeList.Nodes
Imports CadLib
Imports System.Text.RegularExpressions
Imports Graphics2DLib.Graphics2D
Imports GraphicsMathLib
Imports ComponentFunctionLib
Imports RevitLib
Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form

#Region "成员 "
    ''' <summary>
    ''' The FloorForm opened by the two floor buttons. The mainHintEvent handlers read its tree
    ''' nodes, so it must still refer to the form that raised the event when they run.
    ''' </summary>
    Private FloorSelectFrm As FloorForm
#End Region

#Region "窗体设置"
    ''' <summary>
    ''' Plain string record for one row of an imported rebar table. Every field defaults to an empty
    ''' string, and PoleRebarTableDataClass's constructor reads it once, verifying the steel entries
    ''' before they are stored.
    ''' </summary>
    Public Class RebarTableDataClass
        Public Name As String = "" '构件名称

        Public Size As String = "" '构件尺寸

        Public Level As String = "" '构件标高名称

        Public Floors As String = "" '所属楼层

        Public ZXSteel As String = "" '纵向钢筋

        Public BCentralTendon As String = "" 'B边一侧中部筋

        Public HCentralTendon As String = "" 'H边一侧中部筋

        Public TypeSteel As String = "" '类型钢筋

        Public AngleSteel As String = "" '角筋

        Public Hooping As String = "" '箍筋配筋

        Public kernelStrrl As String = "" '核心区配筋

        Public UpperSteel As String = "" '上部纵筋

        Public LowerSteel As String = "" '下部纵筋

        Public LateralSteel As String = "" '侧面纵筋

        Public StretchingSteel As String = "" '拉筋
    End Class

    Partial Public Class PoleRebarTableDataClass
        ''' <summary>
        ''' Document used to resolve element ids, to read the family's bottom outline and for the
        ''' database lookups in GetElem.
        ''' </summary>
        Private m_doc As Document
        Public RebarCorrectList As New List(Of String)
        ''' <summary>
        ''' Set by the floor-selection handlers to True only when the row has both Floor and Kind
        ''' and FloorRepetition returns True for it.
        ''' </summary>
        Public IsCF As Boolean = False
        Public Property TagId As String
            Get
                Return _tagId
            End Get

            Set(value As String)
                _tagId = value
            End Set
        End Property

        ''' <summary>
        ''' Family type the row resolves to. The Kind setter sets it to the FamilySymbol in
        ''' CPTProTypeCol whose Name equals Kind, or to Nothing when no type matches.
        ''' </summary>
        Public Elem As Element
        Private _tagId As String
        ''' <summary>
        ''' Instance ids collected by GetElem, one per listed floor that exists in floorlist. This
        ''' list stays index-aligned with ProperInfoList, which is why both are always cleared
        ''' together.
        ''' </summary>
        Public Puids As New List(Of Integer)
        Public ProperInfoList As New List(Of Microsoft.VisualBasic.Collection)
        ''' <summary>
        ''' Section shape of the column. It starts as 矩形 (rectangle) and is overwritten by the Kind
        ''' setter from the family's bottom area; 圆形 (circle) makes the row drop its angle and
        ''' per-side middle bars.
        ''' </summary>
        Public JM As String = "矩形"
        ''' <summary>
        ''' With no source record, only the group caption is built. Otherwise order matters: Floor
        ''' is assigned before the steel fields, so its setter can already resolve Kind and change
        ''' JM, and JM decides whether the B, H and angle bars are verified at all.
        ''' </summary>
        Public Sub New(ByVal m_doc As Document, ByVal RebarTableData As RebarTableDataClass)
            Me.m_doc = m_doc
            '绑定默认属性
            If RebarTableData Is Nothing Then
                SetGroupCaption()
            Else
                '设置平法类型，从标高中提取
                LevelStr = RebarTableData.Level
                _rSize = RebarTableData.Size
                If Not String.IsNullOrEmpty(_rSize) Then
                    ' Normalizes the size separator, so 400X500, 400×500 and 400*500 all become
                    ' 400x500.
                    _rSize = _rSize.Replace("X", "x").Replace("×", "x").Replace("*", "x")
                End If
                ' Written to the backing field, so the Number setter's forbidden-character check
                ' and Kind lookup do not run here. Kind is reached through the Floor setter
                ' instead.
                _number = RebarTableData.Name
                '设置所属楼层，需要验证数据
                Floor = RebarTableData.Floors
                '设置纵筋,需要验证数据
                _zXSteel = Verify(RebarTableData.ZXSteel, "角筋1", "全部纵向钢筋", "")
                '设置B边一侧中部筋，需要验证数据
                If JM <> "圆形" Then
                    _bCentralTendon = Verify(RebarTableData.BCentralTendon, "角筋1", "B边一侧中部筋", "")
                    '设置H边一侧中部筋，需要验证数据
                    _hCentralTendon = Verify(RebarTableData.HCentralTendon, "角筋1", "H边一侧中部筋", "")
                    _angleSteel = Verify(RebarTableData.AngleSteel, "角筋1", "角筋", "")
                End If
                '设置箍筋配筋
                _hooping = Verify(RebarTableData.Hooping, "箍筋", "箍筋配筋", "")
                _kernelStrrl = Verify(RebarTableData.kernelStrrl, "核心区箍筋", "核心区配筋", "")
                ' _kernelStrrl keeps the verified value, while Hxqzs receives the source text as
                ' given.
                Hxqzs = RebarTableData.kernelStrrl
                ' A non-empty verified longitudinal-bar entry overrides the per-side entries. In
                ' that case the B-side, H-side and angle bars are cleared even if the source
                ' supplied them.
                If Not String.IsNullOrEmpty(_zXSteel) Then
                    _bCentralTendon = ""
                    _hCentralTendon = ""
                    _angleSteel = ""
                End If
                TypeSteel = RebarTableData.TypeSteel
                '生成组名
                SetGroupCaption()
                SaveData()
            End If
        End Sub
#Region "性质"
        ''' <summary>
        ''' 平法标高
        ''' </summary>
        Public Property LevelStr As String
            Get
                Return _levelStr
            End Get
            Set(value As String)
                _levelStr = value
            End Set
        End Property
        Public _levelStr As String = ""
        ''' <summary>
        ''' 构件名称
        ''' </summary>
        Public Property Number As String
            Get
                Return _number
            End Get
            Set(value As String)
                ' A name containing any of \ : { } [ ] | ; < > ? ` ~ is rejected and the old name
                ' is kept. The message appears only when isMesg is set.
                If regexChar.IsMatch(value) Then
                    If isMesg Then
                        MsgBox("名称不能包含下列任一字符：" + vbCrLf + " \ : { } [ ] | ; < > ? ` ~" + vbCrLf + "也不能包含任何不可打印的字符。", , "提示")
                    End If
                    Return
                End If
                '赋值
                _number = value
                '依据构件名称获取所属楼层
                Dim kindName = GetKind()
                ' A name that matches no type leaves Kind unchanged rather than clearing it.
                If Not String.IsNullOrEmpty(kindName) Then
                    Me.Kind = kindName
                End If

            End Set
        End Property
        Public _number As String = ""
        ''' <summary>
        ''' Returns the Name of the element whose id GetContainsTypeIds finds for the current name
        ''' in CPTProTypeCol. It returns an empty string when there are no floors or the lookup
        ''' gives -1. The lookup depends only on the name and CPTProTypeCol, so the first listed
        ''' floor present in floorlist decides the result; for floors "9,2" with only 2 in
        ''' floorlist, the pass for 2 decides.
        ''' </summary>
        Private Function GetKind() As String
            '依据构件名称获取所属楼层
            If String.IsNullOrEmpty(_floors) Then
                Return ""
            End If
            Dim kindName As String = ""
            ' The floor text is cleaned with newRegx and split on commas. Each entry is then
            ' compared with FloorDefinition.Number as a string.
            Dim fls As String = newRegx.Replace(_floors, "")
            Dim flsArray = fls.Split(",")
            For Each fl In flsArray
                ' Entries that are not numbers are skipped here, as in GetElem. GetRevitIdsByName
                ' converts every entry to Integer instead.
                If Not IsNumeric(fl) Then Continue For
                Dim flMod As FloorDefinition = Nothing
                For Each _fl In floorlist
                    If _fl.Number <> fl.ToString Then Continue For
                    flMod = _fl
                    Exit For
                Next
                If flMod Is Nothing Then Continue For
                Dim level = flMod.mElementId.IntegerValue.ToString
                Dim index = GetContainsTypeIds(CPTProTypeCol, _number)
                If index <> -1 Then
                    '构件类型处于选中状态的标高第一个在子类型集合中的位置
                    kindName = m_doc.GetElement(New ElementId(index)).Name
                    Exit For
                End If
            Next
            Return kindName
        End Function
        ''' <summary>
        ''' Setting floors rebuilds the instance lists. GetKind may assign Kind, whose setter
        ''' collects Puids and ProperInfoList through GetElem; each collected instance is then
        ''' updated and saved unless the row's caption marks a repeated floor selection.
        ''' </summary>
        Public Property Floor As String
            Get
                Return _floors
            End Get
            Set(value As String)
                _floors = value
                ' Cleared first so that instances from the previous floor list never receive the
                ' new values.
                Me.Puids.Clear()
                Me.ProperInfoList.Clear()
                '依据构件名称获取所属楼层
                Dim kindName = GetKind()
                If Not String.IsNullOrEmpty(kindName) Then
                    Me.Kind = kindName
                End If
                ' Rows whose GroupCaption is 所属楼层重复选择 (floor selected repeatedly) are not written
                ' back to their instances.
                If GroupCaption <> "所属楼层重复选择" Then
                    For i As Integer = 0 To Me.Puids.Count - 1
                        Dim Puid As Integer = Me.Puids(i) '获取实例Revit id
                        Dim ProperInfo As Microsoft.VisualBasic.Collection = Me.ProperInfoList(i)
                        InsChange(Puid, ProperInfo)
                        Save(Puid)
                    Next
                End If

            End Set
        End Property
        Private _floors As String
        ''' <summary>
        ''' Setting Kind resolves Elem, recollects instances for every listed floor and updates
        ''' them. If floors are empty, the kind is empty or the type name is unknown, the lists stay
        ''' empty and nothing is saved.
        ''' </summary>
        Public Property Kind As String
            Get
                Return _kind
            End Get
            Set(value As String)
                _kind = value
                Me.Puids.Clear()
                Me.ProperInfoList.Clear()
                Dim had As Boolean = False
                If Not String.IsNullOrEmpty(_floors) AndAlso Not String.IsNullOrEmpty(_kind) Then
                    For Each tp As FamilySymbol In CPTProTypeCol
                        If tp.Name = Me.Kind Then
                            had = True
                            Me.Elem = tp
                            Exit For
                        End If
                    Next
                    ' An unknown name is not kept, so Kind reads back as empty afterwards.
                    If had = False Then
                        _kind = ""
                        Me.Elem = Nothing
                    End If
                    If Not Me.Elem Is Nothing Then

                        ' Spaces are removed before splitting, so "1, 2" gives the entries "1" and
                        ' "2".
                        Dim lc_str = newRegx.Replace(_floors.Trim, "")
                        lc_str = lc_str.Replace(" ", "")
                        Dim endstr As List(Of String) = (lc_str.Split(",")).ToList()
                        GetElem(endstr)
                        ' The family's bottom outline decides JM. For a round section, the angle
                        ' and B/H middle-bar fields are emptied.
                        Dim Gb = GetPoleBottomAreaGraphy(Me.m_doc, Me.m_doc.Application, Me.Elem)
                        JM = SameGraphyClass.GetJMType(Gb)
                        If JM = "圆形" Then
                            _angleSteel = ""
                            _bCentralTendon = ""
                            _hCentralTendon = ""
                        End If
                    End If
                End If
                If GroupCaption <> "所属楼层重复选择" Then
                    For i As Integer = 0 To Me.Puids.Count - 1
                        Dim Puid As Integer = Me.Puids(i) '获取实例Revit id
                        Dim ProperInfo As Microsoft.VisualBasic.Collection = Me.ProperInfoList(i)
                        InsChange(Puid, ProperInfo)
                        Save(Puid)
                    Next
                End If

            End Set
        End Property
        Public _kind As String
        ''' <summary>
        ''' Resolves Elem from Kind through GetContainsTypeIds once a listed floor exists in
        ''' floorlist, then collects instances with GetElem. It returns False when floors or kind
        ''' are empty or no element is found.
        ''' </summary>
        Private Function GetRevitIdsByName() As Boolean
            '获取revit构件类型
            '判断对象信息是否完整，只完整的情况下才获取对应的revit id
            If String.IsNullOrEmpty(_floors) OrElse String.IsNullOrEmpty(_kind) Then
                Return False
            End If
            Dim lc_str = newRegx.Replace(_floors.Trim, "")
            lc_str = lc_str.Replace(" ", "")
            Dim endstr As List(Of String) = (lc_str.Split(",")).ToList()

            For Each str As Integer In endstr
                Dim flMod As FloorDefinition = Nothing
                For Each _fl In floorlist
                    If _fl.Number <> str.ToString Then Continue For
                    flMod = _fl
                    Exit For
                Next
                If flMod Is Nothing Then Continue For
                Dim level = flMod.mElementId.IntegerValue.ToString
                Dim index = GetContainsTypeIds(CPTProTypeCol, _kind)
                If index <> -1 Then
                    '构件类型处于选中状态的标高第一个在子类型集合中的位置
                    Elem = m_doc.GetElement(New ElementId(index))
                    Exit For
                End If
            Next
            If Elem Is Nothing Then Return False
            GetElem(endstr)
        End Function
        Public zzNumberList As New List(Of Integer)
        ''' <summary>
        ''' Adds one instance id and one property collection for each numeric floor entry that
        ''' matches a FloorDefinition, in the order the floors are listed. Entries that are not
        ''' numbers or not in floorlist add nothing, and nothing happens without Elem. Both lists
        ''' are only appended to, so callers clear them first.
        ''' </summary>
        Public Sub GetElem(floors As List(Of String))
            If Elem Is Nothing Then Return
            Dim flMod As FloorDefinition = Nothing
            For Each fl As String In floors
                If Not IsNumeric(fl) Then Continue For
                Dim str As Integer = CInt(fl)
                flMod = Nothing
                For Each _fl In floorlist
                    If _fl.Number <> str.ToString Then Continue For
                    flMod = _fl
                    Exit For
                Next
                If flMod Is Nothing Then Continue For
                ' The type's Revit id is mapped to its pub id, and that is mapped to the instance
                ' id stored for this floor's level element.
                Dim ins_Id = SqlDbOperating.DBOperationClass.GetInsIdByRevitId(SqlDbOperating.DBOperationClass.GetpubIdByRevitId(m_doc, Elem.Id.IntegerValue), flMod.mElementId.IntegerValue)
                Puids.Add(ins_Id)
                ' The property collection is built for the same instance and level, so
                ' ProperInfoList(i) always describes Puids(i).
                ProperInfoList.Add(RebarFunc.RebarDbClass.GetNewProperCol(m_doc, Nothing, ins_Id, 0, flMod.mElementId.IntegerValue))

            Next
        End Sub
        ''' <summary>
        ''' Characters rejected in a component name. The | separators inside the character class
        ''' also make | itself a match.
        ''' </summary>
        Private regexChar As New Regex("[\\|\:|\{|\}|\[|\]|\||\;|\<|\>|\?|\`|\~]")
        ''' <summary>
        ''' Finds a size such as 400x500, (400×500) or （400*500） anywhere in a text. regexSize_
        ''' below accepts only a string that is entirely such a size.
        ''' </summary>
        Private regexSize As New Regex("[\(|\（]?\d+(x|X|×|\*)\d+[\)|\）]?")
        Public _rSize As String = ""
        Private regexSize_ As New Regex("^([\(|\（]?\d+(x|X|×|\*)\d+[\)|\）]?)$")
        Public _zXSteel As String = ""
        Public _angleSteel As String = ""
        Public _bCentralTendon As String = ""
        Public _hCentralTendon As String = ""
        Public _hooping As String = ""
        Public _typeSteel As String = ""
        Public _kernelStrrl As String = ""
        Private _hxqzs As String = ""
        Private _groupCaption As String
        Private _gjzsId As Integer = 0
#End Region

        ''' <summary>
        ''' Matches two digit runs joined by *, such as 4*25, anywhere in a text.
        ''' </summary>
        Private regexZS As New Regex("\d+(\*)\d+")
    End Class
#End Region
    ''' <summary>
    ''' Cell button of the floor column, which opens FloorForm for the focused row. If one is
    ''' already open, that window is brought forward and restored instead.
    ''' </summary>
    Private Sub RepositoryItemButtonEdit2_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit2.ButtonClick
        Dim cstmFrm = Application.OpenForms("FloorForm")
        If cstmFrm Is Nothing OrElse cstmFrm.IsDisposed Then
            FloorSelectFrm = New FloorForm
            FloorSelectFrm.StartPosition = FormStartPosition.CenterScreen
            FloorSelectFrm.trvFloor.Nodes.Clear()
            ' One node is built per floor except the last, because each node shows the elevation
            ' range up to the next floor; a floorlist with fewer than two floors gives an empty
            ' tree. For example, floor 3 with elevations 6000 and 9000 is shown as 3(6000~9000)
            ' with tag 3.
            For i As Integer = 0 To floorlist.Count - 2 Step 1
                Dim floor As FloorDefinition = floorlist(i)
                Dim floorNext As FloorDefinition = floorlist(i + 1)
                Dim tvn As New TreeNode
                tvn.Text = floor.Number.ToString() & "(" & floor.mElevation.ToString & "~" & floorNext.mElevation.ToString & ")"
                tvn.Tag = floor.Number
                FloorSelectFrm.trvFloor.Nodes.Add(tvn)
            Next
            '全部展开
            FloorSelectFrm.trvFloor.ExpandAll()
            Select Case ComboBoxLX.Text
                Case "柱钢筋表"
                    ' Nodes whose tag appears in the row's comma-separated Floor are pre-checked.
                    ' A row with no floors starts with nothing checked.
                    Dim model As PoleRebarTableDataClass = GridView1.GetFocusedRow()
                    Dim fs() As String = If(model.Floor Is Nothing, Nothing, model.Floor.Split(","))
                    If Not fs Is Nothing Then
                        For Each node As TreeNode In FloorSelectFrm.trvFloor.Nodes
                            If fs.Contains(node.Tag.ToString) Then
                                node.Checked = True
                            End If
                        Next
                    End If
                Case "梁钢筋表"
                    Dim model As BeamRebarTableDataClass = GridView1.GetFocusedRow()
                    Dim fs() As String = If(model.Floor Is Nothing, Nothing, model.Floor.Split(","))
                    If Not fs Is Nothing Then
                        For Each node As TreeNode In FloorSelectFrm.trvFloor.Nodes
                            If fs.Contains(node.Tag.ToString) Then
                                node.Checked = True
                            End If
                        Next
                    End If
            End Select
            ' The form raises mainHintEvent to hand back its selection, and this handler applies
            ' it to the focused row only.
            AddHandler FloorSelectFrm.mainHintEvent, AddressOf floor_mainHintEvent
            ' The dialog is owned by the process main window. ShowDialog blocks until the dialog
            ' closes, after which it is disposed.
            Dim hwnd As IntPtr = Process.GetCurrentProcess.MainWindowHandle
            FloorSelectFrm.ShowDialog(System.Windows.Forms.Control.FromHandle(hwnd))
            FloorSelectFrm.Dispose()
        Else
            cstmFrm.Activate()
            cstmFrm.WindowState = FormWindowState.Normal
        End If
    End Sub
    ''' <summary>
    ''' Joins the checked node tags into the focused row's Floor, which runs the Floor setter and
    ''' its instance updates. It then recomputes IsCF on every row of the grid.
    ''' </summary>
    Public Sub floor_mainHintEvent()
        ' Starts as Nothing so that an empty selection can be detected. VB concatenation treats
        ' Nothing as an empty string, so checked tags 1, 2 and 5 give "1,2,5,", and the trailing
        ' comma is removed below to leave "1,2,5".
        Dim str As String = Nothing
        For Each node As TreeNode In FloorSelectFrm.trvFloor.Nodes
            If node.Checked = True Then
                str = str + node.Tag.ToString + ","
            End If
        Next
        Select Case ComboBoxLX.Text
            Case "柱钢筋表"
                Dim model As PoleRebarTableDataClass = GridView1.GetFocusedRow()
                If Not str Is Nothing Then
                    Dim lastfs = str.LastIndexOf(",")
                    model.Floor = str.Remove(lastfs, 1)
                Else
                    model.Floor = ""
                End If

                FloorSelectFrm.Close()

                For i As Integer = 0 To GridView1.RowCount - 1

                    Dim pmodel As PoleRebarTableDataClass = GridView1.GetRow(i)
                    If pmodel Is Nothing Then
                        Continue For
                    End If
                    ' A row is flagged only when Floor and Kind are both set and FloorRepetition
                    ' returns True for it. Every other row is reset to False.
                    If Not String.IsNullOrEmpty(pmodel.Floor) AndAlso Not String.IsNullOrEmpty(pmodel.Kind) AndAlso FloorRepetition(pmodel, ComboBoxLX.Text) Then

                        pmodel.IsCF = True

                    Else
                        pmodel.IsCF = False
                    End If
                Next

            Case "梁钢筋表"
                Dim model As BeamRebarTableDataClass = GridView1.GetFocusedRow()
                If Not str Is Nothing Then
                    Dim lastfs = str.LastIndexOf(",")
                    model.Floor = str.Remove(lastfs, 1)
                Else
                    model.Floor = ""
                End If

                FloorSelectFrm.Close()

                For i As Integer = 0 To GridView1.RowCount - 1

                    Dim pmodel As BeamRebarTableDataClass = GridView1.GetRow(i)
                    If pmodel Is Nothing Then
                        Continue For
                    End If
                    If Not String.IsNullOrEmpty(pmodel.Floor) AndAlso Not String.IsNullOrEmpty(pmodel.Kind) AndAlso FloorRepetition(pmodel, ComboBoxLX.Text) Then

                        pmodel.IsCF = True

                    Else
                        pmodel.IsCF = False
                    End If
                Next

        End Select


        ' The data source is reassigned and the grid refreshed so that it shows the new floors and
        ' flags.
        grddestData.DataSource = TableRebarDataList

        GridView1.RefreshData()
        ' Sends an Enter key press followed by its release to whichever control has focus; flag 2
        ' is the key-up flag of keybd_event.
        keybd_event(Keys.Enter, 0, 0, 0)
        keybd_event(Keys.Enter, 0, 2, 0)
    End Sub
    ''' <summary>
    ''' Toolbar version of the floor picker. It needs a focused visible cell, pre-checks from the
    ''' focused row, and its handler applies the selection to every selected row.
    ''' </summary>
    Private Sub ChangeFloor_Click(sender As Object, e As EventArgs) Handles ChangeFloor.Click
        ' Without a focused visible column and a valid row handle, there is no row to read the
        ' current floors from, so nothing opens.
        If GridView1.FocusedColumn Is Nothing OrElse GridView1.FocusedColumn.VisibleIndex < 0 OrElse GridView1.FocusedRowHandle < 0 Then
            Return
        End If
        Dim cstmFrm = Application.OpenForms("FloorForm")
        If cstmFrm Is Nothing OrElse cstmFrm.IsDisposed Then
            FloorSelectFrm = New FloorForm
            FloorSelectFrm.StartPosition = FormStartPosition.CenterScreen
            FloorSelectFrm.trvFloor.Nodes.Clear()
            For i As Integer = 0 To floorlist.Count - 2
                Dim floor As FloorDefinition = floorlist(i)
                Dim floorNext As FloorDefinition = floorlist(i + 1)
                Dim tvn As New TreeNode
                tvn.Text = floor.Number.ToString() & "(" & floor.mElevation.ToString & "~" & floorNext.mElevation.ToString & ")"
                tvn.Tag = floor.Number
                FloorSelectFrm.trvFloor.Nodes.Add(tvn)
            Next
            FloorSelectFrm.trvFloor.ExpandAll()

            Select Case ComboBoxLX.Text
                Case "柱钢筋表"
                    Dim model As PoleRebarTableDataClass = GridView1.GetFocusedRow()
                    Dim fs() As String = If(model.Floor Is Nothing, Nothing, model.Floor.Split(","))
                    If Not fs Is Nothing Then
                        For Each node As TreeNode In FloorSelectFrm.trvFloor.Nodes
                            If fs.Contains(node.Tag.ToString) Then
                                node.Checked = True
                            End If
                        Next
                    End If
                Case "梁钢筋表"
                    Dim model As BeamRebarTableDataClass = GridView1.GetFocusedRow()
                    Dim fs() As String = If(model.Floor Is Nothing, Nothing, model.Floor.Split(","))
                    If Not fs Is Nothing Then
                        For Each node As TreeNode In FloorSelectFrm.trvFloor.Nodes
                            If fs.Contains(node.Tag.ToString) Then
                                node.Checked = True
                            End If
                        Next
                    End If
            End Select
            AddHandler FloorSelectFrm.mainHintEvent, AddressOf floor_mainHintEvent1
            Dim hwnd As IntPtr = Process.GetCurrentProcess.MainWindowHandle
            FloorSelectFrm.ShowDialog(System.Windows.Forms.Control.FromHandle(hwnd))
            FloorSelectFrm.Dispose()
        Else
            cstmFrm.Activate()
            cstmFrm.WindowState = FormWindowState.Normal
        End If
    End Sub
    ''' <summary>
    ''' Same join as floor_mainHintEvent, but the resulting Floor is written to each selected row in
    ''' turn. Each assignment runs the Floor setter separately, and IsCF for all rows is recomputed
    ''' after each one.
    ''' </summary>
    Public Sub floor_mainHintEvent1()
        Dim str As String = Nothing
        For Each node As TreeNode In FloorSelectFrm.trvFloor.Nodes
            If node.Checked = True Then
                str = str + node.Tag.ToString + ","
            End If
        Next
        ' Selected row handles come from the grid's multi-selection, so the rows changed here can
        ' differ from the focused row used to pre-check the tree.
        Dim rows() As Integer = GridView1.GetSelectedRows()
        For Each row As Integer In rows

            Select Case ComboBoxLX.Text
                Case "柱钢筋表"
                    Dim model As PoleRebarTableDataClass = GridView1.GetRow(row)
                    If Not str Is Nothing Then
                        Dim lastfs = str.LastIndexOf(",")
                        model.Floor = str.Remove(lastfs, 1)
                    Else
                        model.Floor = ""
                    End If

                    FloorSelectFrm.Close()

                    For i As Integer = 0 To GridView1.RowCount - 1

                        Dim pmodel As PoleRebarTableDataClass = GridView1.GetRow(i)
                        If pmodel Is Nothing Then
                            Continue For
                        End If
                        If Not String.IsNullOrEmpty(pmodel.Floor) AndAlso Not String.IsNullOrEmpty(pmodel.Kind) AndAlso FloorRepetition(pmodel, ComboBoxLX.Text) Then

                            pmodel.IsCF = True

                        Else
                            pmodel.IsCF = False
                        End If
                    Next

                Case "梁钢筋表"
                    Dim model As BeamRebarTableDataClass = GridView1.GetRow(row)
                    If Not str Is Nothing Then
                        Dim lastfs = str.LastIndexOf(",")
                        model.Floor = str.Remove(lastfs, 1)
                    Else
                        model.Floor = ""
                    End If

                    FloorSelectFrm.Close()

                    For i As Integer = 0 To GridView1.RowCount - 1

                        Dim pmodel As BeamRebarTableDataClass = GridView1.GetRow(i)
                        If pmodel Is Nothing Then
                            Continue For
                        End If
                        If Not String.IsNullOrEmpty(pmodel.Floor) AndAlso Not String.IsNullOrEmpty(pmodel.Kind) AndAlso FloorRepetition(pmodel, ComboBoxLX.Text) Then

                            pmodel.IsCF = True

                        Else
                            pmodel.IsCF = False
                        End If
                    Next

            End Select

        Next

        grddestData.DataSource = TableRebarDataList

        GridView1.RefreshData()
        keybd_event(Keys.Enter, 0, 0, 0)
        keybd_event(Keys.Enter, 0, 2, 0)
    End Sub
    ''' <summary>
    ''' Every key press is marked handled, so characters typed into the table-type box are
    ''' discarded.
    ''' </summary>
    Private Sub ComboBoxLX_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBoxLX.KeyPress
        e.Handled = True
    End Sub
End Class
