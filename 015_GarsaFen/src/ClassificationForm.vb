' Lets the user give a classification to groups of same-named Revit elements and stores it in
' extensible storage on their types and on matching instances. init must run before the form is
' shown, because Load reads the element list and the grid handlers need the document. Load shows
' one row per distinct element name. Button1 fills column 1 of the selected rows from
' ChangeTypeForm. Each of those writes raises CellValueChanged, which passes the row's name,
' chosen classification and type id to GetElemType. GetElemType updates the type inside a
' transaction, then AllElementGetType copies the property to matching wall or floor instances.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports RevitLibIxreVik.RevitDBOClass

Public Class ClassificationForm
    Private m_uiapp As UIApplication
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document
    ''' <summary>
    ''' Elements to classify, possibly several per name; set only by init.
    ''' </summary>
    Private unTypeElems As List(Of Element)
    Public Sub init(ByVal unTypeElem As List(Of Element), uiapp As UIApplication)
        Me.m_uiapp = uiapp
        unTypeElems = unTypeElem
        Me.m_activeDoc = uiapp.ActiveUIDocument.Document
    End Sub
    Private Sub ClassificationForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        dgvElemsType.Columns(0).ReadOnly = True
        ' Keeps only the first element for each Name, checked against every element kept so far;
        ' e.g. walls named A, B, A give two rows, A and B, and the row for A uses the first A's
        ' type id.
        Dim lstElems As New List(Of Element)
        For i As Integer = 0 To unTypeElems.Count - 1
            If lstElems.Count = 0 Then
                lstElems.Add(unTypeElems(i))
            Else
                Dim isAdd As Boolean = True
                For j As Integer = 0 To lstElems.Count - 1
                    If lstElems(j).Name = unTypeElems(i).Name Then
                        isAdd = False
                    End If
                Next
                If isAdd = True Then
                    lstElems.Add(unTypeElems(i))
                End If
            End If
        Next
        ' Column 0 holds the name and, in its Tag, the element's .NET type. Column 2 holds the
        ' type id that CellValueChanged reads back. Column 1 stays empty until a classification is
        ' chosen. These writes also raise CellValueChanged, but only column 1 is acted on.
        dgvElemsType.RowCount = lstElems.Count
        For i = 0 To lstElems.Count - 1
            dgvElemsType.Rows(i).Cells(0).Value = lstElems(i).Name
            dgvElemsType.Rows(i).Cells(0).Tag = lstElems(i).GetType
            dgvElemsType.Rows(i).Cells(2).Value = lstElems(i).GetTypeId()
        Next
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' 构件类型修改
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If dgvElemsType.SelectedRows.Count = 0 Then
            MsgBox("请选择需要分类的构件")
            Exit Sub
        End If
        Dim fm As New ChangeTypeForm
        ' The first combo is preset from the element class: a single selected Wall row gives index
        ' 0, any other single row gives index 1, and a multi-row selection gives index 0.
        If dgvElemsType.SelectedRows.Count = 1 Then
            If dgvElemsType.SelectedRows(0).Cells(0).Tag.Name = "Wall" Then
                fm.ComboBox1.SelectedIndex = 0
            Else
                fm.ComboBox1.SelectedIndex = 1
            End If
        Else
            fm.ComboBox1.SelectedIndex = 0
        End If

        If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Each write to column 1 raises CellValueChanged, so every selected row is classified
            ' in turn, each in its own transaction.
            For i As Integer = 0 To dgvElemsType.SelectedRows.Count - 1
                dgvElemsType.SelectedRows(i).Cells(1).Value = fm.ComboBox2.Text

            Next
        End If
    End Sub
    ''' <summary>
    ''' 选中的同名构件，修改分类
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="TypeName"></param>
    ''' <param name="elemName"></param>
    ''' <remarks></remarks>
    Private Sub GetElemType(ByRef id As ElementId, ByRef TypeName As String, ByRef elemName As String)
        ' The property is read from the type element, not from an instance; an empty result means
        ' the type has no classification yet.
        Dim oFloorType As Element = m_activeDoc.GetElement(id)
        Dim oType As String = GetPropertyValue(oFloorType, "构件类型", m_activeDoc)
        If oType = "" Then
            Dim trans As New Transaction(m_activeDoc, "GetType")
            Try
                trans.Start()
                Dim entity As Entity = GetEntity(TypeName, m_activeDoc, Nothing, "")
                AddProperty(oFloorType, entity)

                ' Here elemName becomes AllElementGetType's TypeName and TypeName becomes its
                ' strName, so instances are matched by the grid name and compared with the chosen
                ' classification.
                AllElementGetType(elemName, oFloorType.GetType.Name, entity, TypeName)

            Finally
                trans.Commit()
            End Try

        Else
            ' When the stored classification already equals TypeName, nothing is written and no
            ' transaction is opened, so instances are not re-checked either.
            If oType <> TypeName Then
                Dim trans As New Transaction(m_activeDoc, "GetType")
                Try
                    trans.Start()
                    ClearProperty(oFloorType)
                    Dim entity As Entity = GetEntity(TypeName, m_activeDoc, Nothing, "")
                    AddProperty(oFloorType, entity)
                    AllElementGetType(elemName, oFloorType.GetType.Name, entity, TypeName)

                Finally
                    trans.Commit()
                End Try

            End If

        End If
    End Sub
    ''' <summary>
    ''' 同名构件修改分类后添加属性
    ''' </summary>
    ''' <param name="TypeName"></param>
    ''' <param name="Elemtype"></param>
    ''' <param name="entity"></param>
    ''' <param name="strName"></param>
    ''' <remarks></remarks>
    Private Sub AllElementGetType(ByRef TypeName As String, ByRef Elemtype As String,
                                  ByRef entity As Entity, ByRef strName As String)
        Dim allcol As New List(Of Element)

        ' Elemtype is the class name of the type element. WallType selects Wall instances and
        ' FloorType selects Floor instances. Any other class leaves the list empty, so the method
        ' returns at the count check.
        If Elemtype = "WallType" Then
            Dim lstCol = New FilteredElementCollector(m_activeDoc).
          OfClass(GetType(Wall))
            allcol = lstCol.ToElements
        ElseIf Elemtype = "FloorType" Then
            Dim lstCol = New FilteredElementCollector(m_activeDoc).
          OfClass(GetType(Floor))
            allcol = lstCol.ToElements
        End If

        Dim slectedEles As New List(Of Element)
        For Each col As Element In allcol
            If col.Name = TypeName Then
                slectedEles.Add(col)
            End If
        Next
        If slectedEles.Count = 0 Then Exit Sub
        ' Instances without a property entity get it added. Those whose 构件类型 differs from strName
        ' are cleared and re-added. Those already matching are left unchanged.
        For Each col2 As Element In slectedEles
            Dim entity2 As Entity = GetPropertyEntity(col2)
            If entity2 Is Nothing Then      '构件不存在属性信息添加属性
                AddProperty(col2, entity)
                ' For these five classifications a matching 墙体材质 value is also written; e.g.
                ' strName 砼外墙 sets 砼墙-混凝土. Other classifications write no material.
                If strName = "砌体内墙" Or
                    strName = "砌体外墙" Or
                    strName = "砼内墙" Or
                    strName = "砼外墙" Or
                    strName = "栏板" Then
                    Dim qtcz As String = ""
                    Select Case strName
                        Case "砌体内墙", "砌体外墙"
                            qtcz = "砌体墙-普通砖"
                        Case "砼内墙", "砼外墙"
                            qtcz = "砼墙-混凝土"
                        Case "栏板"
                            qtcz = "栏板-栏板"
                    End Select
                    SetPropertyValue(col2, "墙体材质", qtcz, m_activeDoc)
                End If

            Else
                Dim typeName2 As String = GetPropertyValue(col2, "构件类型", m_activeDoc)

                If typeName2 <> strName Then
                    ClearProperty(col2)
                    AddProperty(col2, entity)       '构件存在属性信息，清楚属性信息，重新添加属性
                    If strName = "砌体内墙" Or
                        strName = "砌体外墙" Or
                        strName = "砼内墙" Or
                        strName = "砼外墙" Or
                        strName = "栏板" Then
                        Dim qtcz As String = ""
                        Select Case strName
                            Case "砌体内墙", "砌体外墙"
                                qtcz = "砌体墙-普通砖"
                            Case "砼内墙", "砼外墙"
                                qtcz = "砼墙-混凝土"
                            Case "栏板"
                                qtcz = "栏板-栏板"
                        End Select
                        SetPropertyValue(col2, "墙体材质", qtcz, m_activeDoc)
                    End If
                End If
            End If

        Next

    End Sub


    Private Sub dgvElemsType_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvElemsType.CellValueChanged
        Dim nrows As Integer = e.RowIndex
        Dim ncells As Integer = e.ColumnIndex
        ' RowIndex -1 is the header row, which has no cells to read.
        If nrows = -1 Then Exit Sub
        If ncells = 1 Then
            ' Column 2 holds the ElementId placed there by Load, and column 0 holds the name used
            ' to find same-named instances.
            Dim id As ElementId = dgvElemsType.Rows(nrows).Cells(2).Value
            Dim TypeName As String = dgvElemsType.Rows(nrows).Cells(1).Value
            Dim strName As String = dgvElemsType.Rows(nrows).Cells(0).Value
            GetElemType(id, TypeName, strName)
            ' Runs after every column 1 change, whether or not GetElemType wrote anything.
            Decorate.Init(m_uiapp, m_uiapp.ActiveUIDocument, 0)
        End If
    End Sub
End Class
