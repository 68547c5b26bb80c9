' Handles external events for the form held in ce, and Execute chooses the work by funName. ReSel
' lets the user pick elements, keeps the usable ones in ce.list, and binds a grid of type names
' grouped by family. ChangeName reads that grid and the form's text boxes, retypes the checked
' elements to reused or duplicated types, and copies each old type's storage entity onto the new
' one. It then rebuilds the grid from the new names. Both ce and funName must be set before the
' event is raised, and ReSel must fill ce.list before ChangeName has anything to rename.
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib
Imports RevitGeometryLib
Imports RevitLibIxreVik.RevitDBOClass
Public Class ChengeEex
    Implements IExternalEventHandler
    Public m_activeDoc As Document
    Public ce As ChangeE
    Public m_uiDoc As UIDocument
    Public funName As String = ""
    ''' <summary>
    ''' Revit calls this when the event is raised. The document is read again on each call, so the
    ''' handler follows whichever document is active. Any funName other than the two shown does
    ''' nothing.
    ''' </summary>
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        m_activeDoc = app.ActiveUIDocument.Document
        m_uiDoc = app.ActiveUIDocument
        If funName = "ChangeName" Then
            ChangeName()
        ElseIf funName = "ReSel" Then
            ReSel()
        End If
    End Sub
    Public Sub ReSel()
        Dim ElementRefs As IList(Of Reference) = Nothing
        Dim e1 As New List(Of Element)
        ' The form is minimized so the user can pick in the view, and it is restored whether or
        ' not picking succeeds.
        ce.WindowState = FormWindowState.Minimized
        Try
            ' Cancelling the pick throws, and that exception is swallowed. ElementRefs stays
            ' Nothing, so ce.list becomes empty and the grid is rebuilt with no rows.
            ElementRefs = m_uiDoc.Selection.PickObjects(ObjectType.Element, New TJSelectFilter, "选择构件")
        Catch ex As Exception
        End Try
        ce.WindowState = FormWindowState.Normal
        If ElementRefs IsNot Nothing Then
            For i = 0 To ElementRefs.Count - 1
                Dim e As Element = m_activeDoc.GetElement(ElementRefs(i).ElementId)
                ' Elements without a type, shown by the invalid id -1, cannot be retyped and are
                ' dropped.
                If e.GetTypeId() Is Nothing OrElse e.GetTypeId().IntegerValue = -1 Then
                    Continue For
                End If
                Dim type As ElementType = CType(m_activeDoc.GetElement(e.GetTypeId()), ElementType)
                ' Types that Revit reports cannot be copied are dropped, since renaming works by
                ' duplicating the type.
                If Not type.CanBeCopied Then Continue For

                ' Only categories whose integer ids appear in ce.ints are kept.
                If ce.ints.Contains(e.Category.Id.IntegerValue) Then
                    e1.Add(e)
                End If
            Next
        End If
        ce.list = e1

        ' Maps each family name, read from the type's family-name parameter, to a list of type
        ' names. exsitedName stops a name already recorded from being added again to an existing
        ' family's list, so many instances of one type give one grid row.
        Dim republicFamDicts As New Dictionary(Of String, List(Of String))
        Dim exsitedName As New List(Of String)
        For i = 0 To ce.list.Count - 1
            Dim e As Element = ce.list(i)
            If e.GetType IsNot Nothing Then
                If republicFamDicts.ContainsKey(m_activeDoc.GetElement(e.GetTypeId).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString) Then
                    If Not exsitedName.Contains(e.Name) Then
                        republicFamDicts(m_activeDoc.GetElement(e.GetTypeId).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString).Add(e.Name)
                        exsitedName.Add(e.Name)
                    End If
                Else
                    exsitedName.Add(e.Name)
                    Dim repubList As New List(Of String)
                    repubList.Add(e.Name)
                    republicFamDicts.Add(m_activeDoc.GetElement(e.GetTypeId).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString, repubList)
                End If
            End If
        Next
        ce.GridControl1.DataSource = Nothing

        Dim TABLE As System.Data.DataTable = New System.Data.DataTable
        ' XZ is the checkbox column, and every row starts checked.
        TABLE.Columns.Add("XZ").DataType = GetType(Boolean) '第一列添加了checkbox的数据类型
        TABLE.Columns.Add("ElemName")
        TABLE.Columns.Add("ChangeName")
        TABLE.Columns.Add("FamilyName")

        For Each kvp1 As KeyValuePair(Of String, List(Of String)) In republicFamDicts
            For i = 0 To kvp1.Value.Count - 1
                Dim TableRow As System.Data.DataRow = TABLE.NewRow()
                TableRow("XZ") = True
                TableRow("ElemName") = kvp1.Value(i)
                TableRow("ChangeName") = ""
                TableRow("FamilyName") = kvp1.Key
                TABLE.Rows.Add(TableRow)
            Next
        Next
        ce.GridControl1.DataSource = TABLE
    End Sub
    Public Sub ChangeName()
        Using t As New Transaction(m_activeDoc, "changetypename")
        t.Start()
        ' Parallel to ce.list, this holds each element's current name. Entries for elements
        ' outside ce.ints stay Nothing and never match a grid row.
        Dim liststr(ce.list.Count) As String
        For i = 0 To ce.list.Count - 1
            Dim e As Element = ce.list(i)
            If ce.ints.Contains(e.Category.Id.IntegerValue) Then
                If e.GetType IsNot Nothing Then
                    liststr(i) = e.Name
                End If
            End If
        Next
        For i = 0 To ce.GridView1.RowCount
            ' Grid rows with no backing data row are skipped.
            If ce.GridView1.GetDataRow(i) Is Nothing Then Continue For
            ' Unchecked rows are left alone.
            If (ce.GridView1.GetDataRow(i)("XZ").ToString = "False") Then Continue For
            For j = 0 To ce.list.Count - 1
                ' A row is linked back by name, so every element in ce.list with that name is
                ' retyped by the same row.
                If ce.GridView1.GetDataRow(i)("ElemName").ToString = liststr(j) Then
                    Dim elem As Element = ce.list(j)
                    ' Elements deleted or invalidated since selection are skipped.
                    If elem Is Nothing OrElse (Not elem.IsValidObject) Then
                        Continue For
                    End If
                    If ce.ints.Contains(elem.Category.Id.IntegerValue) Then
                        If elem.GetType IsNot Nothing Then

                            Dim type As ElementType = CType(m_activeDoc.GetElement(elem.GetTypeId()), ElementType)
                            ' Text boxes take priority over the row's own ChangeName. If txt1 or
                            ' txt2 is filled, the name is wrapped with txt1 as a prefix and txt2
                            ' as a suffix.
                            If Len(ce.txt1.Text) > 0 Or Len(ce.txt2.Text) > 0 Then
                                If InStr(elem.Name, ce.txt3.Text) > 0 And Len(ce.txt3.Text) > 0 Then
                                    ' Example: the name "KZ-1" with txt1 "B1-", txt2 empty, txt3
                                    ' "1" and txt4 "2" becomes "B1-KZ-2".
                                    liststr(j) = ce.txt1.Text & elem.Name.Replace(ce.txt3.Text, ce.txt4.Text) & ce.txt2.Text
                                    ' liststr(j) now holds the new name. The element moves to the
                                    ' reused or duplicated type, and the old type's storage entity
                                    ' is copied to it.
                                    Dim newT As ElementType = ce.ElementTypeDuplicate(m_activeDoc, type, liststr(j))
                                    elem.ChangeTypeId(newT.Id)
                                    CopyExtensionEntity(type, newT)
                                Else
                                    ' When txt3 is empty or not found, only the wrapping applies.
                                    ' For example, "KZ-1" with suffix "-new" becomes "KZ-1-new".
                                    liststr(j) = ce.txt1.Text & elem.Name & ce.txt2.Text
                                    Dim newT1 As ElementType = ce.ElementTypeDuplicate(m_activeDoc, type, liststr(j))
                                    elem.ChangeTypeId(newT1.Id)
                                    CopyExtensionEntity(type, newT1)
                                End If
                            ElseIf InStr(elem.Name, ce.txt3.Text) > 0 And Len(ce.txt3.Text) > 0 Or Len(ce.txt1.Text) > 0 Or Len(ce.txt2.Text) > 0 Then
                                liststr(j) = elem.Name.Replace(ce.txt3.Text, ce.txt4.Text)
                                Dim newT2 As ElementType = ce.ElementTypeDuplicate(m_activeDoc, type, liststr(j))
                                elem.ChangeTypeId(newT2.Id)
                                CopyExtensionEntity(type, newT2)

                            Else
                                ' The typed ChangeName is used only when all the text boxes leave
                                ' the name alone. If it is empty, the element keeps its type.
                                If ce.GridView1.GetDataRow(i)("ChangeName").ToString <> "" Then
                                    liststr(j) = ce.GridView1.GetDataRow(i)("ChangeName").ToString
                                    Dim newT3 As ElementType = ce.ElementTypeDuplicate(m_activeDoc, type, liststr(j))
                                    elem.ChangeTypeId(newT3.Id)
                                    CopyExtensionEntity(type, newT3)
                                End If
                            End If
                        End If
                    End If

                End If
            Next

        Next

        ' The grid is rebuilt from the names after renaming, with the same grouping as in ReSel,
        ' so the rows show the new type names.
        Dim republicFamDicts As New Dictionary(Of String, List(Of String))      '族名称(key)及其包含的类型名称(value)
        Dim exsitedName As New List(Of String)
        For i = 0 To ce.list.Count - 1      '提取重复的族
            Dim elem As Element = ce.list(i)
            If elem Is Nothing OrElse (Not elem.IsValidObject) Then
                Continue For
            End If

            If ce.ints.Contains(elem.Category.Id.IntegerValue) Then
                If elem.GetType IsNot Nothing Then
                    If republicFamDicts.ContainsKey(m_activeDoc.GetElement(elem.GetTypeId).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString) Then
                        If Not exsitedName.Contains(elem.Name) Then
                            republicFamDicts(m_activeDoc.GetElement(elem.GetTypeId).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString).Add(elem.Name)
                            exsitedName.Add(elem.Name)
                        End If
                    Else
                        exsitedName.Add(elem.Name)
                        Dim repubList As New List(Of String)
                        repubList.Add(elem.Name)
                        republicFamDicts.Add(m_activeDoc.GetElement(elem.GetTypeId).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString, repubList)
                    End If
                End If
            End If
        Next

        ce.GridControl1.DataSource = Nothing

        Dim TABLE As System.Data.DataTable = New System.Data.DataTable
        TABLE.Columns.Add("XZ").DataType = GetType(Boolean)        '第一列添加了checkbox的数据类型，不能在这修改，否者保存会报错类型不匹配，除非清空重新读取MODEL
        TABLE.Columns.Add("ElemName")
        TABLE.Columns.Add("ChangeName")
        TABLE.Columns.Add("FamilyName")

        For Each kvp1 As KeyValuePair(Of String, List(Of String)) In republicFamDicts
            For i = 0 To kvp1.Value.Count - 1
                Dim TableRow As System.Data.DataRow = TABLE.NewRow()
                TableRow("XZ") = "True"
                TableRow("ElemName") = kvp1.Value(i)
                TableRow("ChangeName") = ""
                TableRow("FamilyName") = kvp1.Key
                TABLE.Rows.Add(TableRow)
            Next
        Next
        ' The grid is rebound before Commit. If anything fails earlier, leaving the Using block
        ' without Commit makes Revit roll back every retype in this pass.
        ce.GridControl1.DataSource = TABLE
        t.Commit()
        End Using
    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "sss"
    End Function
    ''' <summary>
    ''' 复制拓展实体到新的对象上
    ''' </summary>
    ''' <param name="originElem">原对象</param>
    ''' <param name="targetElem">新对象</param>
    Private Sub CopyExtensionEntity(originElem As Element, targetElem As Element)
        ' Something is added to the target only when the origin has an entity.
        Dim entity As Entity = GetPropertyEntity(originElem)
        If entity IsNot Nothing Then
            Dim isadd As Boolean = AddProperty(targetElem, entity)
        End If
    End Sub
End Class
