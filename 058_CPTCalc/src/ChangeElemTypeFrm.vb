' Lets a user reassign the classification code stored on an element's type, plus a wall material
' for wall and curtain codes, and writes that change to the type and to each element returned for
' it. init fills the category list, creates two Revit external events and loads the material
' source. Choosing a category fills the code list, and choosing a code fills or disables the
' material list. Button1 copies the choices into shared fields and raises the change event.
' RefreshAllData reads those same shared fields with m_activeDoc, and Button3 lets the user pick
' another element and reloads all three lists from its stored code.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.Attributes
Imports ComponentLib
Imports RevitLib
Imports SqlDbOperating
Imports System.Windows.Forms
Imports System.IO
Imports System.Collections.Generic
Imports Autodesk.Revit.UI


Public Class ChangeElemTypeFrm

    ''' <summary>
    ''' Shared, so they keep the last choice after the form closes; Button1 sets them and
    ''' RefreshAllData reads them.
    ''' </summary>
    Public Shared m_ClassName As String
    Public Shared m_TypeName As String
    Public Shared m_WallMaterial As String = Nothing
    ''' <summary>
    ''' Holds the first text-note type found by init; ComboBox2_SelectedIndexChanged reads the
    ''' comma-separated material lists from its parameters.
    ''' </summary>
    Public Shared WallMaterial As TextNoteType = Nothing
    ''' <summary>
    ''' Shared document used by the shared methods here; it is set in init, so RefreshAllData
    ''' depends on init having run first.
    ''' </summary>
    Public Shared m_activeDoc As Document
    ''' <summary>
    ''' Code prefix joined in front of the material in RefreshAllData; it is reassigned only for the
    ''' five wall and curtain codes and otherwise keeps its last value.
    ''' </summary>
    Public Shared WallT As String
    ''' <summary>
    ''' Element being edited, set by init and replaced by a successful pick in Button3.
    ''' </summary>
    Public Shared elem As Element

    Public Shared m_AllElems As New Collection
    Public Shared elemtype As ElementType
    Public Shared obj As Reference

    Private revit As ExternalCommandData
    ''' <summary>
    ''' Category ids Button3 accepts; a picked element whose category id is not listed is refused
    ''' with a message.
    ''' </summary>
    Public Shared ints As Integer()
    ''' <summary>
    ''' Stored codes Button3 refuses outright, telling the user to delete such objects rather than
    ''' retype them.
    ''' </summary>
    Private strs As String() = {"CPT-004-001-012", "CPT-004-002-012", "CPT-005-001-003",
        "CPT-004-001-011", "CPT-004-002-011", "OST_CLine", "CPT-011", "OST_RoomSeparationLines", "OST_RoomBoundingLines", "CPT-012"}
    ''' <summary>
    ''' Change handler and its event, raised by Button1; Raise only queues the request, and Revit
    ''' runs the handler later in a valid API context.
    ''' </summary>
    Private m_Handler As ChangeHandler
    Private m_ExEvent As ExternalEvent

    ''' <summary>
    ''' Selection handler and its event, raised by init when no text-note type exists and by Button3
    ''' after a pick, which passes the picked ids through seleID.
    ''' </summary>
    Private m_select As SelectHandler
    Private m_Ex1Event As ExternalEvent

    Public uiapp As UIApplication
    Public ID As ElementId = Nothing
    Public ID2 As ElementId = Nothing
''' <summary>
''' Call before the form is used: it fills the category list for the active tab, stores the element
''' and type, creates both external events and loads the material source. The label shows the type
''' name, or the element name when no type is passed.
''' </summary>
Public Sub init(m_doc As Document, elemValue As Element, typevalue As ElementType)
        Me.ComboBox1.Items.Clear()
        Dim strz = New String() {""}
        ' The architecture tab gets its own category set; any other tab gets the list whose first
        ' entry is empty.
        If activeTab.Name = "建筑" Then
            strz = New String() {"建筑墙", "建筑楼板", "屋顶", "顶棚", "建筑天花板", "楼梯", "门", "窗"}
        Else
            strz = New String() {"", "墙", "VisibleFloor", "Door", "Window", "装饰柱", "天花板", "幕墙嵌板", "幕墙竖梃",
                             "风管", "编码-风管管件", "编码-风管附件", "楼板", "结构柱", "OST_RoomBoundingLines", "OST_RoomSeparationLines"}
        End If
        For i = 0 To strz.Length - 1
            Me.ComboBox1.Items.Add(strz(i))
        Next
        elem = elemValue
        elemtype = typevalue

        Timer1.Enabled = True
        m_Handler = New ChangeHandler
        m_ExEvent = ExternalEvent.Create(m_Handler)
        m_select = New SelectHandler
        m_Ex1Event = ExternalEvent.Create(m_select)
        m_activeDoc = m_doc
        Me.Button3.Visible = False

        If elemtype IsNot Nothing Then
            Me.Label6.Text = elemtype.Name
        Else
            Me.Label6.Text = elem.Name
        End If

        Dim colls As List(Of Element) = GetRevitElementClass.GetElementType(m_activeDoc, "文字类型")
        ' With no text-note type, WallMaterial stays Nothing and the selection event is raised
        ' instead.
        If colls Is Nothing OrElse colls.Count = 0 Then
            m_Ex1Event.Raise()
        Else
            WallMaterial = colls(0)
        End If

        Dim MaterialName As String = RevitDBOClass.GetPropertyValue(elem, "CPT_FRAME_WALL_MATERIAL", m_activeDoc)
        ' The stored material is the class prefix joined to the material, and the part after the
        ' prefix is preselected, so "CPT-004-001砼" selects "砼".
        If MaterialName IsNot Nothing AndAlso Not MaterialName = "" Then
            Me.ComboBox3.SelectedItem = GetStoredMaterial(MaterialName)
        Else
            ' No stored material leaves the material list empty and disabled until a wall or
            ' curtain code is chosen.
            Me.ComboBox3.Items.Clear()
            Me.ComboBox3.Enabled = False
        End If
    End Sub

    '获取combobox框的内容
    Public Sub GetCombobox1(GJZ As String)
        ' Setting SelectedItem fires ComboBox1_SelectedIndexChanged, which refills ComboBox2; an
        ' OST_CLine code is shown under the wall category.
        If GJZ = "OST_CLine" Then
            Me.ComboBox1.SelectedItem = "墙"
        Else
            Me.ComboBox1.SelectedItem = GJZ
        End If
    End Sub
    ''' <summary>
    ''' Call only after GetCombobox1, because choosing the category clears and refills ComboBox2;
    ''' selecting the code here then fires ComboBox2_SelectedIndexChanged, which refills the
    ''' material list.
    ''' </summary>
    Public Sub GetCombobox2(value As String)
        Me.ComboBox2.SelectedItem = value
    End Sub

    ''' <summary>
    ''' Strips the first matching prefix, compared ordinally, from a stored material value; Nothing
    ''' stays Nothing and a value with none of the three prefixes is returned whole. RefreshAllData
    ''' stores the curtain default as CPT-005-001 followed by CPT-005-001-003, so this returns
    ''' CPT-005-001-003 again.
    ''' </summary>
    Private Shared Function GetStoredMaterial(value As String) As String
        If value Is Nothing Then Return Nothing
        For Each prefix In New String() {"CPT-004-001", "CPT-004-002", "CPT-005-001"}
            If value.StartsWith(prefix, StringComparison.Ordinal) Then Return value.Substring(prefix.Length)
        Next
        Return value
    End Function

    '大类选择对应改变
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Clearing first means a category with no case in SetComboboxItem leaves the code list
        ' empty.
        Me.ComboBox2.Items.Clear()
        SetComboboxItem(Me.ComboBox1.SelectedItem.ToString, Me.ComboBox2)
    End Sub

    '类别选择对应改变
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' The material list is always cleared; when no code is selected it stays empty and keeps
        ' whatever enabled state it had.
        Me.ComboBox3.Items.Clear()
        If Not Me.ComboBox2.SelectedItem Is Nothing Then
            ' Each group of wall or curtain codes reads a different parameter of WallMaterial and
            ' splits it on commas, so a value a,b gives the items a and b; the element's stored
            ' material, with its prefix removed, is then preselected.
            If Me.ComboBox2.SelectedItem.ToString = "CPT-004-001-011" OrElse
                Me.ComboBox2.SelectedItem.ToString = "CPT-004-001-012" Then
                Dim strs As String() = RevitDBOClass.GetPropertyValue(WallMaterial, "CPT_FRAME_WALL_SELECT_CLASS1", m_activeDoc).Split(",")
                For i = 0 To strs.Count - 1
                    Me.ComboBox3.Items.Add(strs(i))
                Next
                Me.ComboBox3.Enabled = True
                Me.ComboBox3.SelectedItem = GetStoredMaterial(RevitDBOClass.GetPropertyValue(elem, "CPT_FRAME_WALL_MATERIAL", m_activeDoc))
            ElseIf Me.ComboBox2.SelectedItem.ToString = "CPT-004-002-011" OrElse
            Me.ComboBox2.SelectedItem.ToString = "CPT-004-002-012" Then
                Dim strs As String() = RevitDBOClass.GetPropertyValue(WallMaterial, "CPT_FRAME_CORE_WALL_SELECT_CLASS2", m_activeDoc).Split(",")
                For i = 0 To strs.Count - 1
                    Me.ComboBox3.Items.Add(strs(i))
                Next
                Me.ComboBox3.Enabled = True
                Me.ComboBox3.SelectedItem = GetStoredMaterial(RevitDBOClass.GetPropertyValue(elem, "CPT_FRAME_WALL_MATERIAL", m_activeDoc))
            ElseIf Me.ComboBox2.SelectedItem.ToString = "CPT-005-001-003" Then
                Dim strs As String() = RevitDBOClass.GetPropertyValue(WallMaterial, "CPT_CURTAIN_SELECT_CLASS", m_activeDoc).Split(",")
                For i = 0 To strs.Count - 1
                    Me.ComboBox3.Items.Add(strs(i))
                Next
                Me.ComboBox3.Enabled = True
                Me.ComboBox3.SelectedItem = GetStoredMaterial(RevitDBOClass.GetPropertyValue(elem, "CPT_FRAME_WALL_MATERIAL", m_activeDoc))

            Else
                ' Other codes take no material, so Button1 will send Nothing for it.
                Me.ComboBox3.Enabled = False
            End If
        End If
    End Sub

    '类型更改
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Not Me.Label5.Text = "" Then
            Me.Label5.Text = ""
            Threading.Thread.Sleep(500)
        End If
        ' The category and code go to the shared fields; an empty code later makes RefreshAllData
        ' clear the classification rather than set one.
        m_TypeName = Me.ComboBox1.SelectedItem
        m_ClassName = Me.ComboBox2.SelectedItem
        ' m_WallMaterial is shared. It is taken from an active material list, and cleared otherwise
        ' so the class default is used.
        If Me.ComboBox3.Enabled = True Then
            m_WallMaterial = CType(Me.ComboBox3.SelectedItem, String)
        Else
            m_WallMaterial = Nothing
        End If
        Dim elemTypeNew As ElementType = m_activeDoc.GetElement(elem.GetTypeId)
        ' Raise only queues the change, so the form closes before the handler runs; the shared
        ' fields keep the choices past the close.
        m_ExEvent.Raise()
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Font = New System.Drawing.Font("宋体", 12, Drawing.FontStyle.Bold)
        Me.Label5.Text = "更换成功"
        Me.Close()
    End Sub

    ''' <summary>
    ''' Repeats picking until an acceptable element is chosen or picking is cancelled; the form is
    ''' hidden while the user picks in the model.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim re = True
        Dim listelemID As New List(Of ElementId)
        While re
            obj = Nothing
            Label5.Text = ""
            Me.Visible = False
            ' PickObject throws when the user cancels; the exception is swallowed, obj stays
            ' Nothing, and the loop ends with the form shown again.
            Try
                obj = revit.Application.ActiveUIDocument.Selection.PickObject(Autodesk.Revit.UI.Selection.ObjectType.Element, New TJSelectFilter(), "选择对象")
            Catch ex As Exception
            End Try
            If obj Is Nothing Then
                Me.Visible = True
                re = False
            Else
                elem = m_activeDoc.GetElement(obj.ElementId)
                ' A refused code or a refused category shows a message and loops back to another
                ' pick.
                If strs.Contains(RevitDBOClass.GetProperValue(elem, m_activeDoc, "CPT_CADDescription")) Then
                    MsgBox("视口及几何图元请及时删除", MsgBoxStyle.OkOnly, "提示")
                ElseIf Not ints.Contains(elem.Category.Id.IntegerValue) Then
                    MsgBox("不能更改对象类型;" & vbCrLf & "涉及到" & elem.Category.Name & "类别请重新选择", MsgBoxStyle.OkOnly, "提示")
                Else
                    ' The list is new for each click and the loop exits right after, so seleID
                    ' receives a one-element list.
                    listelemID.Add(elem.Id)
                    m_select.seleID = listelemID
                    Dim elemName As String = RevitDBOClass.GetProperValue(elem, m_activeDoc, "CPT_CADDescription")
                    elemtype = m_activeDoc.GetElement(elem.GetTypeId)

                    ' The stored code is mapped back to its category, and the category is set
                    ' before the code so ComboBox2 already holds the code's list when the code is
                    ' selected.
                    Dim typeKey As String = GetTypeName(elemName)
                    Me.Label6.Text = elemtype.Name
                    GetCombobox1(typeKey)
                    GetCombobox2(elemName)
                    Dim MaterialName As String = RevitDBOClass.GetPropertyValue(elem, "CPT_FRAME_WALL_MATERIAL", m_activeDoc)
                    If MaterialName IsNot Nothing AndAlso Not MaterialName = "" Then
                        Me.ComboBox3.SelectedItem = GetStoredMaterial(MaterialName)
                    Else
                        Me.ComboBox3.Items.Clear()
                        Me.ComboBox3.Enabled = False
                    End If
                    ' The selection event runs only after the lists and label have been updated
                    ' for the new element.
                    m_Ex1Event.Raise()
                    Me.Visible = True
                    re = False
                End If
            End If
        End While

    End Sub

    ''' <summary>
    ''' Applies the shared code and material to a type and its elements; m_ClassName, m_WallMaterial
    ''' and m_activeDoc must already be set. The classification is rewritten only when it changes or
    ''' some element disagrees with the type, but for wall and curtain codes the material is written
    ''' on every call.
    ''' </summary>
    Public Shared Sub RefreshAllData(TypeElem As Element)
        Dim zt As String = RevitDBOClass.GetProperValue(TypeElem, m_activeDoc, "CPT_CADDescription")
        ' A type with no code counts as empty; VB string comparison also treats a Nothing
        ' m_ClassName as empty, so an unclassified type given an empty code is left unchanged.
        If zt Is Nothing Then zt = ""
        ' Picks the prefix for the material from the code, for example CPT-004-001-012 gives
        ' CPT-004-001.
        If m_ClassName = "CPT-004-001-011" OrElse
               m_ClassName = "CPT-004-001-012" Then
            WallT = "CPT-004-001"
        ElseIf m_ClassName = "CPT-005-001-003" Then
            WallT = "CPT-005-001"
        ElseIf m_ClassName = "CPT-004-002-011" OrElse
         m_ClassName = "CPT-004-002-012" Then
            WallT = "CPT-004-002"
        End If
        Dim IsAllEqual As Boolean = True
        Dim AllElems As IList(Of Element) =
              RevitLib.GetRevitElementClass.GetElementByType(m_activeDoc, TypeElem).ToList


        ' Stops at the first element whose code differs from the type's.
        For Each elementItem In AllElems
            If RevitDBOClass.GetPropertyValue(elementItem, "CPT_CADDescription", m_activeDoc) <> zt Then
                IsAllEqual = False
                Exit For
            End If
        Next
        If zt <> m_ClassName OrElse Not IsAllEqual Then
            ' The type's old entity is removed before either branch runs.
            RevitDBOClass.ClearProperty(TypeElem)
            ' An empty code clears every element as well, so the type and all its elements end
            ' with no classification.
            If m_ClassName = "" OrElse m_ClassName Is Nothing Then
                For Each elementItem In AllElems
                    RevitDBOClass.ClearProperty(elementItem)
                Next
            Else
                ' The type gets a fresh entity for the new code, and its id, name and code are
                ' passed to DBOperationClass.GetPub_cpt_ItemId.
                RevitDBOClass.AddProperty(TypeElem, RevitDBOClass.GetEntity(m_ClassName, m_activeDoc, Nothing, ""))
                DBOperationClass.GetPub_cpt_ItemId(TypeElem.Id.IntegerValue, TypeElem.Name, m_ClassName)

                ' Each element is cleared and then given a fresh entity for the new code, in the
                ' same way as the type.
                For Each elementItem In AllElems
                    RevitDBOClass.ClearProperty(elementItem)
                    RevitDBOClass.AddProperty(elementItem, RevitDBOClass.GetEntity(m_ClassName, m_activeDoc, Nothing, ""))
                Next
            End If
        End If
        If m_ClassName = "CPT-004-001-011" OrElse
               m_ClassName = "CPT-004-001-012" OrElse
         m_ClassName = "CPT-004-002-011" OrElse
         m_ClassName = "CPT-004-002-012" OrElse
         m_ClassName = "CPT-005-001-003" Then

            ' With no material chosen a per-code default is used and written back into the shared
            ' field; for example CPT-004-002-011 gets 金 and is stored below as CPT-004-002金.
            If m_WallMaterial = "" OrElse m_WallMaterial = Nothing Then
                Select Case m_ClassName
                    Case "CPT-004-001-011", "CPT-004-001-012"
                        m_WallMaterial = "砼"
                    Case "CPT-004-002-011", "CPT-004-002-012"
                        m_WallMaterial = "金"
                    Case "CPT-005-001-003"
                        m_WallMaterial = "CPT-005-001-003"
                End Select
            End If

            ' The type and every element get the same prefixed value, which GetStoredMaterial
            ' strips again when the form reloads it.
            RevitDBOClass.SetPropertyValue(TypeElem, "CPT_FRAME_WALL_MATERIAL", WallT + m_WallMaterial, m_activeDoc)

            For Each elementItem In AllElems
                RevitDBOClass.SetPropertyValue(elementItem, "CPT_FRAME_WALL_MATERIAL", WallT + m_WallMaterial, m_activeDoc)
            Next

        End If
    End Sub

    '未选择时按钮得到化简后的大类取值
    Public Shared Sub SetComboboxItem(GJZ As String, combobox As System.Windows.Forms.ComboBox)
        Select Case GJZ
            Case "Door"
                Dim strs = New String() {"", "CPT-004-003-013", "CPT-004-003-014", "CPT-004-003-015", "CPT-004-003-016", "CPT-004-003-017"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "幕墙嵌板"
                Dim strs = New String() {"", "CPT-004-001-011", "CPT-004-001-012", "CPT-004-002-012", "CPT-004-002-011", "CPT-004-002-024",
                                     "CPT-005-001-003", "CPT-005-001-014", "CPT-005-001-016", "CPT-005-001-017", "CPT-004-009-022"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "Window"
                Dim strs = New String() {"", "CPT-004-004-001", "CPT-004-004-021", "CPT-004-004-022", "CPT-004-004-023", "CPT-004-004-024", "CPT-004-004-025", "CPT-004-004-003"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "装饰柱"
                Dim strs = New String() {"", "CPT-004-009-023", "CPT-004-007-030"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "风管"
                Dim strs = New String() {"", "CPT-008-001-001", "CPT-008-001-002", "CPT-008-001-003", "CPT-008-001-004", "CPT-008-001-005",
                                              "CPT-008-001-006", "CPT-008-001-007"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "编码-风管管件"
                Dim strs = New String() {"", "CPT-008-002-001", "CPT-008-002-002", "CPT-008-002-003", "CPT-008-002-004"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "VisibleFloor"
                Dim strs = New String() {"", "CPT-004-004-013", "CPT-004-004-014", "CPT-008-002-005", "CPT-008-002-006", "CPT-008-002-007", "CPT-008-002-008",
                                          "CPT-008-002-009", "CPT-008-002-010", "CPT-008-002-011", "CPT-008-002-012", "CPT-008-002-013", "CPT-008-002-014"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "编码-风管附件"
                Dim strs = New String() {"", "CPT-010-002-001", "CPT-010-002-002", "CPT-010-002-003", "CPT-010-002-004", "CPT-010-002-005"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "楼板"
                Dim strs = New String() {"", "CPT-004-001-013", "CPT-004-001-015", "CPT-004-002-013", "CPT-004-003-011", "CPT-004-003-012", "CPT-004-002-015",
                                          "CPT-004-001-001", "CPT-004-001-014", "CPT-004-010-004", "CPT-004-001-016", "CPT-004-010-006"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "天花板"
                ' 天花板, 屋顶 and 顶棚 each offer only their own name as a code, besides the empty
                ' entry.
                Dim strs = New String() {"", "天花板"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "墙"
                Dim strs = New String() {"", "CPT-004-009-006", "CPT-004-009-005", "CPT-004-009-008", "CPT-004-009-002"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "OST_RoomSeparationLines"
                Dim strs = New String() {"", "CPT-005-002-009", "CPT-005-002-024", "CPT-005-002-022", "CPT-004-009-003"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "结构柱"
                Dim strs = New String() {"", "CPT-004-006-001", "CPT-004-006-025", "CPT-004-006-002", "CPT-004-006-003", "CPT-004-006-004",
                                          "CPT-004-006-005", "CPT-004-008-001", "CPT-004-006-044", "CPT-004-010-007"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "幕墙竖梃"
                Dim strs = New String() {"", "CPT-004-007-031", "CPT-004-007-032", "CPT-004-006-046", "CPT-004-006-047", "CPT-004-006-045",
                                          "CPT-004-006-048", "CPT-004-007-001", "CPT-004-007-002", "CPT-004-010-007"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "建筑墙"
                Dim strs = New String() {"", "CPT-004-005-001", "CPT-004-005-002", "CPT-004-005-003", "CPT-004-005-004", "CPT-004-005-005", "CPT-004-007-003"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "建筑楼板"
                Dim strs = New String() {"", "CPT-004-003-018", "CPT-004-003-019", "CPT-004-003-020", "CPT-004-003-021", "CPT-004-003-022", "CPT-004-003-023",
                                          "CPT-004-003-024", "CPT-008-001-008", "CPT-008-001-009", "CPT-010-002-006", "CPT-010-002-007", "CPT-004-007-007",
                                          "CPT-009-010-004", "CPT-004-003-025"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "屋顶"
                Dim strs = New String() {"", "屋顶"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "顶棚"
                Dim strs = New String() {"", "顶棚"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "建筑天花板"
                Dim strs = New String() {"", "CPT-004-005-006", "CPT-004-005-007", "CPT-004-005-008", "CPT-004-005-009"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
            Case "楼梯"
                Dim strs = New String() {"", "CPT-004-006-006", "CPT-004-006-007"}
                For i = 0 To strs.Length - 1
                    combobox.Items.Add(strs(i))
                Next
        End Select
    End Sub

    '获取类型对应的大类类型

    Public Shared Function GetTypeName(Text As String) As String
        ' Reverse of SetComboboxItem: maps a stored code, or a category name, to the category
        ' whose list holds it, and returns an empty string for anything else. Case order settles
        ' shared codes: CPT-004-010-007 is in both the 结构柱 and 幕墙竖梃 lists, but the 结构柱 case comes
        ' first, so 结构柱 is returned.
        Select Case Text
            Case "Door", "CPT-004-003-013", "CPT-004-003-014", "CPT-004-003-015", "CPT-004-003-016", "CPT-004-003-017"
                Return "Door"
            Case "幕墙嵌板", "CPT-004-001-011", "CPT-004-001-012", "CPT-004-002-012", "CPT-004-002-011", "CPT-004-002-024",
                "CPT-005-001-003", "CPT-005-001-014", "CPT-005-001-016", "CPT-005-001-017", "CPT-004-009-022"
                Return "幕墙嵌板"
            Case "Window", "CPT-004-004-001", "CPT-004-004-021", "CPT-004-004-022", "CPT-004-004-023", "CPT-004-004-024",
                "CPT-004-004-025", "CPT-004-004-003"
                Return "Window"
            Case "装饰柱", "CPT-004-009-023", "CPT-004-007-030"
                Return "装饰柱"
            Case "风管", "CPT-008-001-001", "CPT-008-001-002", "CPT-008-001-003", "CPT-008-001-004", "CPT-008-001-005",
                "CPT-008-001-006", "CPT-008-001-007"
                Return "风管"
            Case "编码-风管管件", "CPT-008-002-001", "CPT-008-002-002", "CPT-008-002-003", "CPT-008-002-004"
                Return "编码-风管管件"
            Case "VisibleFloor", "CPT-004-004-013", "CPT-004-004-014", "CPT-008-002-005", "CPT-008-002-006", "CPT-008-002-007",
                "CPT-008-002-008", "CPT-008-002-009", "CPT-008-002-010", "CPT-008-002-011", "CPT-008-002-012", "CPT-008-002-013", "CPT-008-002-014"
                Return "VisibleFloor"
            Case "楼板", "CPT-004-001-013", "CPT-004-001-015", "CPT-004-003-011", "CPT-004-003-012", "CPT-004-002-015",
                "CPT-004-001-001", "CPT-004-001-014", "CPT-004-010-004", "CPT-004-002-013", "CPT-004-001-016", "CPT-004-010-006"
                Return "楼板"
            Case "天花板"
                Return "天花板"
            Case "CPT-004-009-006", "CPT-004-009-005", "CPT-004-009-008", "CPT-004-009-002", "墙"
                Return "墙"
            Case "CPT-005-002-009", "CPT-005-002-024", "CPT-005-002-022", "CPT-004-009-003", "OST_RoomSeparationLines"
                Return "OST_RoomSeparationLines"
            Case "结构柱", "CPT-004-006-001", "CPT-004-006-044", "CPT-004-006-025", "CPT-004-006-002", "CPT-004-006-003",
                "CPT-004-006-004", "CPT-004-006-005", "CPT-004-008-001", "CPT-004-010-007"
                Return "结构柱"
            ' 编码-风管附件, 幕墙竖梃 and the architecture categories are matched only by their codes, not
            ' by their own names.
            Case "CPT-010-002-001", "CPT-010-002-002", "CPT-010-002-003", "CPT-010-002-004", "CPT-010-002-005"
                Return "编码-风管附件"
            Case "CPT-004-007-031", "CPT-004-007-032", "CPT-004-006-046", "CPT-004-006-047", "CPT-004-006-045",
                "CPT-004-006-048", "CPT-004-007-001", "CPT-004-007-002"
                Return "幕墙竖梃"
            Case "CPT-004-005-001", "CPT-004-005-002", "CPT-004-005-003", "CPT-004-005-004", "CPT-004-005-005", "CPT-004-007-003"
                Return "建筑墙"
            Case "CPT-004-003-018", "CPT-004-003-019", "CPT-004-003-020", "CPT-004-003-021", "CPT-004-003-022", "CPT-004-003-023",
                "CPT-004-003-024", "CPT-008-001-008", "CPT-008-001-009", "CPT-010-002-006", "CPT-010-002-007", "CPT-004-007-007",
                "CPT-009-010-004", "CPT-004-003-025"
                Return "建筑楼板"
            Case "屋顶"
                Return "屋顶"
            Case "顶棚"
                Return "顶棚"
            Case "CPT-004-005-006", "CPT-004-005-007", "CPT-004-005-008", "CPT-004-005-009"
                Return "建筑天花板"
            Case "CPT-004-006-006", "CPT-004-006-007"
                Return "楼梯"
            Case Else
                Return ""
        End Select
    End Function

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

    End Sub

    ''' <summary>
    ''' Stops the timer that init enabled, whose tick handler does nothing.
    ''' </summary>
    Private Sub ChangeElemTypeFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Timer1.Enabled = False
    End Sub

    Private Sub ChangeElemTypeFrm_Load(sender As Object, e As EventArgs) Handles Me.Load


    End Sub
End Class
