' Carries out commands from an element-classification form inside Revit's external-event context.
' A caller fills in ccn, OrderStr and, where needed, e or selectElems, then raises the event, and
' Execute dispatches on OrderStr. A single edited grid cell renames an element type and
' reclassifies that row by matching keywords against the new name. Other commands select elements
' in a 3D view, reload the form's data, or open batch-rename dialogs for types or families.
' Renames run inside a Revit transaction, and afterwards the selected grid rows are rewritten, in
' selection order, from the renamed elements.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports NewUserControlProjectGongJinag
Imports RevitLibIxreVik

''' <summary>
''' Pairs a type id with a Collection of elements; Execute fills Elems with that type's elements
''' before adding the object to ccn.TaesList.
''' </summary>
Public Class TypeAndElems
    Public TypeId As ElementId = Nothing
    Public Elems As Collection = New Collection
End Class
Public Class CheckClassNameDatas
    Implements IExternalEventHandler

    ''' <summary>
    ''' Reassigned from the active UI document at the start of every Execute; ChangeName and
    ''' ChangeFamilyName also read it, so they depend on Execute having set it.
    ''' </summary>
    Public m_doc As Document
    ''' <summary>
    ''' Read only by the "SelectElem" command, which selects these ids.
    ''' </summary>
    Public selectElems As List(Of ElementId) = New List(Of ElementId)
    Public ccn As CheckClassNameFrm
    ''' <summary>
    ''' Command name tested by Execute; a value matching no Case does nothing, since the Select has
    ''' no Case Else.
    ''' </summary>
    Public OrderStr As String = ""
    ''' <summary>
    ''' Arguments of the edited cell; "ChangeName" uses only RowHandle to find the edited data row.
    ''' </summary>
    Public e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs

    ''' <summary>
    ''' Revit calls this when the raised external event is serviced, so model changes are made here
    ''' rather than from the form's own event handlers.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        m_doc = app.ActiveUIDocument.Document
        Select Case OrderStr
            Case "ChangeName"
                ' The row's ID column holds the element id as text; CInt throws if that text is
                ' not an integer.
                Dim ElemId As ElementId = New ElementId(CInt(ccn.GridView1.GetDataRow(e.RowHandle)("ID").ToString))
                Dim et As ElementType = m_doc.GetElement(ElemId)
                Dim ElemTypeStr As String = ccn.GridView1.GetDataRow(e.RowHandle)("ElemType").ToString
                ' Removing spaces makes a name of only blanks count as empty; the cell is reset to
                ' the type's current name so the grid keeps showing the model's value.
                If Replace(ElemTypeStr, " ", "") = "" Then
                    MsgBox("构件名称不可为空", vbOKOnly, "提示")
                    ccn.GridView1.GetDataRow(e.RowHandle).Item("ElemType") = et.Name
                    Return
                End If
                ' Rejects any name containing a character from isRightName's list and restores the
                ' old name in the cell.
                If Not isRightName(ElemTypeStr) Then
                    MsgBox("构件名称不可包含（\,:,{,},[,],|,;,<,>,?,`,~）", vbOKOnly, "提示")
                    ccn.GridView1.GetDataRow(e.RowHandle).Item("ElemType") = et.Name
                    Return
                End If
                Dim strClassName As String = ""
                ' An unchanged name opens no transaction and leaves the row untouched.
                If et.Name <> ElemTypeStr Then
                    Dim aTaes As TypeAndElems = Nothing
                    Using trans As Transaction = New Transaction(m_doc, "SetEntity")
                    trans.Start()
                    Dim aElemList As List(Of ElementId) = New List(Of ElementId)
                    ' A Nothing result is handled as a name clash: the cell is reverted, and the
                    ' transaction is still committed with no rename.
                    Dim newType = ccn.ElementTypeDuplicate(m_doc, et, ElemTypeStr)
                    If newType Is Nothing Then
                        MsgBox("已经存在该名称类型！", vbOKOnly, "提示")
                        ccn.GridView1.GetDataRow(e.RowHandle).Item("ElemType") = et.Name
                    Else
                        ' Sets the new name on the edited type itself, so the keyword search below
                        ' runs against that name.
                        et.Name = ElemTypeStr
                        Dim strCheckName As String = ""
                        Dim strCheckResult As String = ""
                        Dim strKeyWord As String = ""
                        '对新的构件类名称进行检查和关键词匹配
                        For Each NameDic As Dictionary(Of String, String) In ccn.m_dicXmlKeyRule.Values
                            For Each KeyValueItem As KeyValuePair(Of String, String) In NameDic
                                Dim strKeyWordS As String() = KeyValueItem.Value.Split(New Char() {","C})
                                For Each strKeyWordItem As String In strKeyWordS
                                    Dim m_SearchText As String = ""
                                    ' For "土建" the search text is the type name alone; for "安装"
                                    ' the ALL_MODEL_TYPE_NAME value is appended. Any other
                                    ' CheckType leaves it empty, so no keyword can match.
                                    If ccn.CheckType = "土建" Then
                                        m_SearchText = et.Name
                                    ElseIf ccn.CheckType = "安装" Then
                                        m_SearchText = et.Name & et.Parameter(BuiltInParameter.ALL_MODEL_TYPE_NAME).AsString
                                    End If
                                    If strKeyWordItem <> "" AndAlso m_SearchText.Contains(strKeyWordItem) = True Then
                                        strKeyWord = strKeyWordItem
                                        strClassName = KeyValueItem.Key
                                        Exit For
                                    End If
                                Next
                                ' These checks carry the inner Exit For out through both outer
                                ' loops once a keyword is found.
                                If Not (strKeyWord = "") Then Exit For
                            Next
                            If Not (strKeyWord = "") Then Exit For
                        Next
                        ' With no match, ClassName is written as "" and the row gets imgs(1); a
                        ' match gets imgs(0).
                        If strKeyWord = "" Then
                            strCheckResult = "构件名称不满足分类要求"
                            ccn.GridView1.GetDataRow(e.RowHandle)("ResultImg") = ccn.imgs(1)
                        Else
                            strCheckResult = "构件名称满足分类要求"
                            ccn.GridView1.GetDataRow(e.RowHandle)("ResultImg") = ccn.imgs(0)
                        End If
                        ccn.GridView1.GetDataRow(e.RowHandle)("ClassName") = strClassName
                        ccn.GridView1.GetDataRow(e.RowHandle)("KeyWord") = strKeyWord
                        ccn.GridView1.GetDataRow(e.RowHandle)("CheckName") = strCheckName
                        ccn.GridView1.GetDataRow(e.RowHandle)("Result") = strCheckResult
                    End If
                    trans.Commit()
                    End Using
                    If aTaes IsNot Nothing Then
                        Dim aTypeList = RevitLibIxreVik.GetRevitElementClass.GetElementByTypeId(FuncIxreVik.PubModule.doc, aTaes.TypeId)
                        For Each ElemItem In aTypeList
                            aTaes.Elems.Add(ElemItem)
                        Next
                        ccn.TaesList.Add(aTaes)
                    End If
                End If
            Case "SelectElem"
                ' In a 3D view the ids are selected directly; otherwise a 3D view is created and
                ' made active first, then the same selection is applied.
                If m_doc.ActiveView.ViewType = ViewType.ThreeD Then
                    RevitVersionClass.SetSelectElemIds(app.ActiveUIDocument, selectElems)
                Else
                    Dim threeD As View3D = RevitClass.Create3DView(FuncIxreVik.PubModule.doc, "构件分类三维视图")
                    app.ActiveUIDocument.ActiveView = threeD
                    RevitVersionClass.SetSelectElemIds(app.ActiveUIDocument, selectElems)
                End If
            Case "ReFresh"
                ' Reload order: collect elements, choose the id list by CheckType, then rebuild
                ' the type groups before refilling the grid.
                ccn.GetAllElemCol(m_doc)
                If ccn.CheckType = "土建" Then
                    ccn.m_DataListId = NewUserControlProjectGongJinag.GetRevitData.GetRevitFamilyId(FuncIxreVik.PubModule.doc)
                Else
                    ccn.m_DataListId = ccn.GetAZElemTypes()
                End If
                ccn.LoadTaes()
                ccn.LoadDatagrid(Nothing)
            Case "BatchName"
                ChangeName(m_doc)
            ' After family renames the whole grid is reloaded, whereas BatchName only rewrites the
            ' ElemType cells of the selected rows.
            Case "BatchFamilyName"
                ChangeFamilyName(m_doc)
                ccn.LoadTaes()
                ccn.LoadDatagrid(Nothing)
        End Select
    End Sub
    ''' <summary>
    ''' Opens the batch-rename dialog for the element types on the selected grid rows, listing them
    ''' grouped by ALL_MODEL_TYPE_NAME.
    ''' </summary>
    Public Sub ChangeName(ByVal m_activeDoc As Document)
        Dim MyForm As New ChangeE
        ' The transaction starts before the dialog opens, so renames made while it is shown fall
        ' inside it and are committed in Finally.
        Dim t_CreateControl As Transaction = New Transaction(m_activeDoc, "changetypename")
        t_CreateControl.Start()
        ' A Return inside this Try still runs Finally, so the transaction is committed even when
        ' nothing was selected. After an exception it is rolled back instead.
        Try
            MyForm.m_activeDoc = m_doc
            MyForm.Text = "批量改名"
            Dim elist As List(Of Element) = New List(Of Element)
            Dim elist2 As List(Of Element) = New List(Of Element)
            ' elist2 holds one element per selected row in selection order; the loop after the
            ' dialog indexes it in step with the same selection.
            For Each Elii As Integer In ccn.GridView1.GetSelectedRows().ToList()
                Dim Eli = m_doc.GetElement(New ElementId(CInt(ccn.GridView1.GetDataRow(Elii)("ID").ToString)))
                elist2.Add(Eli)
            Next
            If elist2.Count > 0 Then
                For Each Eli In elist2
                    elist.Add(Eli)
                Next
            Else
                MsgBox("你没有选择任何可改名构件", 0, "提示")
                Return
            End If
            MyForm.list = elist
            If elist.Count = 0 Then
                MsgBox("你没有选择任何元素", 0, "提示")
                Return
            End If
            ' Groups names by parameter value, with a null value mapped to "". A name already seen
            ' is skipped only when its group key exists: rows (T1,P),(T1,P),(T2,P) give P: [T1,
            ' T2].
            Dim HostPageDic = New Dictionary(Of String, List(Of String))
            Dim HostPageDicKeyListALL = New List(Of String)
            For y = 0 To elist.Count - 1
                Dim ifcparamter = If(elist(y).Parameter(BuiltInParameter.ALL_MODEL_TYPE_NAME).AsString, "")
                If HostPageDic.ContainsKey(ifcparamter) = True Then
                    If HostPageDicKeyListALL.Contains(elist(y).Name) = False Then
                        HostPageDic(ifcparamter).Add(elist(y).Name)
                        HostPageDicKeyListALL.Add(elist(y).Name)
                    End If
                Else
                    HostPageDicKeyListALL.Add(elist(y).Name)
                    Dim ifcnamelist As New List(Of String)
                    ifcnamelist.Add(elist(y).Name)

                    HostPageDic.Add(ifcparamter, ifcnamelist)
                End If
            Next
            MyForm.GridControl1.DataSource = Nothing
            Dim dtadd As DataTable = New DataTable

            ' Dialog table: XZ starts True on every row, ChangeName starts blank, and FamilyName
            ' holds the group key.
            dtadd.Columns.Add("XZ").DataType = GetType(Boolean)
            dtadd.Columns.Add("ElemName")
            dtadd.Columns.Add("ChangeName")
            dtadd.Columns.Add("FamilyName")
            For Each childpagevalue In HostPageDic
                For i = 0 To childpagevalue.Value.Count - 1
                    Dim r As DataRow = dtadd.NewRow()
                    r("XZ") = True
                    r("ElemName") = childpagevalue.Value(i)
                    r("ChangeName") = ""
                    r("FamilyName") = childpagevalue.Key
                    dtadd.Rows.Add(r)
                Next
            Next
            MyForm.GridControl1.DataSource = dtadd
            MyForm.StartPosition = FormStartPosition.CenterScreen
            ' The dialog is owned by the process's main window and blocks until closed, so the
            ' grid update below sees the renamed elements.
            Dim mainWindowPtr As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            MyForm.ShowDialog(System.Windows.Forms.Control.FromHandle(mainWindowPtr))
            Dim m As Integer = 0
            ' The m-th selected grid row gets the name that its own element (elist2(m)) has after the dialog.
            For Each Elii As Integer In ccn.GridView1.GetSelectedRows().ToList()
                ccn.GridView1.SetRowCellValue(Elii, "ElemType", elist2(m).Name)
                m = m + 1
            Next
        Catch ex As Exception
            t_CreateControl.RollBack()
            MsgBox(ex.Message, 0, "提示")
        Finally
            ' After a rollback the status is no longer Started, so only the normal path and early
            ' Returns commit.
            If t_CreateControl.GetStatus() = TransactionStatus.Started Then t_CreateControl.Commit()
            MyForm.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Opens the batch family-rename dialog for the families of the selected rows' types, grouped
    ''' by family category name.
    ''' </summary>
    Public Sub ChangeFamilyName(ByVal m_activeDoc As Document)
        Dim MyForm As New ChangeFamilyE
        Dim t_CreateControl As Transaction = New Transaction(m_activeDoc, "changetypename")
        t_CreateControl.Start()
        Try
            MyForm.m_activeDoc = m_doc
            MyForm.Text = "批量改族名"
            Dim elist As List(Of Element) = New List(Of Element)
            ' Family names from this collection are compared with each type's FamilyName; the
            ' first family with an equal name is taken.
            Dim elist2 As IList(Of Element) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(Family)).ToElements
            Dim FamilyNameList As New List(Of String)
            For Each m_Element As Element In elist2
                FamilyNameList.Add(m_Element.Name)
            Next
            Dim Familylist As List(Of Element) = New List(Of Element)
            ' rowFamilies keeps one entry per selected row, including Nothing when no family
            ' matched, so its index stays aligned with the selection; Familylist keeps each family
            ' once.
            Dim rowFamilies As New List(Of Element)
            For Each Elii As Integer In ccn.GridView1.GetSelectedRows().ToList()
                Dim Eli = m_doc.GetElement(New ElementId(CInt(ccn.GridView1.GetDataRow(Elii)("ID").ToString)))
                Dim newElem As Element = Nothing
                For Each elemm In elist2
                    If elemm.Name.Equals(CType(Eli, ElementType).FamilyName) Then
                        newElem = CType(elemm, Family)
                        Exit For
                    End If
                Next
                rowFamilies.Add(newElem)
                If newElem Is Nothing Then Continue For
                If Not Familylist.Contains(newElem) Then Familylist.Add(newElem)
            Next
            If Familylist.Count > 0 Then
                For Each Eli In Familylist
                    elist.Add(Eli)
                Next
            Else
                MsgBox("你没有选择任何可改名构件", 0, "提示")
                Return
            End If
            MyForm.list = elist
            If elist.Count = 0 Then
                MsgBox("你没有选择任何元素", 0, "提示")
            Else
                Dim HostPageDic = New Dictionary(Of String, List(Of String))
                Dim HostPageDicKeyListALL = New List(Of String)
                For y = 0 To elist.Count - 1
                    ' Groups by the family's category name; a family whose name is already listed
                    ' is dropped from an existing group, as in ChangeName.
                    Dim ifcparamter = CType(elist(y), Family).FamilyCategory.Name
                    If HostPageDic.ContainsKey(ifcparamter) = True Then
                        If HostPageDicKeyListALL.Contains(elist(y).Name) = False Then
                            HostPageDic(ifcparamter).Add(elist(y).Name)
                            HostPageDicKeyListALL.Add(elist(y).Name)
                        End If
                    Else
                        HostPageDicKeyListALL.Add(elist(y).Name)
                        Dim ifcnamelist As New List(Of String)
                        ifcnamelist.Add(elist(y).Name)

                        HostPageDic.Add(CType(elist(y), Family).FamilyCategory.Name, ifcnamelist)
                    End If
                Next
                MyForm.GridControl1.DataSource = Nothing
                Dim dtadd As DataTable = New DataTable

                dtadd.Columns.Add("XZ").DataType = GetType(Boolean)
                dtadd.Columns.Add("ElemName")
                dtadd.Columns.Add("ChangeName")
                dtadd.Columns.Add("FamilyName")
                For Each childpagevalue In HostPageDic
                    For i = 0 To childpagevalue.Value.Count - 1
                        Dim r As DataRow = dtadd.NewRow()
                        r("XZ") = True
                        r("ElemName") = childpagevalue.Value(i)
                        r("ChangeName") = ""
                        r("FamilyName") = childpagevalue.Key
                        dtadd.Rows.Add(r)
                    Next
                Next
                MyForm.GridControl1.DataSource = dtadd
                MyForm.StartPosition = FormStartPosition.CenterScreen
                Dim mainWindowPtr As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                MyForm.ShowDialog(System.Windows.Forms.Control.FromHandle(mainWindowPtr))
                Dim m As Integer = 0
                ' The m-th selected grid row gets the name that its own family (rowFamilies(m)) has after the dialog.
                For Each row As Integer In ccn.GridView1.GetSelectedRows().ToList()
                    Dim m_group As String = Convert.ToString(ccn.GridView1.GetGroupRowValue(row))
                    ' Rows whose type matched no family are skipped, but m still advances to stay
                    ' aligned.
                    If rowFamilies(m) IsNot Nothing Then ccn.GridView1.SetRowCellValue(row, "FamilyType", rowFamilies(m).Name)
                    m = m + 1
                Next
            End If
            ' Runs on both branches, so the grid is focused and redrawn even when the dialog was
            ' not shown.
            ccn.GridView1.Focus()
            ccn.GridView1.RefreshData()
        Catch ex As Exception
            t_CreateControl.RollBack()
            MsgBox(ex.Message, 0, "提示")
        Finally
            If t_CreateControl.GetStatus() = TransactionStatus.Started Then t_CreateControl.Commit()
            MyForm.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Returns False at the first forbidden character found, so "A:B" gives False while "AB" and ""
    ''' give True.
    ''' </summary>
    Public Function isRightName(ByVal elemName As String) As Boolean
        Dim mark() As String = {"\", ":", "{", "}", "[", "]", "|", ";", "<", ">", "?", "`", "~"}
        For Each mk In mark
            If elemName.Contains(mk) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Fixed identifier that Revit asks the handler for; Execute does not use it.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "zzz"
    End Function
End Class
