' Carries out, inside a Revit external event, the edits requested from the form that manages
' roll-up types: adding, copying, deleting and renaming types, changing their roll-up height, and
' placing roll-ups. The form fills funName (and changeCell for grid edits) or isSave, then raises
' the event. Execute captures the current document and application and dispatches to one handler.
' Each type handler changes the model and then refreshes the form's type grid from its m_newlist.
' The fields are public so the form can fill them before each raise.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports ComponentFunctionLib.GeometryClass
Imports GarsaFen.Decorate
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitFloorClass

Public Class LDMQJEx
    Implements IExternalEventHandler

    ''' <summary>
    ''' Must be assigned before the event is raised; every handler reads or updates this form.
    ''' </summary>
    Public ZsForm As LDMQJForm

    Public doc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' The edited grid cell; TypeGridValueChange reads its row and column, so it has to be set
    ''' before "TypeGridValueChange" is dispatched.
    ''' </summary>
    Public changeCell As System.Windows.Forms.DataGridViewCellEventArgs
    ''' <summary>
    ''' Names the handler Execute calls; an unrecognised value does nothing.
    ''' </summary>
    Public funName As String = "" '选择加载内容

    Public isSave As Boolean = False

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        m_app = app.Application
        m_uiapp = app

        ' A pending save takes priority over funName and is cleared afterwards, so the next raise
        ' dispatches by funName again.
        If isSave = True Then
            ZsForm.SetRule()
            isSave = False
        Else
            Select Case funName
                Case "AddType"
                    AddType()
                Case "CopyType"
                    CopyType()
                Case "DeleteType"
                    DeleteType()
                Case "TypeGridValueChange"
                    TypeGridValueChange()
                Case "CreateZS"
                    CreateZs()
                Case Else
            End Select
        End If

    End Sub
    Public Sub AddType()
        Dim id As ElementId = AddZsType(doc, 10022)
        ' The new type id is added to the form's list only when either check flag is set; the grid
        ' is refreshed from that list either way.
        If ZsForm.m_check1 Or ZsForm.m_check2 Then
            Dim strid As String = id.ToString
            ZsForm.m_newlist.Add(strid)
        End If
        ZsForm.UpdateTypeGrid(ZsForm.m_newlist)
    End Sub

    Public Sub CopyType()
        Dim selectId As Integer = ZsForm.TypeGrid.SelectedRows(0).Cells(0).Value
        ' Column 0 of the first selected row holds the type's element id; if no element is found,
        ' a message is shown and nothing is copied.
        Dim elem As Element = doc.GetElement(New ElementId(CInt(ZsForm.TypeGrid.SelectedRows(0).Cells(0).Value)))
        If elem Is Nothing Then
            MsgBox("所选类型存在异常", , "提示")
            Exit Sub
        End If

        Dim id As ElementId = CopyZsType(doc, elem)
        If ZsForm.m_check1 Or ZsForm.m_check2 Then
            Dim strid As String = id.ToString
            ZsForm.m_newlist.Add(strid)
        End If
        ZsForm.UpdateTypeGrid(ZsForm.m_newlist)
    End Sub

    Public Sub DeleteType()
        ' After deleting and refreshing, the last row is selected so the grid still has a current
        ' row when any rows remain.
        DeleteElement(doc, ZsForm.TypeGrid.SelectedRows(0).Cells(0).Value, False)
        ZsForm.UpdateTypeGrid(ZsForm.m_newlist)
        ZsForm.TypeGrid.ClearSelection()
        If ZsForm.TypeGrid.RowCount <> 0 Then
            ZsForm.TypeGrid.Rows(ZsForm.TypeGrid.RowCount - 1).Selected = True
        End If

    End Sub

    Public Sub TypeGridValueChange()
        Dim sPartRegister() As String
        sPartRegister = New String() {"\", ":", "{", "}", "[", "]", "|", ";", "<", ">", "?", "`", "~"}
        Dim elemTypeId As New ElementId(CInt(ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(0).Value))
        Dim elem As Element = doc.GetElement(elemTypeId)
        Dim newname As String = ""
        ' Static, so it survives between calls and is shared by both columns: after a rejected
        ' edit writes a value back into the cell, the next call returns once and clears the flag
        ' instead of handling that write.
        Static lastFail As Boolean = False
        Select Case changeCell.ColumnIndex
            Case 1
                If lastFail Then
                    lastFail = False
                    Exit Sub
                End If
                newname = ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value
                ' Blank or all-space names restore the cell to the element's current name; names
                ' containing any listed character restore it to m_oldValue instead.
                If newname = Nothing Or Replace(newname, " ", "") = "" Then
                    MsgBox("重命名不得为空", , "提示")
                    ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = elem.Name
                    Exit Sub
                Else
                    For Each regstr As String In sPartRegister
                        If newname.Contains(regstr) Then
                            MsgBox("名称不能包含下列任一字符： \ : { } [ ] | ; < > ? ` ~ ", , "提示")
                            ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = ZsForm.m_oldValue
                            Exit Sub
                        End If
                    Next
                End If
                Dim para As Parameter = Nothing
                para = elem.Parameter(BuiltInParameter.SYMBOL_NAME_PARAM)
                Dim rvt As New Transaction(doc, "Type ReName")
                rvt.Start()
                Try
                    If newname <> elem.Name Then
                        ' The new name is looked up in the form's collection; on success the old
                        ' name's entry is removed and the new name added with the element id,
                        ' keeping the collection in step with the model.
                        If ZsForm.m_TypeIdColl.Contains(newname) Then
                            lastFail = True
                            MsgBox("类型名重复", MsgBoxStyle.Critical)
                            ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = elem.Name
                        Else
                            ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = newname
                            ZsForm.m_TypeIdColl.Remove(elem.Name)
                            elem.Name = newname
                            ZsForm.m_TypeIdColl.Add(elem.Id, newname)
                        End If
                    Else
                        ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = newname
                    End If
                Catch
                Finally
                    ' Reached whether or not renaming threw; the empty Catch swallows any
                    ' exception and the transaction commits either way.
                    rvt.Commit()
                End Try

            Case 2
                If lastFail Then
                    lastFail = False
                    Exit Sub
                End If
                ' A value that is not numeric, or is below 1, shows a message, sets lastFail and
                ' puts the old value back into the cell.
                If IsNumeric(CStr(ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(2).Value)) = False OrElse CInt(ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(2).Value) < 1 Then
                    lastFail = True
                    MsgBox("请输入正确的起卷高度", , "提示")
                    ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(2).Value = ZsForm.m_oldValue
                End If


                Dim rvt As New Transaction(doc, "Extend Property")
                rvt.Start()
                Try
                    Try
                        ' Writes whatever the cell now holds into the roll-up height parameter; a
                        ' failure shows a message but the transaction still commits.
                        SetPropertyValue(elem, "起卷高度", ZsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(changeCell.ColumnIndex).Value, doc)
                    Catch ex As Exception
                        MsgBox("修改属性出错", , "提示")
                    End Try
                Finally
                    rvt.Commit()
                End Try
        End Select

    End Sub
    Public Sub CreateZs()
        Dim elelst As New List(Of Element)
        Dim ifsingle As Boolean = False


        Dim familylist As New List(Of Element)
        ' Three placement modes: on selected slabs, by rooms through a separate dialog, or
        ' manually, which needs a plan view.
        If ZsForm.DrawType = "选板布置" Then
            m_TypeId = ZsForm.TypeID
            familylist = NewQJForFloor()
            Dim finallist As New List(Of Element)

            ' Elements that are no longer valid are dropped, so the 3D preview is offered only
            ' when at least one placed element still exists.
            For Each familyins As Element In familylist
                If familyins.IsValidObject = True Then
                    finallist.Add(familyins)
                End If
            Next
            If finallist.Count <> 0 Then
                Dim td As TaskDialogResult = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
                If td = TaskDialogResult.Yes Then
                    Part3DView(m_uidoc, m_activeDoc, finallist, 2)
                End If
            End If
        ElseIf ZsForm.DrawType = "选房间布置" Then
            Dim levels As List(Of Level) = GetFloorLevels(doc)
            ' Room placement needs floor levels to be set up first; with none, it stops with a
            ' message.
            If levels Is Nothing OrElse levels.Count = 0 Then
                MsgBox("请现在工程设置功能中进行楼层设置！", MsgBoxStyle.OkOnly, "提示：")
                Exit Sub
            End If

            Dim ZsFormautoQj As New AutoLDMQJForm
            ZsFormautoQj.Init(doc, m_app, levels)
            ZsFormautoQj.ShowDialog()

        ElseIf ZsForm.DrawType = "手动布置" Then
            ' Manual placement stops here when the plan-view check fails.
            If CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) = False Then
                Exit Sub
            End If
            m_TypeId = ZsForm.TypeID
            DecorateForm.m_className = "楼地面"
            NewLines(True)
        End If

    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' Identifier reported to Revit for this external event handler.
        Return "ldmqj"
    End Function
End Class
