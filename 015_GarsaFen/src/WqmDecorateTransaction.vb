' Applies edits from a decoration-type form to the Revit document from inside an external event
' handler. The form sets funName, and for grid edits also changeCell or PropertyChangeCell, before
' the event is raised; Revit then calls Execute, which refreshes doc and the application
' references and dispatches to the matching routine. In TypeGrid, column 0 of each row holds the
' type's element id and column 1 its name; in PropertyGrid, column 0 holds a property name. Grid
' edits open their own transactions, while adding, copying and deleting types pass the document to
' helpers in Decorate and ComponentFunctionLib. After each change the routines refresh the form so
' that its grids and m_SelectTypeId stay in step.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports System.Windows.Controls
Public Class WqmDecorateTransaction
    Implements IExternalEventHandler
    ''' <summary>
    ''' The form whose grids, selection and cached state every routine reads and updates; it must be
    ''' set before the event is raised.
    ''' </summary>
    Public ZsForm As DecorateWqmForm
    Public doc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' Arguments of the last TypeGrid cell edit; TypeGridValueChange reads its RowIndex and
    ''' ColumnIndex.
    ''' </summary>
    Public changeCell As DataGridViewCellEventArgs
    Public PropertyChangeCell As DataGridViewCellEventArgs
    ''' <summary>
    ''' Names the routine Execute runs; a value that matches no case, such as the default empty
    ''' string, makes Execute do nothing.
    ''' </summary>
    Public funName As String = ""
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' The document and application references are taken again on every call, so they always
        ' match the document active when the event runs.
        doc = app.ActiveUIDocument.Document()
        m_app = app.Application()
        m_uiapp = app
        Select Case funName
            Case "AddType"
                AddType()
            Case "CopyType"
                Me.CopyType()
            Case "DeleteType"
                Me.DeleteType()
            Case "TypeGridValueChange"
                Me.TypeGridValueChange()
            Case "PropertyGridValueChange"
                PropertyGridValueChange()
            Case "CreateZS"
                Me.CreateZs()
        End Select
    End Sub
    Public Sub AddType()

        ' The id of the new type becomes the form's selection before the grid is rebuilt for the
        ' current class.
        ZsForm.m_SelectTypeId = Decorate.AddZsType(doc, ZsForm.m_classId)
        ZsForm.UpdateTypeGrid(ZsForm.m_classId)
        If ZsForm.m_bShowProperty Then
            ZsForm.ReadOtherProperty()
        End If
    End Sub
    Public Sub CopyType()

        ' Takes the first selected row, whose column 0 holds the type's integer element id.
        Dim elem As Element = doc.GetElement(New ElementId(CInt(Me.ZsForm.TypeGrid.SelectedRows(0).Cells(0).Value)))
        If elem Is Nothing Then
            MsgBox("所选类型存在异常", , "提示")
            Exit Sub
        End If
        ZsForm.m_SelectTypeId = Decorate.CopyZsType(doc, elem)
        ZsForm.UpdateTypeGrid(ZsForm.m_classId)
        If ZsForm.m_bShowProperty Then
            ZsForm.ReadOtherProperty()
        End If
    End Sub
    Public Sub DeleteType()

        Dim collector As FilteredElementCollector
        Dim elementList As System.Collections.Generic.IEnumerable(Of Element) = Nothing
        ' The kind of instance searched for depends on the class: curtain wall panel family
        ' instances, footprint roofs, or, for any other class, text notes. Matches are found by
        ' comparing each element's Name with the selected type name in column 1.
        If ZsForm.m_classId = Decorate.jsjClassid Then
            collector = New FilteredElementCollector(doc)
            collector.OfClass(GetType(FamilyInstance))
            collector.OfCategory(BuiltInCategory.OST_CurtainWallPanels)
            elementList = collector.ToElements().Where(Function(element) element.Name = CStr(Me.ZsForm.TypeGrid.SelectedRows(0).Cells(1).Value)).Select(Function(element) element)
        ElseIf ZsForm.m_classId = Decorate.wmClassid Then
            collector = New FilteredElementCollector(doc)
            collector.OfClass(GetType(Autodesk.Revit.DB.FootPrintRoof))
            collector.OfCategory(BuiltInCategory.OST_Roofs)
            elementList = collector.ToElements().Where(Function(element) element.Name = CStr(Me.ZsForm.TypeGrid.SelectedRows(0).Cells(1).Value)).Select(Function(element) element)
        Else
            collector = New FilteredElementCollector(doc)
            collector.OfClass(GetType(Autodesk.Revit.DB.TextNote))
            elementList = collector.ToElements().Where(Function(element) element.Name = CStr(Me.ZsForm.TypeGrid.SelectedRows(0).Cells(1).Value)).Select(Function(element) element)
        End If

        ' Result stays None when no instances match, so the type is then deleted without asking.
        Dim Result As TaskDialogResult = TaskDialogResult.None
        If Not elementList Is Nothing AndAlso elementList.ToList().Count <> 0 Then
            Result = TaskDialog.Show("提示", "是否删除构件实例", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If Result = TaskDialogResult.Yes Then
                For Each ele As Element In elementList
                    ' A matching text note is not deleted itself; the element named by its GroupId
                    ' is deleted.
                    If TypeOf ele Is TextNote Then
                        If Not ele.GroupId Is Nothing Then

                            ComponentFunctionLib.GeometryClass.DeleteElement(doc, ele.GroupId, False)
                        End If

                    Else
                        ComponentFunctionLib.GeometryClass.DeleteElement(doc, ele.Id, False)
                    End If
                Next
            End If
        End If


        ' Answering No keeps both the instances and the type; answering Yes, or finding no
        ' instances, goes on to delete the type.
        If Result = TaskDialogResult.No Then
            Exit Sub
        End If
        ComponentFunctionLib.GeometryClass.DeleteElement(doc, CInt(Me.ZsForm.TypeGrid.SelectedRows(0).Cells(0).Value), False)

        ZsForm.UpdateTypeGrid(ZsForm.m_classId)
        ZsForm.TypeGrid.ClearSelection()
        ' After the rebuild, the loop checks whether the previously selected type still has a row.
        ' If nothing was selected, or the id is no longer in the grid, the selection is cleared
        ' and the property grid emptied; an empty grid skips the loop and ends up cleared too.
        Dim hasOldSelected As Boolean = False
        For i As Integer = 0 To Me.ZsForm.TypeGrid.RowCount - 1
            If ZsForm.m_SelectTypeId = Nothing Then
                ZsForm.PropertyGrid.Rows.Clear()
                Exit For
            End If
            If Me.ZsForm.TypeGrid.Rows(i).Cells(0).Value.ToString() = ZsForm.m_SelectTypeId.ToString() Then
                hasOldSelected = True
                Exit For
            End If
        Next
        If hasOldSelected = False Then
            ZsForm.m_SelectTypeId = Nothing
            ZsForm.PropertyGrid.Rows.Clear()
        End If

        ' The last row is then selected, or nothing when the grid is empty.
        If Me.ZsForm.TypeGrid.RowCount <> 0 Then
            Me.ZsForm.TypeGrid.Rows(ZsForm.TypeGrid.RowCount - 1).Selected = True
        End If

    End Sub
    Public Sub TypeGridValueChange()

        Dim elemId As ElementId = New ElementId(CInt(Me.ZsForm.TypeGrid.Rows(Me.changeCell.RowIndex).Cells(0).Value))
        Dim elem As Element = doc.GetElement(elemId)

        Dim value As String = ""
        ' Static, so it keeps its value between calls on this instance. Once set after a
        ' duplicate-name rejection, it makes the next rename call do nothing except clear it
        ' again.
        Static isForbidden As Boolean
        Dim tx As Transaction
        If Me.changeCell.ColumnIndex = 1 Then '重命名

            If isForbidden Then
                isForbidden = False
            Else
                value = CStr(Me.ZsForm.TypeGrid.Rows(Me.changeCell.RowIndex).Cells(1).Value)

                ' Comparing a String with Nothing in VB is also true for an empty string, so both
                ' empty names and names made only of spaces are refused and the old name is put
                ' back.
                If (value = Nothing) OrElse (Replace(value, " ", "") = "") Then
                    MsgBox("重命名不得为空", , "提示")
                    Me.ZsForm.TypeGrid.Rows(Me.changeCell.RowIndex).Cells(1).Value = Me.ZsForm.m_oldValue
                    Exit Sub
                End If

                Dim nameParam As Parameter = Nothing
                nameParam = elem.Parameter(BuiltInParameter.SYMBOL_NAME_PARAM)

                ' Only elements that have the type-name parameter are renamed; for other elements
                ' the edit is ignored without any message.
                If (Not nameParam Is Nothing) Then

                    Dim tran As Transaction = New Transaction(Me.doc, "Type ReName")

                    tran.Start()
                    Try
                        ' A new name already held in m_TypeIdColl is refused. Keeping the same
                        ' name skips this check and writes the name again. On success, the entry
                        ' for the old name is removed and an entry linking the element id to the
                        ' new name is added.
                        If (Not value = ZsForm.m_oldValue) AndAlso (ZsForm.m_TypeIdColl.Contains(value)) Then
                            isForbidden = True
                            MsgBox("类型名重复", MsgBoxStyle.Critical)
                            Me.ZsForm.TypeGrid.Rows(Me.changeCell.RowIndex).Cells(1).Value = Me.ZsForm.m_oldValue
                        Else
                            elem.Name = value
                            Me.ZsForm.m_TypeIdColl.Remove(Me.ZsForm.m_oldValue)
                            Me.ZsForm.m_TypeIdColl.Add(elem.Id, elem.Name)
                        End If

                    Catch ex As Exception
                        tran.RollBack()
                        MsgBox("重命名出现异常", , "提示")
                        ' The old name is put back with CellValueChanged muted, so it is not sent
                        ' as a new rename.
                        Me.ZsForm.m_bCellValueChangedMsg = False
                        Me.ZsForm.TypeGrid.Rows(Me.changeCell.RowIndex).Cells(1).Value = Me.ZsForm.m_oldValue
                        Me.ZsForm.m_bCellValueChangedMsg = True
                    Finally
                        ' The commit runs only when the rename did not throw; a failed rename is
                        ' rolled back and the old name restored in the grid.
                        If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()
                    End Try

                End If
            End If

        Else
            tx = New Transaction(Me.doc, "Extend Property")
            tx.Start()
            Dim propName As String = ""
            Try
                ' Maps the column header to the stored property name: the first header is used
                ' unchanged, and the other two map to different property names. Any other header
                ' leaves propName empty, and that empty name is passed to SetPropertyValue.
                Dim headerText As String = ZsForm.TypeGrid.Columns(Me.changeCell.ColumnIndex).HeaderText
                Select Case headerText
                    Case "描述"
                        propName = "描述"
                    Case "依附材质"
                        propName = "依附墙体材质"
                    Case "依附基层"
                        propName = "保温基层"
                End Select
                Dim propValue As String = CStr(Me.ZsForm.TypeGrid.Rows(Me.changeCell.RowIndex).Cells(Me.changeCell.ColumnIndex).Value)
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elem, propName, propValue, doc)
            Catch ex As Exception
                tx.RollBack()
                MsgBox("修改属性出错", , "提示")
                ' The stored value is put back with CellValueChanged muted, so it is not written again.
                Me.ZsForm.m_bCellValueChangedMsg = False
                Me.ZsForm.TypeGrid.Rows(Me.changeCell.RowIndex).Cells(Me.changeCell.ColumnIndex).Value = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, propName, doc)
                Me.ZsForm.m_bCellValueChangedMsg = True
            Finally
                ' The commit runs only when setting the value did not throw.
                If tx.GetStatus() = TransactionStatus.Started Then tx.Commit()
            End Try
        End If
    End Sub
    Public Sub PropertyGridValueChange()

        ' The property belongs to the type currently selected in the form, not to the row that was
        ' edited in TypeGrid.
        Dim elem As Element = doc.GetElement(Me.ZsForm.m_SelectTypeId)
        Dim propName As String = CStr(Me.ZsForm.PropertyGrid.Rows(Me.PropertyChangeCell.RowIndex).Cells(0).Value)
        Dim propValue As String = CStr(Me.ZsForm.PropertyGrid.Rows(Me.PropertyChangeCell.RowIndex).Cells(Me.PropertyChangeCell.ColumnIndex).Value)

        ' The value is checked against rules for the form's class before anything is written. A
        ' rejected value is replaced in the cell with the stored value, and no transaction is
        ' opened.
        Dim isVilid As Boolean = ComponentFunctionLib.OtherClass.InspectValue(ZsForm.m_className, propName, propValue)
        If Not isVilid Then
            ZsForm.PropertyGrid.Rows(Me.PropertyChangeCell.RowIndex).Cells(Me.PropertyChangeCell.ColumnIndex).Value = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, propName, doc)
            Exit Sub
        End If


        Dim tx As Transaction = New Transaction(Me.doc, "Extend Property")
        tx.Start()
        Try
            ' A failure here only shows a message. The transaction is still committed in Finally,
            ' and the cell keeps the text the user typed.
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elem, propName, propValue, doc)
        Catch ex As Exception
            MsgBox("修改属性出错", , "提示")
        Finally
            tx.Commit()
        End Try
    End Sub
    Public Sub CreateZs()

    End Sub

    ''' <summary>
    ''' Checks the active view first and stops if CheckViewPlan rejects it. Manual mode resets
    ''' Decorate.crs and starts line drawing; per-level mode marks the run as one that creates
    ''' rooms.
    ''' </summary>
    Public Sub DecorateWQM()
        Dim misplacement As List(Of ComponentFunctionLib.CheckResult) = New List(Of ComponentFunctionLib.CheckResult)
        Dim isCreateRoom As Boolean = False
        Dim rooms As List(Of Element) = New List(Of Element)
        If (Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document)) Then Exit Sub
        If Decorate.m_drawType = DrawType.Manual Then
            Decorate.crs = New List(Of ComponentFunctionLib.CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.ForLevels Then
            isCreateRoom = True
        End If

        Dim distinctRooms As List(Of Element) = New List(Of Element)
        ' Rooms that are no longer valid objects are dropped. If any were dropped, a warning about
        ' extra or unclosed rooms is shown.
        For Each e As Element In rooms
            If e.IsValidObject() Then distinctRooms.Add(e)
        Next
        If rooms.Count <> distinctRooms.Count Then
            MsgBox("请检查是否有多余或未闭合的房间！", , "提示")
        End If
        ' Only runs that create rooms, and that still have valid rooms, offer to show the result
        ' in a 3D view.
        If isCreateRoom AndAlso distinctRooms.Count <> 0 Then
            Dim result As TaskDialogResult = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, distinctRooms, 1)
            End If
        End If
        If misplacement.Count <> 0 Then
            Dim mfc As ComponentFunctionLib.MisplacementForm = New ComponentFunctionLib.MisplacementForm
            mfc.InitTreeView(m_uiapp.ActiveUIDocument, misplacement)
            ' Any misplacement results are listed in a modeless form owned by the main window of
            ' the current process.
            mfc.Show(System.Windows.Forms.Control.FromHandle(System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle))
        End If
    End Sub
    Function GetName() As String Implements IExternalEventHandler.GetName
        ' The name Revit reports for this external event handler.
        Return "zzz"
    End Function
End Class
