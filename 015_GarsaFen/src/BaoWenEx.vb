' Runs the insulation-type commands from BaoWenForm as a Revit external event, so model changes
' happen inside Revit's API context. Before the event is raised, funName must name the command
' and, for grid edits, changeCell or PropertyChangeCell must hold the edited cell. Execute stores
' the active document and application, then dispatches by that string; an unmatched name does
' nothing. Each routine reads the selection or edited cell from the shared form, changes types
' through Decorate, GeometryClass or RevitDBOClass, and refreshes the form's grids, combo boxes
' and m_SelectTypeId.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports ComponentFunctionLib
 
Public Class BaoWenEx
    Implements IExternalEventHandler
    ''' <summary>
    ''' The form is created with the handler, and every routine reads and writes its fields and
    ''' grids, so the two share all selection state.
    ''' </summary>
    Public BaoWenForm As New BaoWenForm
    Public doc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As UIApplication
    Public changeCell As System.Windows.Forms.DataGridViewCellEventArgs
    Public PropertyChangeCell As System.Windows.Forms.DataGridViewCellEventArgs
    ''' <summary>
    ''' Empty by default, so Execute matches no case until a command name is assigned.
    ''' </summary>
    Public funName As String = ""
    ''' <summary>
    ''' The document and application fields are refreshed on every run, so routines act on whichever
    ''' document is active when the event fires.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        m_app = app.Application
        m_uiapp = app
        Select Case funName
            Case "AddType"
                AddType()
            Case "CopyType"
                CopyType()
            Case "DeleteType"
                DeleteType()
            Case "TypeGridValueChange"
                TypeGridValueChange()
            Case "PropertyGridValueChange"
                PropertyGridValueChange()
            Case "CreateZS"
                CreateZs()
        End Select
    End Sub
    Public Sub AddType()
        ' The new type becomes the selected type before the grid is rebuilt; the property panel is
        ' reread only when m_bShowProperty is set.
        Me.BaoWenForm.m_SelectTypeId = New ElementId(Decorate.AddZsType(doc, Me.BaoWenForm.m_classId).IntegerValue)
        Me.BaoWenForm.UpdateTypeGrid(Me.BaoWenForm.m_classId)
        If Me.BaoWenForm.m_bShowProperty = True Then
            Me.BaoWenForm.ReadOtherProperty()
        End If
    End Sub
    Public Sub CopyType()
        ' Cell 0 of the first selected row holds the type's integer id; this needs at least one
        ' selected row.
        Dim typeElem As Element = doc.GetElement(New ElementId(CInt(Me.BaoWenForm.TypeGrid.SelectedRows(0).Cells(0).Value)))
        If (typeElem Is Nothing) = True Then
            MsgBox("所选类型存在异常", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        Me.BaoWenForm.m_SelectTypeId = New ElementId(Decorate.CopyZsType(doc, typeElem).IntegerValue)
        Me.BaoWenForm.UpdateTypeGrid(Me.BaoWenForm.m_classId)
        If Me.BaoWenForm.m_bShowProperty = True Then
            Me.BaoWenForm.ReadOtherProperty()
        End If
    End Sub
    Public Sub DeleteType()
        ' Starts as Yes, so when no matching text notes exist the type is deleted without asking.
        Dim result As TaskDialogResult = (TaskDialogResult.Yes)
        Dim f2 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(TextNote))
        ' Text notes are matched by name against cell 1 of the selected row, which holds the type
        ' name.
        Dim elementIdColl As IEnumerable(Of Element) = f2.ToElements.Where(Function(elem) elem.Name = Me.BaoWenForm.TypeGrid.SelectedRows(0).Cells(1).Value).Select(Function(elem) elem)
        ' The row index is kept before the grid is rebuilt so a neighbouring row can be reselected
        ' afterwards.
        Dim currentrow As Integer = Me.BaoWenForm.TypeGrid.SelectedRows(0).Index
        If Not elementIdColl Is Nothing AndAlso elementIdColl.ToList.Count <> 0 Then
            result = Autodesk.Revit.UI.TaskDialog.Show("提示", "是否删除构件实例", Autodesk.Revit.UI.TaskDialogCommonButtons.Yes Or Autodesk.Revit.UI.TaskDialogCommonButtons.No)
            If result = TaskDialogResult.Yes Then
                ' Only notes that belong to a group are removed, by deleting their group;
                ' ungrouped matching notes are not deleted here.
                For Each tb As TextNote In elementIdColl
                    If Not tb.GroupId.Equals(ElementId.InvalidElementId) Then
                        GeometryClass.DeleteElement(doc, tb.GroupId, False)
                    End If
                Next
            End If

        End If
        ' Answering No cancels deletion of the type as well.
        If result = TaskDialogResult.No Then
            Return
        End If
        GeometryClass.DeleteElement(doc, Me.BaoWenForm.TypeGrid.Rows(currentrow).Cells(0).Value, False)
        Me.BaoWenForm.UpdateTypeGrid(Me.BaoWenForm.m_classId)

        Me.BaoWenForm.TypeGrid.ClearSelection()

        If Me.BaoWenForm.TypeGrid.Rows.Count > 0 Then
            ' Example: deleting row 1 of 4 leaves 3 rows, so row 1 (formerly row 2) is selected;
            ' deleting row 3 of 4 leaves 3 rows, 3 is not greater than 3, so the last row (index
            ' 2) is selected.
            If Me.BaoWenForm.TypeGrid.RowCount > currentrow Then
                Me.BaoWenForm.m_SelectTypeId = New ElementId(CInt(Me.BaoWenForm.TypeGrid.Rows(currentrow).Cells(0).Value))
                Me.BaoWenForm.TypeGrid.Rows(currentrow).Selected = True
            Else
                Me.BaoWenForm.m_SelectTypeId = New ElementId(CInt(Me.BaoWenForm.TypeGrid.Rows(Me.BaoWenForm.TypeGrid.RowCount - 1).Cells(0).Value))
                Me.BaoWenForm.TypeGrid.Rows(Me.BaoWenForm.TypeGrid.RowCount - 1).Selected = True
            End If

        End If
        ' Runs even when the grid is left empty, in which case m_SelectTypeId still holds the
        ' deleted type's id.
        Me.BaoWenForm.ReadOtherProperty()
    End Sub

    Public Sub TypeGridValueChange()
        Dim e As New ElementId(CInt(Me.BaoWenForm.TypeGrid.Rows(changeCell.RowIndex).Cells(0).Value))
        Dim s As Element = doc.GetElement(e)
        Dim newName As String = ""
        ' Static, so it survives between calls: a reverted duplicate name sets it, and the next
        ' name-column change, such as one caused by writing the old name back, is skipped once.
        Static bCancel As Boolean

        If changeCell.ColumnIndex = 1 Then
            If bCancel = True Then
                bCancel = False
                Return
            End If
            newName = Me.BaoWenForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value
            Dim para = s.Parameter(BuiltInParameter.SYMBOL_NAME_PARAM)
            If Not para Is Nothing Then
                ' The transaction is committed on every path: by Finally, including the
                ' duplicate-name Return, or explicitly when the name is empty.
                Dim t As New Transaction(doc, "Type ReName")
                t.Start()
                If newName <> "" Then
                    Try

                        ' m_TypeIdColl is keyed by type name, so Contains, Remove and Add all use
                        ' names; keeping the old name skips the duplicate check.
                        If newName <> Me.BaoWenForm.m_oldValue AndAlso Me.BaoWenForm.m_TypeIdColl.Contains(newName) = True Then
                            bCancel = True
                            MsgBox("类型名重复", MsgBoxStyle.Critical)
                            Me.BaoWenForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = s.Name
                            Return
                        Else
                            s.Name = newName

                            Me.BaoWenForm.m_TypeIdColl.Remove(Me.BaoWenForm.m_oldValue)
                            Me.BaoWenForm.m_TypeIdColl.Add(s.Id, s.Name, Nothing, Nothing)
                        End If
                    Catch ex As Exception
                        MsgBox("重命名出现异常", MsgBoxStyle.OkOnly, "提示")
                    Finally
                        t.Commit()
                    End Try
                Else
                    MsgBox("重命名不能为空", MsgBoxStyle.Critical)
                    Me.BaoWenForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = s.Name
                    t.Commit()
                    Return
                End If

            End If
            ' If the renamed type was the chosen 砼墙保温 type, the chosen name follows the rename and
            ' ComboBox1 is refilled from the Decorate.tqbwClassid types so the list shows the new
            ' name.
            If Me.BaoWenForm.m_className = "砼墙保温" Then
                If Me.BaoWenForm.m_oldValue = BaoWenForm.m_selectTQBM_ Then
                    BaoWenForm.m_selectTQBM_ = newName
                    If Me.BaoWenForm.ComboBox1.Items.Contains(Me.BaoWenForm.m_oldValue) Then

                        Me.BaoWenForm.ComboBox1.Items.Clear()
                        Dim zsIds As List(Of Element) = Nothing
                        zsIds = Decorate.GetZsType(doc, Decorate.tqbwClassid)
                        If Not zsIds Is Nothing AndAlso zsIds.Count <> 0 Then

                            For Each elem In zsIds

                                Me.BaoWenForm.ComboBox1.Items.Add(elem.Name)
                            Next
                        End If
                    End If
                    If Me.BaoWenForm.ComboBox1.Items.Count <> 0 Then
                        Me.BaoWenForm.ComboBox1.Text = newName
                    End If

                End If

            End If
            ' Same update for the chosen 砖墙保温 type, refilling ComboBox2 from the
            ' Decorate.zqbwClassid types.
            If Me.BaoWenForm.m_className = "砖墙保温" Then
                If Me.BaoWenForm.m_oldValue = BaoWenForm.m_selectZQBM_ Then
                    BaoWenForm.m_selectZQBM_ = newName
                    If Me.BaoWenForm.ComboBox2.Items.Contains(Me.BaoWenForm.m_oldValue) Then
                        Me.BaoWenForm.ComboBox2.Items.Clear()
                        Dim zsIds As List(Of Element) = Nothing
                        zsIds = Decorate.GetZsType(doc, Decorate.zqbwClassid)
                        If Not zsIds Is Nothing AndAlso zsIds.Count <> 0 Then
                            For Each elem In zsIds
                                Me.BaoWenForm.ComboBox2.Items.Add(elem.Name)
                            Next
                        End If
                    End If
                    If Me.BaoWenForm.ComboBox2.Items.Count <> 0 Then
                        Me.BaoWenForm.ComboBox2.Text = newName
                    End If

                End If

            End If
        Else
            ' For any other column, the column header text is the property name and the edited
            ' cell is its value.
            Dim ts As New Transaction(doc, "Extend Property")
            ts.Start()
            Try
                Dim name As String = Me.BaoWenForm.TypeGrid.Columns(changeCell.ColumnIndex).HeaderText
                Dim value As String = Me.BaoWenForm.TypeGrid.Rows(changeCell.RowIndex).Cells(changeCell.ColumnIndex).Value
                RevitDBOClass.SetPropertyValue(s, name, value, doc)
            Catch ex As Exception
                MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
            Finally
                ts.Commit()
            End Try
        End If
    End Sub
    Public Sub PropertyGridValueChange()

        ' PropertyGrid edits apply to the currently selected type; column 0 of the edited row
        ' holds the property name.
        Dim f_elem As Element = doc.GetElement(Me.BaoWenForm.m_SelectTypeId)
        Dim name As String = Me.BaoWenForm.PropertyGrid.Rows(PropertyChangeCell.RowIndex).Cells(0).Value
        Dim value As String = Me.BaoWenForm.PropertyGrid.Rows(PropertyChangeCell.RowIndex).Cells(PropertyChangeCell.ColumnIndex).Value
        Dim ts As New Transaction(doc, "Extend Property")
        ts.Start()
        Try
            RevitDBOClass.SetPropertyValue(f_elem, name, value, doc)
        Catch ex As Exception
            MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
        Finally
            ' Committed even after a failed update, keeping whatever changes were already made.
            ts.Commit()
        End Try
    End Sub

    Public Sub CreateZs()
        Dim checkResultList As New List(Of CheckResult)
        Dim bCheck As Boolean = False
        Dim elementList As New List(Of Element)
        ' Manual mode first requires a valid plan view and then calls Decorate.NewLines(True);
        ' ForLevels mode creates elements for the chosen levels and collects problems in
        ' checkResultList.
        If (Decorate.m_drawType = DrawType.Manual) Then
            Dim res As Boolean = Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document)
            If res = False Then
                Return
            End If
            Decorate.NewLines(True)
        ElseIf (Decorate.m_drawType = DrawType.ForLevels) Then
            bCheck = True
            elementList = Decorate.NewOutWallBW(BaoWenForm.m_selectLevels, BaoWenForm.m_bIn, checkResultList)
        End If
        ' bCheck is set only in ForLevels mode, so the 3D preview is offered only after a
        ' level-based run that created elements.
        If bCheck = True AndAlso elementList.Count <> 0 Then
            Dim result As TaskDialogResult = Autodesk.Revit.UI.TaskDialog.Show("提示：", "布置完成是否查看布置效果。", Autodesk.Revit.UI.TaskDialogCommonButtons.Yes Or Autodesk.Revit.UI.TaskDialogCommonButtons.No)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, elementList, 1)
            End If
        End If
        ' Reported problems appear in a modeless MisplacementForm owned by the Revit main window.
        If checkResultList.Count <> 0 Then
            Dim misplaceForm As New MisplacementForm
            misplaceForm.InitTreeView(m_uiapp.ActiveUIDocument, checkResultList)
            Dim handle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
            misplaceForm.Show(System.Windows.Forms.Control.FromHandle(handle))
        End If
    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' Identifies this handler to Revit.
        Return "bw"
    End Function

End Class
