' Runs requests from the decoration form inside Revit's API context. The form fills the public
' fields, sets funName and raises an external event. Execute then dispatches either to type
' management (add, copy, delete, rename, rule storage) or to placement of decoration elements for
' the class selected on the form. Placement routines read shared Decorate settings such as draw
' type, selected type id and check results, and branch by mode: manual drawing, picking rooms,
' floors, columns, faces or points, per-level generation, or a level-and-type dialog. Room-picking
' paths usually rewrite the plan view range from a per-view property first, then create elements,
' keep only the valid ones, offer a 3D preview and list check results in a non-modal form. Manual
' building-area placement uses a DocumentChanged-then-Idling handshake to copy the type's stored
' data onto the instances found afterwards.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Linq
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitDevHelper
Imports RevitDevHelper.DevUtilityHelper
Imports RevitLibIxreVik
Imports RevitLibIxreVik.GetRevitElementClass
Imports Autodesk.Revit.UI.Events
Imports System.IO
Imports System.Reflection
''' <summary>
''' Implements IExternalEventHandler so that work requested from the modeless form runs when Revit
''' calls Execute. One instance carries state between calls through its public fields, which the
''' form must set before each request.
''' </summary>
Public Class DecorateTransaction
    Implements IExternalEventHandler
    ''' <summary>
    ''' Form that owns the type grid, the selected class id, the selected type id and the type-name
    ''' lists. Every action reads from it and refreshes it, so it must be assigned before the first
    ''' request.
    ''' </summary>
    Public ZsForm As DecorateForm
    Public m_doc As Document
    Public m_app As Application
    Public m_uiapp As UIApplication

    Public changeCell As DataGridViewCellEventArgs
    Public PropertyChangeCell As DataGridViewCellEventArgs
    ''' <summary>
    ''' Name of the action Execute runs. A value not listed in Execute's Select Case makes the call
    ''' do nothing.
    ''' </summary>
    Public funName As String = ""
    ''' <summary>
    ''' Set by DocumentChangedForSomething and read by IdlingHandler. It holds back the idle work
    ''' until the placement posted in DecorateJZMJ has changed the document.
    ''' </summary>
    Public IdleFlag As Boolean = False
    Public PropertyName As String = ""
    Public PropertyValue As String = ""
    Public PropertyElem As Element
    ''' <summary>
    ''' Caption of the edited type-grid column. The caption 类型 means a rename; any other caption is
    ''' written to the type as an extended property.
    ''' </summary>
    Public PName As String = ""
    ''' <summary>
    ''' New cell value for a non-rename edit in TypeGridValueChange.
    ''' </summary>
    Public Pvalue As String = ""
    ''' <summary>
    ''' Last edited grid row. Its Id is the Revit element id of the type, and its TypeValue already
    ''' holds the edited text when TypeGridValueChange runs.
    ''' </summary>
    Public ChangeRow As DecoratrRowClass = Nothing
    ''' <summary>
    ''' The rules that SetRule stores: rule key, rule value, keyword key, keywords. The form sets them before raising
    ''' SetRule.
    ''' </summary>
    Public RuleValues As String() = Nothing
    ''' <summary>
    ''' Refreshes the document and application references on every call, because the active document
    ''' may differ from the one used by the previous request. It then dispatches on funName.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        m_doc = app.ActiveUIDocument.Document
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
            Case "PropertyValueChange"
                PropertyValueChange()
            Case "SetRule"
                SetRule()
        End Select
    End Sub
    '保存规则
    Public Sub SetRule()
        ' Both key/value pairs are written in one transaction, so a throw on either write rolls
        ' back both and stores neither. RuleValues needs at least four entries. A missing or
        ' shorter array throws inside the Try and ends in the same rollback and message.
        Dim t As New Transaction(m_doc, "保存数据集")
        Try
            t.Start()
            ZsForm.m_data.SetPropertyValue(RuleValues(0), RuleValues(1))
            ZsForm.m_data.SetPropertyValue(RuleValues(2), RuleValues(3))
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            ' Shows the stack trace followed by the message in a single box.
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub
    Public Sub PropertyValueChange()
    End Sub
    '添加类型
    Public Sub AddType()
        ' Decorate.AddZsType creates a type for the current class, and the new id becomes the
        ' form's selected type, which the property reads below use.
        ZsForm.m_SelectTypeId = Decorate.AddZsType(m_doc, ZsForm.m_classId)
        ' Each checked option appends the id string to m_newlist once, so with both options
        ' checked the same id is appended twice. The grid is then rebuilt from the class id and
        ' that list.
        If ZsForm.m_check1 = True Then
            Dim s As String = ZsForm.m_SelectTypeId.ToString
            ZsForm.m_newlist.Add(s)
        End If
        If ZsForm.m_check2 = True Then
            Dim s As String = ZsForm.m_SelectTypeId.ToString
            ZsForm.m_newlist.Add(s)
        End If
        ZsForm.UpdateTypeGrid(ZsForm.m_classId, ZsForm.m_newlist)
        ' The basic properties of the selected type are always reloaded; the extra properties only
        ' when the form is showing them.
        ZsForm.ReadSomeProperty()
        If ZsForm.m_bShowProperty = True Then
            ZsForm.ReadOtherProperty()
        End If
    End Sub
    '复制类型
    Public Sub CopyType()
        ' The focused grid row's Id becomes an ElementId. An id that no longer resolves gives
        ' Nothing and stops with a message before anything is copied.
        Dim zsType As Element = m_doc.GetElement(New ElementId(CType(ZsForm.GridView1.GetFocusedRow, DecoratrRowClass).Id))
        If zsType Is Nothing Then
            MsgBox("所选类型存在异常", , "提示")
            Exit Sub
        End If
        ' The copy becomes the selected type and is appended to m_newlist and shown in the grid
        ' the same way as in AddType.
        ZsForm.m_SelectTypeId = Decorate.CopyZsType(m_doc, zsType)
        If ZsForm.m_check1 = True Then
            Dim s As String = ZsForm.m_SelectTypeId.ToString
            ZsForm.m_newlist.Add(s)
        End If
        If ZsForm.m_check2 = True Then
            Dim s As String = ZsForm.m_SelectTypeId.ToString
            ZsForm.m_newlist.Add(s)
        End If
        ZsForm.UpdateTypeGrid(ZsForm.m_classId, ZsForm.m_newlist)
        ZsForm.ReadSomeProperty()
        If ZsForm.m_bShowProperty = True Then
            ZsForm.ReadOtherProperty()
        End If
    End Sub
    '删除类型
    Public Sub DeleteType()
        Dim collector As FilteredElementCollector
        Dim collection As IEnumerable(Of Element) = Nothing
        ' Instances are matched by name. The focused row's TypeValue is compared with each
        ' candidate's Name, and the candidate class depends on the form's class id.
        Dim typeName = CType(ZsForm.GridView1.GetFocusedRow, DecoratrRowClass).TypeValue
        ' For the jsj class the candidates are family instances in the IOS model groups category.
        ' For the wm class they are footprint roofs in the roofs category. For every other class
        ' they are text notes.
        If ZsForm.m_classId = Decorate.jsjClassid Then
            collector = New FilteredElementCollector(m_doc).
                    OfClass(GetType(FamilyInstance)).OfCategory(CType(BuiltInCategory.OST_IOSModelGroups, BuiltInCategory))
            collection = collector.ToElements.Where(Function(element) element.Name = typeName).Select(Function(element) element)
        ElseIf ZsForm.m_classId = Decorate.wmClassid Then
            collector = New FilteredElementCollector(m_doc).
                    OfClass(GetType(FootPrintRoof)).OfCategory(CType(BuiltInCategory.OST_Roofs, BuiltInCategory))
            collection = collector.ToElements.Where(Function(element) element.Name = typeName).Select(Function(element) element)
        Else
            collector = New FilteredElementCollector(m_doc).
                    OfClass(GetType(TextNote))
            collection = collector.ToElements.Where(Function(element) element.Name = typeName).Select(Function(element) element)
        End If
        ' res starts at 0, which equals neither Yes nor No. When no instance matches, the type is
        ' therefore deleted further down without any question.
        Dim res As TaskDialogResult = 0
        ' The Where query runs lazily. ToList.Count evaluates the name filter here, and the For
        ' Each below evaluates it again.
        If collection IsNot Nothing AndAlso collection.ToList.Count <> 0 Then
            ' Asks once for all matches. Yes deletes the instances and then the type; No cancels
            ' the whole operation, including the type deletion.
            res = TaskDialog.Show("提示", "是否删除构件实例", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If res = TaskDialogResult.Yes Then
                ' For text notes in a group the containing group is deleted rather than the note.
                ' Other matches are deleted by their own id. A match is any element whose name equals
                ' the type name in the focused grid row.
                For Each e As Element In collection
                    If TypeOf (e) Is TextNote Then
                        If e.GroupId IsNot Nothing AndAlso e.GroupId <> ElementId.InvalidElementId Then
                            GeometryClass.DeleteElement(m_doc, e.GroupId, False)
                        Else
                            GeometryClass.DeleteElement(m_doc, e.Id, False)
                        End If
                    Else
                        GeometryClass.DeleteElement(m_doc, e.Id, False)
                    End If
                Next
            End If
        End If
        ' Only an explicit No stops here. After Yes the instances are gone and the type follows.
        If res = TaskDialogResult.No Then
            Exit Sub
        End If
        ' The type is removed by the focused row's id and the grid is rebuilt from m_newlist. The
        ' form's selected type id is not changed here.
        GeometryClass.DeleteElement(m_doc, CType(ZsForm.GridView1.GetFocusedRow, DecoratrRowClass).Id, False)
        ZsForm.UpdateTypeGrid(ZsForm.m_classId, ZsForm.m_newlist)
    End Sub
    '重命名
    Public Sub TypeGridValueChange()
        ' Returns when the form has not supplied the edited row.
        If ChangeRow Is Nothing Then
            Exit Sub
        End If
        Dim _id = New ElementId(ChangeRow.Id)
        Dim tempElem = m_doc.GetElement(_id)
        Dim newValue As String = ""
        ' Static keeps this flag across calls on the same handler instance. A duplicate-name
        ' rejection sets it and writes the old name back to the row. The next rename call then
        ' only clears the flag and returns without renaming.
        Static handle As Boolean
        If PName = "类型" Then
            If handle = True Then
                handle = False
                Exit Sub
            End If
            newValue = ChangeRow.TypeValue
            ' Nothing, or a name made only of spaces, is rejected and the row gets m_oldValue
            ' back. For example " a b " is checked as "ab" and passes, while "   " becomes empty
            ' and is refused. Only plain spaces are stripped before the check.
            If newValue = Nothing OrElse Replace(newValue, " ", "") = "" Then
                MsgBox("重命名不得为空",, "提示")
                ChangeRow.TypeValue = ZsForm.m_oldValue
                ZsForm.GridView1.RefreshData()
                Exit Sub
            End If
            Dim p As Parameter = Nothing
            ' Only elements that expose the type-name parameter are renamed. For any other element
            ' this branch does nothing and shows no message.
            p = tempElem.Parameter(BuiltInParameter.ALL_MODEL_TYPE_NAME)
            If p IsNot Nothing Then
                '设置名称
                Dim t As New Transaction(m_doc, "Type ReName")
                t.Start()
                Try
                    ' Keeping the old name is allowed. A different name already present in
                    ' m_TypeIdColl is refused, so two types listed for the class never share a
                    ' name.
                    If (newValue <> ZsForm.m_oldValue) AndAlso ZsForm.m_TypeIdColl.Contains(newValue) = True Then
                        handle = True
                        MsgBox("类型名重复",, "提示")
                        ChangeRow.TypeValue = ZsForm.m_oldValue
                        ZsForm.GridView1.RefreshData()
                    Else
                        ' Setting Name renames the type in the model. The lookup collection then
                        ' drops the old name and adds the element id under the new name.
                        tempElem.Name = newValue
                        ZsForm.m_TypeIdColl.Remove(ZsForm.m_oldValue)
                        ZsForm.m_TypeIdColl.Add(tempElem.Id, tempElem.Name)
                    End If
                Catch ex As Exception
                    MsgBox("重命名出现异常",, "提示")
                End Try
                ' Commit runs whether or not the rename threw. After a failure the message is
                ' shown and only changes made before the exception are kept.
                t.Commit()
            End If
        Else
            '区分扩展属性
            Dim tran As New Transaction(m_doc, "Extend Property")
            tran.Start()
            Try
                '开始遍历
                Dim classStr As String = ""
                ' Five classes prefix the column caption with the class word from this Select,
                ' e.g. an edit of column X for the tp class writes property 天棚X. For any other
                ' class classStr stays empty and the caption is used alone.
                Select Case ZsForm.m_classId
                    Case Decorate.tpClassid : classStr = "天棚"
                    Case Decorate.ldmClassid : classStr = "楼地面"
                    Case Decorate.tjxClassid : classStr = "踢脚线"
                    Case Decorate.nqmClassid : classStr = "内墙面"
                    Case Decorate.qqClassid : classStr = "墙裙"
                End Select
                ' Writes the value under that name on the type element inside the Extend Property
                ' transaction. An error shows a message and the transaction still commits.
                RevitDBOClass.SetPropertyValue(tempElem, classStr & PName, Pvalue, m_doc)
            Catch ex As Exception
                MsgBox("修改属性出错",, "提示")
            End Try
            tran.Commit()
        End If
    End Sub

    '其他属性
    Public Sub PropertyGridValueChange()
        Dim tempElem As Element = m_doc.GetElement(ZsForm.m_SelectTypeId)
        Dim newName As String = ZsForm.PropertyGrid.Rows(PropertyChangeCell.RowIndex).Cells(0).Value
        Dim newValue As String = ZsForm.PropertyGrid.Rows(PropertyChangeCell.RowIndex).Cells(PropertyChangeCell.ColumnIndex).Value
        Dim t As New Transaction(m_doc, "Extend Property")
    End Sub
    '布置
    Public Sub CreateZs()
        Decorate.m_setStyle = 1
        ' Dispatches on the form's class id after setting Decorate.m_setStyle to 1. The lczs and
        ' lbw classes share one routine, and a class id not listed does nothing.
        Select Case ZsForm.m_classId
            Case Decorate.tpClassid
                DecorateTP()
            Case Decorate.ldmClassid
                DecorateLDM()
            Case Decorate.tjxClassid
                DecorateTJX()
            Case Decorate.nqmClassid
                DecorateNQM()
            Case Decorate.qqClassid
                DecorateQQ()
            Case Decorate.wqmClassid
                DecorateWQM()
            Case Decorate.dlzmClassid
                DecorateZM()
            Case Decorate.zbwClassid
                DecorateZBW()
            Case Decorate.wmClassid
                DecorateWM()
            Case Decorate.lczsClassid, Decorate.lbwClassid
                DecorateLCZS()
            Case Decorate.wqfsClassid
                DecorateWQFS()
            Case Decorate.jzmjClassid
                DecorateJZMJ()
            Case Decorate.jsjClassid
                DecorateJSJ()
            Case Decorate.dtjbClassid
                DecorateDTJB()
            Case Decorate.wmqjClassid
                DecorateWMQJ()
        End Select
    End Sub
    ''' <summary>
    ''' Places wmqj elements in one of three modes. newFace marks the modes that return elements
    ''' here and may offer the 3D preview. Manual drawing hands control to Decorate.NewLines and
    ''' returns no elements to this method.
    ''' </summary>
    Public Sub DecorateWMQJ()
        Dim newFace = False
        Dim newElems As New List(Of Element)
        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            ' Manual mode resets the shared check-result list before line drawing starts, so
            ' results from an earlier run are not reported again.
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.PickRoom Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If

            Dim activeView As ViewPlan = CType(m_doc.ActiveView, ViewPlan)
            ' 门窗范围 holds four integer millimetre offsets separated by semicolons: top clip, cut
            ' plane, view depth and bottom clip, all from the view's own level. For example
            ' "3000;1200;0;-300" gives about 9.843, 3.937, 0 and -0.984 feet after dividing by
            ' 304.8 mm per foot. An empty value leaves the view range untouched.
            Dim sRange As String = RevitDBOClass.GetPropertyValue(activeView, "门窗范围", m_doc)
            If sRange <> "" Then
                Dim tran As New Transaction(m_doc, "SetView")
                tran.Start()
                ' A non-numeric field or a value with fewer than four fields raises an exception
                ' at these conversions.
                Dim t_topOff As Integer = CInt(sRange.Split(";")(0))
                Dim t_botOff As Integer = CInt(sRange.Split(";")(1))
                Dim c_topOff As Integer = CInt(sRange.Split(";")(2))
                Dim c_botOff As Integer = CInt(sRange.Split(";")(3))
                Dim vRange As PlanViewRange = (activeView.GetViewRange)
                ' All four planes are tied to the view's generating level, so the offsets are
                ' relative to it whatever level each plane used before.
                vRange.SetLevelId(PlanViewPlane.TopClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.TopClipPlane, t_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.CutPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.CutPlane, t_botOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.ViewDepthPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.ViewDepthPlane, c_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.BottomClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.BottomClipPlane, c_botOff / 304.8)
                ' The new range is committed in its own SetView transaction before any picking
                ' begins.
                activeView.SetViewRange(vRange)
                tran.Commit()
            End If
            newFace = True
            ' The form is minimized while the user works in the model and restored once picking
            ' returns.
            ZsForm.WindowState = FormWindowState.Minimized

            newElems = Decorate.NewWMQJForRoom("")

            ZsForm.WindowState = FormWindowState.Normal
            ' The plan view is checked again after picking. If the check fails, the method ends
            ' before the validity filter and the preview.
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
        ElseIf Decorate.m_drawType = DrawType.PickFloor Then
            ' Floor picking skips the view-range step and passes the class name 屋面装饰 to
            ' NewQJForWM.
            newFace = True
            ZsForm.WindowState = FormWindowState.Minimized
            newElems = Decorate.NewQJForWM("屋面装饰")
            ZsForm.WindowState = FormWindowState.Normal
        End If
        ' Elements can already be deleted by the time creation returns, so only still-valid ones
        ' are kept. A shorter kept list triggers the warning about extra or unclosed rooms, e.g. 5
        ' returned and 4 valid gives the warning and then a preview of the 4.
        Dim nnew = New List(Of Element)
        For Each e As Element In newElems
            If e.IsValidObject Then
                nnew.Add(e)
            End If
        Next
        If newElems.Count <> nnew.Count Then
            MsgBox("请检查是否有多余或未闭合的房间！",, "提示")
        End If
        ' The preview is offered only for modes that set newFace, and only when something valid
        ' remains. The last Part3DView argument is 2 here, as in DecorateWM, DecorateLDM and
        ' DecorateTP, and 1 in the other routines.
        If newFace = True AndAlso nnew.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, nnew, 2)
            End If
        End If
    End Sub
    '吊顶机构
    Public Sub DecorateDTJB()
        ' crs1 collects this run's check results for the error form. Unlike most routines, the
        ' plan-view check here comes before every mode.
        Dim crs1 As New List(Of CheckResult)
        Dim newFace = False
        Dim newElems As New List(Of Element)
        If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
            Exit Sub
        End If
        If Decorate.m_drawType = DrawType.Manual Then
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.PickRoom Then
            Dim activeView As ViewPlan = CType(m_doc.ActiveView, ViewPlan)
            Dim sRange As String = RevitDBOClass.GetPropertyValue(activeView, "门窗范围", m_doc)
            If sRange <> "" Then
                Dim tran As New Transaction(m_doc, "SetView")
                tran.Start()
                Dim t_topOff As Integer = CInt(sRange.Split(";")(0))
                Dim t_botOff As Integer = CInt(sRange.Split(";")(1))
                Dim c_topOff As Integer = CInt(sRange.Split(";")(2))
                Dim c_botOff As Integer = CInt(sRange.Split(";")(3))
                Dim vRange As PlanViewRange = (activeView.GetViewRange)
                vRange.SetLevelId(PlanViewPlane.TopClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.TopClipPlane, t_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.CutPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.CutPlane, t_botOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.ViewDepthPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.ViewDepthPlane, c_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.BottomClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.BottomClipPlane, c_botOff / 304.8)
                activeView.SetViewRange(vRange)
                tran.Commit()
            End If
            newFace = True
            ZsForm.WindowState = FormWindowState.Minimized
            ' An empty room selection returns at once, so neither the preview nor the error form
            ' appears.
            Dim selectRoom = Decorate.SelectRooms()
            ZsForm.WindowState = FormWindowState.Normal
            If selectRoom.Count = 0 Then
                Return
            End If
            newElems = Decorate.NewDecorateElemForRoom(selectRoom, crs1)

            ' InspectRepeat runs over the new elements in its own checkReport transaction.
            ' Whatever Decorate.crs holds afterwards is appended to this run's results.
            Dim tran1 = New Transaction(m_uiapp.ActiveUIDocument.Document, "checkReport")
            tran1.Start()
            Decorate.InspectRepeat(newElems, False)
            tran1.Commit()
            If Decorate.crs.Count <> 0 Then
                crs1.AddRange(Decorate.crs)
            End If
        ElseIf Decorate.m_drawType = DrawType.ForLevels Then
            newFace = True
            ' Per-level mode uses the levels chosen on the form and reports no check results into
            ' crs1.
            newElems = Decorate.NewDTJBForLevel(ZsForm.m_selectLevels)
        End If
        Dim nnew = New List(Of Element)
        For Each e As Element In newElems
            If e.IsValidObject Then
                nnew.Add(e)
            End If
        Next
        If newFace = True AndAlso nnew.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, nnew, 1)
            End If
        End If
        '错误表单
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub
    ''' <summary>
    ''' Supports only manual drawing and per-level generation, where NewJSJ fills crs1 with its
    ''' problems. Unlike the room routines, the returned elements go to the preview without an
    ''' IsValidObject filter.
    ''' </summary>
    Public Sub DecorateJSJ()
        Dim crs1 As New List(Of CheckResult)
        Dim newFace = False
        Dim newElems As New List(Of Element)
        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.ForLevels Then
            newFace = True
            newElems = Decorate.NewJSJ(ZsForm.m_selectLevels, crs1)
        End If
        If newFace = True AndAlso newElems.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newElems, 1)
            End If
        End If
        '错误表单
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub
    '建筑面积
    Public Sub DecorateJZMJ()
        ' Manual mode lets Revit's own placement tool place the selected type. Per-level mode
        ' builds area lines for the chosen levels and reports problems into crs1.
        Dim crs1 As New List(Of CheckResult)
        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            ' m_TypeId must resolve to an ElementType. PostRequestForElementTypePlacement only
            ' queues the placement, which starts after this handler returns.
            Dim t = CType(m_uiapp.ActiveUIDocument.Document.GetElement(Decorate.m_TypeId), ElementType)
            m_uiapp.ActiveUIDocument.PostRequestForElementTypePlacement(t)
        ElseIf Decorate.m_drawType = DrawType.ForLevels Then
            Decorate.NewBuildingAreaLines(ZsForm.m_selectLevels, crs1)
        End If
        ' Arms the handshake for the queued placement. The flag is cleared so an earlier change
        ' cannot trigger it. Each handler is removed before it is added, so repeated runs never
        ' subscribe it twice; removing a handler that is not attached does nothing.
        If Decorate.m_drawType = DrawType.Manual Then
            IdleFlag = False
            RemoveHandler m_uiapp.Idling, AddressOf IdlingHandler
            RemoveHandler m_uiapp.Application.DocumentChanged, AddressOf DocumentChangedForSomething
            AddHandler m_uiapp.Idling, AddressOf IdlingHandler
            AddHandler m_uiapp.Application.DocumentChanged, AddressOf DocumentChangedForSomething
        End If
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub
    ''' <summary>
    ''' Runs on Revit's idle ticks. While IdleFlag is False it returns and stays subscribed. Once a
    ''' document change has set the flag, it copies the placement type's extensible-storage entity
    ''' onto the elements found for that type and then unsubscribes, so the copy runs once per armed
    ''' placement.
    ''' </summary>
    Public Sub IdlingHandler(ByVal sender As Object, ByVal args As Autodesk.Revit.UI.Events.IdlingEventArgs)
        Dim uiapp = CType(sender, UIApplication)
        If IdleFlag = False Then
            Exit Sub
        End If
        ' The type's entity is read once and the same Entity is applied to every element that
        ' GetElementByType returns for the type.
        Dim newElems = GetRevitElementClass.GetElementByType(uiapp.ActiveUIDocument.Document, CType(uiapp.ActiveUIDocument.Document.GetElement(Decorate.m_TypeId), ElementType))
        If newElems IsNot Nothing AndAlso newElems.Count <> 0 Then
            Dim e1 As Entity = RevitDBOClass.GetPropertyEntity(uiapp.ActiveUIDocument.Document.GetElement(Decorate.m_TypeId))
            For i As Integer = 0 To newElems.Count - 1
                ' Each element gets its own transaction. ClearProperty runs before SetEntity, so
                ' the element ends up holding the type's entity. Errors are swallowed and Finally
                ' commits, so one failing element does not stop the others.
                Dim t As New Transaction(uiapp.ActiveUIDocument.Document, "SetProperty")
                Try
                    t.Start()
                    RevitDBOClass.ClearProperty(newElems(i))
                    newElems(i).SetEntity(e1)
                Catch ex As Exception

                Finally
                    t.Commit()
                End Try
            Next
        End If
        ' Unsubscribing happens only on the run where the flag was set, which ends the handshake.
        RemoveHandler uiapp.Idling, AddressOf IdlingHandler
    End Sub
    ''' <summary>
    ''' Fires on the first document change after arming, normally the queued placement. It flags the
    ''' idle work and unsubscribes, so later changes do not set the flag again.
    ''' </summary>
    Public Sub DocumentChangedForSomething(ByVal sender As Object, ByVal e As Autodesk.Revit.DB.Events.DocumentChangedEventArgs)
        '修改Idle标记符
        IdleFlag = True
        RemoveHandler m_uiapp.Application.DocumentChanged, AddressOf DocumentChangedForSomething
    End Sub
    '外墙饰面
    Public Sub DecorateWQFS()
        ' Same flow as DecorateJSJ for the wqfs class: NewOutWallFS creates the per-level elements
        ' and fills crs1.
        Dim crs1 As New List(Of CheckResult)
        Dim newFace = False
        Dim newElems As New List(Of Element)
        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.ForLevels Then
            newFace = True
            newElems = Decorate.NewOutWallFS(ZsForm.m_selectLevels, crs1)
        End If
        If newFace = True AndAlso newElems.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newElems, 1)
            End If
        End If
        '错误表单
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub
    ''' <summary>
    ''' Shared by the lczs and lbw classes. Only manual drawing does anything; any other draw type
    ''' returns after the plan-view check.
    ''' </summary>
    Public Sub DecorateLCZS()
        If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
            Exit Sub
        End If
        If Decorate.m_drawType = DrawType.Manual Then
            '手工绘制
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        End If
    End Sub
    ''' <summary>
    ''' Roof placement for the wm class. Manual drawing calls NewLines with False, where every other
    ''' routine passes True. Room and floor picking create roofs through Decorate. Point picking
    ''' builds a footprint roof from the closed region around each picked point.
    ''' </summary>
    Public Sub DecorateWM()
        Dim newFace = False
        Dim newElems As New List(Of Element)
        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(False)
        ElseIf Decorate.m_drawType = DrawType.PickFloor OrElse Decorate.m_drawType = DrawType.PickRoom Then
            newFace = True
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Dim activeView As ViewPlan = CType(m_doc.ActiveView, ViewPlan)
            Dim sRange As String = RevitDBOClass.GetPropertyValue(activeView, "门窗范围", m_doc)
            If sRange <> "" Then
                Dim tran As New Transaction(m_doc, "SetView")
                tran.Start()
                Dim t_topOff As Integer = CInt(sRange.Split(";")(0))
                Dim t_botOff As Integer = CInt(sRange.Split(";")(1))
                Dim c_topOff As Integer = CInt(sRange.Split(";")(2))
                Dim c_botOff As Integer = CInt(sRange.Split(";")(3))
                Dim vRange As PlanViewRange = (activeView.GetViewRange)
                vRange.SetLevelId(PlanViewPlane.TopClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.TopClipPlane, t_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.CutPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.CutPlane, t_botOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.ViewDepthPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.ViewDepthPlane, c_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.BottomClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.BottomClipPlane, c_botOff / 304.8)
                activeView.SetViewRange(vRange)
                tran.Commit()
            End If

            ' The transactions made while rooms or floors are picked run inside a
            ' TransactionGroup, which is committed after the form is restored.
            Dim tnzb = New TransactionGroup(Decorate.m_activeDoc, "New Decorate")
            tnzb.Start()

            ZsForm.WindowState = FormWindowState.Minimized
            ' For room picking the view is checked once more before NewRoofForRoom. If that check
            ' fails, newElems stays empty and nothing is created.
            If Decorate.m_drawType = DrawType.PickRoom Then
                If Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                    newElems = Decorate.NewRoofForRoom()
                End If
            ElseIf Decorate.m_drawType = DrawType.PickFloor Then
                newElems = Decorate.NewRoofForFloor()
            End If

            ZsForm.WindowState = FormWindowState.Normal
            tnzb.Commit()

        ElseIf Decorate.m_drawType = DrawType.PickPoint_AutoFloor Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            ' Point mode works on the active view's level. Its boundary set is the walls of the
            ' five listed class names plus the floors on that level.
            Dim currentLevel = m_doc.ActiveView.GenLevel
            Dim pts As New Collection
            Dim categorys As String() = {"砌体内墙", "砌体外墙", "砼外墙", "砼内墙", "栏板"}

            ' m_TypeId must be a RoofType. Every footprint roof this loop creates uses it.
            Dim roof = CType(m_doc.GetElement(Decorate.m_TypeId), RoofType)
            ' One iteration per picked point. Any exception ends the loop, including the one
            ' PickPoint raises when the user cancels, and this is the only way out.
            Do
                Dim pt As XYZ = XYZ.Zero
                Try
                    pt = m_uiapp.ActiveUIDocument.Selection.PickPoint()
                    ' The point is dropped to the level elevation. pt1 holds its plan position in
                    ' millimetres, the unit all CadLib data below uses; e.g. X = 10 ft gives 3048
                    ' mm.
                    pt = New XYZ(pt.X, pt.Y, m_doc.ActiveView.GenLevel.Elevation)
                    Dim pt1 As New CadLib.PointDouble(pt.X * 304.8, pt.Y * 304.8)
                    pts.Add(pt)

                    Dim walls = New List(Of CustomCurveData)
                    ' Wall curves and block data are rebuilt for every pick, so walls added
                    ' between picks are included.
                    walls = GeometryClass.GetAllCurves(m_doc, currentLevel, categorys)
                    Dim pa As String = Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location) & "\Data\" & "Default\"
                    Dim cd As New CadLib.CadCore
                    Dim frmno As Integer = cd.GetRealFno(1, 99)
                    Dim gbd As New GraphicsMathLib.GraphicsBlockDataClass
                    ' Each straight or arc wall curve is drawn into the block data in millimetres
                    ' along with its host wall's width. Other curve types are skipped. For arcs,
                    ' TransAngle fills the start and end angles dB and dE.
                    For Each w As CustomCurveData In walls
                        If TypeOf (w.Curve) Is Line Then
                            Dim line = CType(w.Curve, Line)
                            Dim p1 = New CadLib.PointDouble(line.GetEndPoint(0).X * 304.8, line.GetEndPoint(0).Y * 304.8)
                            Dim p2 = New CadLib.PointDouble(line.GetEndPoint(1).X * 304.8, line.GetEndPoint(1).Y * 304.8)
                            gbd.DrawLine(p1, p2, CInt(w.HostElemId.IntegerValue * 10), CType(m_doc.GetElement(w.HostElemId), Wall).Width * 304.8)
                        ElseIf TypeOf (w.Curve) Is Arc Then
                            Dim arc = CType(w.Curve, Arc)
                            Dim arc1 = CType(arc, Arc)
                            Dim p2 = New CadLib.PointDouble(arc1.Center.X * 304.8, arc1.Center.Y * 304.8)
                            Dim dB As Double = 0
                            Dim dE As Double = 90
                            RevitCXConversionLib.TransformGraphy.TransAngle(arc1, dB, dE)
                            gbd.DrawArc(p2, arc1.Radius * 304.8, dB, dE, CInt(w.HostElemId.IntegerValue * 10), CType(m_doc.GetElement(w.HostElemId), Wall).Width * 304.8)
                        End If
                    Next

                    Dim paths As IList(Of Element)
                    ' Floors on the current level are drawn into the same block data under their
                    ' own ids, so floor edges can also close a region.
                    paths = New FilteredElementCollector(m_doc).OfCategory(BuiltInCategory.OST_Floors).ToElements
                    If paths IsNot Nothing OrElse paths.Count > 0 Then
                        For Each p As Element In paths
                            If p.LevelId.IntegerValue = currentLevel.Id.IntegerValue Then
                                Dim c = CType(p.Location, LocationCurve).Curve
                                If TypeOf (c) Is Line Then
                                    Dim line = CType(c, Line)
                                    Dim p1 = New CadLib.PointDouble(line.GetEndPoint(0).X * 304.8, line.GetEndPoint(0).Y * 304.8)
                                    Dim p2 = New CadLib.PointDouble(line.GetEndPoint(1).X * 304.8, line.GetEndPoint(1).Y * 304.8)
                                    gbd.DrawLine(p1, p2, p.Id.IntegerValue)
                                ElseIf TypeOf (c) Is Arc Then
                                    Dim arc = CType(c, Arc)
                                    Dim arc1 = CType(arc, Arc)
                                    Dim p2 = New CadLib.PointDouble(arc1.Center.X * 304.8, arc1.Center.Y * 304.8)
                                    Dim dB As Double = 0
                                    Dim dE As Double = 90
                                    RevitCXConversionLib.TransformGraphy.TransAngle(arc1, dB, dE)
                                    gbd.DrawArc(p2, arc1.Radius * 304.8, dB, dE, p.Id.IntegerValue)
                                End If
                            End If
                        Next
                    End If

                    Dim CloseClass = New GraphicsMathLib.CloseClassNew
                    Dim ClosedList As Collection = Nothing
                    Dim OuterElemList As Collection = Nothing
                    Dim returnvalue As Double = 0
                    Dim ClosedArray As Collection() = Nothing
                    ' GetAllClose finds the closed regions in the drawn data. If there are none,
                    ' the user is told no closed area formed and can pick again.
                    CloseClass.SetData(gbd.Tkeylist, gbd.BlockInfoDic)
                    CloseClass.GetAllClose(ClosedArray)
                    If ClosedArray IsNot Nothing AndAlso ClosedArray.Count > 0 Then
                        ' Up to ten growing search windows are tried around pt1, with 3000 × i
                        ' passed to GetMbr: 3000, 6000 and so on up to 30000 mm. A window with no
                        ' objects, or with no closed area around the point, moves on to the next
                        ' size. The first window that yields an area ends the search.
                        For i = 1 To 10
                            Dim mbrv As New CadLib.MBRVar
                            GeometryClass.GetMbr(pt1, 3000 * i, mbrv)
                            Dim pari As Integer() = Nothing
                            If gbd.GetLayerObj(mbrv.XMin, mbrv.YMin, mbrv.XMax, mbrv.YMax, pari) = False Then
                                Continue For
                            End If
                            If pari Is Nothing OrElse pari.Length = 0 Then
                                Continue For
                            End If
                            Dim fid As Integer = 0
                            ' GetOrderLine chooses fid from the objects found in the window, and
                            ' GetCloseAreaByPt traces the closed loop around pt1 starting from it.
                            GeometryClass.GetOrderLine(gbd, pt1, pari, returnvalue, fid)
                            CloseClass.GetCloseAreaByPt(fid, pt1, ClosedList, OuterElemList)
                            If ClosedList Is Nothing OrElse ClosedList.Count = 0 Then
                                Continue For
                            End If
                            Dim outfid As Integer() = Nothing
                            GeometryClass.GetOutfid(ClosedArray, outfid)
                            ' The closed loop is turned into the roof footprint curves on the
                            ' current level.
                            Dim cur As CurveArray = GeometryClass.CreateOutMidBoard1Ca(m_uiapp, m_doc, cd, CloseClass, ClosedList, outfid, currentLevel)
                            Dim ElementList = New List(Of Element)
                            ' A 10 mm solid extruded upward from the footprint serves only to find
                            ' existing 屋面装饰 elements in the current level's box that it
                            ' intersects.
                            Dim solidf As Solid = GeometryClass.CreateSolidFormCurveArr(FuncIxreVik.PubModule.doc, cur, 10 / 304.8, New XYZ(0, 0, 1))
                            If Not solidf Is Nothing Then
                                Dim h As ICollection(Of ElementId) = GetLevelBoxElementIdByClassName(m_doc, "屋面装饰", currentLevel)
                                Dim d As IList(Of Element) = Nothing
                                RevitIntersectClass.GetElementByInteserct(m_doc, solidf, d, h)
                                If d.Count <> 0 Then
                                    For Each de In d
                                        Dim so = GeometryClass.GetSolidFromInstance(m_doc, de)
                                        If so Is Nothing OrElse so.Count = 0 Then
                                            Continue For
                                        End If
                                        Dim solid As Solid = GeometryClass.GetSolidFromInstance(FuncIxreVik.PubModule.doc, de)(0)
                                        Dim newSolid As Solid = Nothing
                                        Try
                                            newSolid = BooleanOperationsUtils.ExecuteBooleanOperation(solid, solidf, BooleanOperationsType.Intersect)
                                        Catch ex As Exception
                                            Continue For
                                        End Try
                                        ' An existing element counts as covered when the overlap
                                        ' is more than a third of its own volume. A 9 m³ roof
                                        ' overlapping by 4 m³ is listed; one overlapping by 2 m³
                                        ' is not. Elements with no solid, or whose Boolean
                                        ' intersection throws, are ignored.
                                        If newSolid.Volume > solid.Volume / 3 Then
                                            ElementList.Add(de)
                                        End If
                                    Next
                                End If
                            End If
                            If ElementList.Count > 0 Then
                                ' If covered elements exist, the user must confirm the overwrite.
                                ' Declining ends this pick without creating anything.
                                If MsgBox("该位置已布置屋面装饰，是否覆盖已布置屋面装饰？", MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then
                                    Exit For
                                End If
                            End If
                            ' A footprint needs at least three curves; with fewer, this pick
                            ' stops.
                            If cur Is Nothing OrElse cur.Size < 3 Then
                                Exit For
                            End If

                            Dim arrMd As New ModelCurveArray
                            Dim tr As New Transaction(m_doc, "newRoof")
                            tr.Start()
                            Try
                                ' The new roof and the deletion of covered elements share one
                                ' transaction, so an overwrite happens completely or not at all.
                                ' The footprint location parameter of the new roof is set to 0.
                                Dim nr As FootPrintRoof = m_doc.Create.NewFootPrintRoof(cur, currentLevel, roof, arrMd)
                                If Not nr Is Nothing Then
                                    nr.Parameter(BuiltInParameter.ROOF_FOOTPRINT_LOCATION_PARAM).Set(0)
                                End If
                                For Each e As Element In ElementList
                                    m_doc.Delete(e.Id)
                                Next
                                tr.Commit()
                            Catch
                                If tr.GetStatus() = TransactionStatus.Started Then
                                    tr.RollBack()
                                End If
                                cd.Cancel()
                                Throw
                            End Try
                            Exit For
                        Next
                        ' Cancels the CadCore session after the window search, whether or not a
                        ' roof was made.
                        cd.Cancel()

                    Else
                        MsgBox("该区域未形成闭合区间！",, "提示")
                    End If
                    pts.Clear()
                Catch ex As Exception

                    Exit Do
                End Try
            Loop
        End If
        ' Roofs made by point picking are not added to newElems, so this filter and the preview
        ' cover only room or floor results.
        Dim nnew = New List(Of Element)
        For Each e As Element In newElems
            If e.IsValidObject Then
                nnew.Add(e)
            End If
        Next
        If newElems.Count <> nnew.Count Then
            MsgBox("请检查是否有多余或未闭合的房间！",, "提示")
        End If
        If newFace = True AndAlso nnew.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, nnew, 2)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Manual drawing or column picking. Column picking uses NewZMForColumn, the same creator
    ''' DecorateZM uses, and previews the result without a validity filter.
    ''' </summary>
    Public Sub DecorateZBW()
        Dim newFace = False
        Dim newElems As New List(Of Element)

        If Decorate.m_drawType = DrawType.Manual Then
            '手工绘制
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.PickColumn Then
            newFace = True
            ZsForm.WindowState = FormWindowState.Minimized

            newElems = Decorate.NewZMForColumn()

            ZsForm.WindowState = FormWindowState.Normal
        End If
        If newFace = True AndAlso newElems.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newElems, 1)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same flow as DecorateZBW, run for the dlzm class.
    ''' </summary>
    Public Sub DecorateZM()
        Dim newFace = False
        Dim newElems As New List(Of Element)

        If Decorate.m_drawType = DrawType.Manual Then
            '手工绘制
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.PickColumn Then
            newFace = True
            ZsForm.WindowState = FormWindowState.Minimized
            newElems = Decorate.NewZMForColumn()
            ZsForm.WindowState = FormWindowState.Normal
        End If
        If newFace = True AndAlso newElems.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newElems, 1)
            End If
        End If

    End Sub

    '外墙面砖
    Public Sub DecorateWQM()
        ' Manual drawing, or a dialog that picks levels and types and then calls NewWQM, which
        ' fills crs1.
        Dim crs1 As New List(Of CheckResult)
        Dim newFace = False
        Dim newElems As New List(Of Element)

        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.ForLevelAndType Then
            ' The level-and-type mode needs the project's floor levels. With none, the user is
            ' told to set up floors first and nothing is placed.
            Dim allLevels = RevitFloorClass.GetFloorLevels(m_doc)
            If allLevels Is Nothing OrElse allLevels.Count = 0 Then
                MsgBox("请现在工程设置功能中进行楼层设置！",, "提示：")
                Exit Sub
            End If
            Dim form = New AutoWqmForm
            form.Init(m_doc, m_app, allLevels)
            ' AutoWqmForm supplies the chosen levels and types. Any result other than OK ends the
            ' method with nothing placed.
            Dim dr = form.ShowDialog()
            If dr = System.Windows.Forms.DialogResult.OK Then
                newFace = True
                newElems = Decorate.NewWQM(form.m_selectLevels, form.m_types, crs1)
            Else
                Exit Sub
            End If
        End If
        Dim nnew = New List(Of Element)
        For Each e As Element In newElems
            If e.IsValidObject Then
                nnew.Add(e)
            End If
        Next
        If newFace = True AndAlso nnew.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, nnew, 1)
            End If
        End If
        '错误表单
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub

    '墙裙
    Public Sub DecorateQQ()
        ' Modes for the qq class: manual drawing, room picking with the 门窗范围 view-range step, or
        ' the level-and-type dialog.
        Dim crs1 As New List(Of CheckResult)
        Dim newFace = False
        Dim newElems As New List(Of Element)

        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.PickRoom Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Dim activeView As ViewPlan = CType(m_doc.ActiveView, ViewPlan)
            Dim sRange As String = RevitDBOClass.GetPropertyValue(activeView, "门窗范围", m_doc)
            If sRange <> "" Then
                Dim tran As New Transaction(m_doc, "SetView")
                tran.Start()
                Dim t_topOff As Integer = CInt(sRange.Split(";")(0))
                Dim t_botOff As Integer = CInt(sRange.Split(";")(1))
                Dim c_topOff As Integer = CInt(sRange.Split(";")(2))
                Dim c_botOff As Integer = CInt(sRange.Split(";")(3))
                Dim vRange As PlanViewRange = (activeView.GetViewRange)
                vRange.SetLevelId(PlanViewPlane.TopClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.TopClipPlane, t_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.CutPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.CutPlane, t_botOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.ViewDepthPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.ViewDepthPlane, c_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.BottomClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.BottomClipPlane, c_botOff / 304.8)
                activeView.SetViewRange(vRange)
                tran.Commit()
            End If
            newFace = True
            ZsForm.WindowState = FormWindowState.Minimized
            Dim selectRoom = Decorate.SelectRooms()
            ZsForm.WindowState = FormWindowState.Normal
            ' The picked rooms go to NewDecorateElemForRoom, which adds its problems to crs1. An
            ' empty selection reaches it as well.
            newElems = Decorate.NewDecorateElemForRoom(selectRoom, crs1)
        ElseIf Decorate.m_drawType = DrawType.ForLevelAndType Then
            ' The dialog receives every type in the grid, resolved from each row's id, and places
            ' the elements itself. Its resultList is shown in a separate MisplacementForm, and
            ' newElems stays empty, so no preview follows.
            Dim form As New AutoDecorateForm
            form.m_zsType = "墙裙"
            Dim types As New List(Of Element)
            ' GridControl1.DataSource must be a List(Of DecoratrRowClass). A row whose id no
            ' longer resolves adds Nothing to the list.
            Dim types1 = CType(ZsForm.GridControl1.DataSource, List(Of DecoratrRowClass))
            For Each n In types1
                Dim ei As New ElementId(n.Id)
                Dim e = m_doc.GetElement(ei)
                types.Add(e)
            Next
            form.types = types
            form.Init(m_doc, m_uiapp)
            form.ShowDialog()
            If form.resultList.Count <> 0 Then
                Dim view_Check As New MisplacementForm
                view_Check.InitTreeView(m_uiapp.ActiveUIDocument, form.resultList)
                Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                view_Check.Show(Control.FromHandle(p))
            End If
        End If
        Dim newElems1 = New List(Of Element)
        For Each e As Element In newElems
            If e.IsValidObject Then
                newElems1.Add(e)
            End If
        Next

        If newElems.Count <> newElems1.Count Then
            MsgBox("请检查是否有多余或未闭合的房间！",, "提示")
        End If
        If newFace = True AndAlso newElems1.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newElems1, 1)
            End If
        End If
        '错误表单
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub
    '内墙面
    Public Sub DecorateNQM()
        ' Offers the same modes as DecorateQQ, plus face picking, which adds elements for each
        ' face picked.
        Dim crs1 As New List(Of CheckResult)
        Dim newFace = False
        Dim newElems As New List(Of Element)

        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.PickRoom Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Dim activeView As ViewPlan = CType(m_doc.ActiveView, ViewPlan)
            Dim sRange As String = RevitDBOClass.GetPropertyValue(activeView, "门窗范围", m_doc)
            ' The same Tran object is started here for the view range and then twice more for the
            ' wall-join changes around creation.
            Dim Tran As New Transaction(m_doc, "SetView")
            If sRange <> "" Then
                Tran.Start()
                Dim t_topOff As Integer = CInt(sRange.Split(";")(0))
                Dim t_botOff As Integer = CInt(sRange.Split(";")(1))
                Dim c_topOff As Integer = CInt(sRange.Split(";")(2))
                Dim c_botOff As Integer = CInt(sRange.Split(";")(3))
                Dim vRange As PlanViewRange = (activeView.GetViewRange)
                vRange.SetLevelId(PlanViewPlane.TopClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.TopClipPlane, t_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.CutPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.CutPlane, t_botOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.ViewDepthPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.ViewDepthPlane, c_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.BottomClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.BottomClipPlane, c_botOff / 304.8)
                activeView.SetViewRange(vRange)
                Tran.Commit()
            End If
            newFace = True
            ZsForm.WindowState = FormWindowState.Minimized
            Dim selectRoom = Decorate.SelectRooms()
            ZsForm.WindowState = FormWindowState.Normal
            Tran.Start()
            '调整房间内墙不能连接
            Dim Walls As New List(Of Integer)
            For Each rj In selectRoom
                Dim room = CType(rj, Room)
                Dim av As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(m_doc)
                ' Boundary segments are taken at the boundary location set in the project's area
                ' and volume settings, with free boundary faces stored.
                Dim options As SpatialElementBoundaryOptions = New SpatialElementBoundaryOptions()
                options.StoreFreeBoundaryFaces = True
                options.SpatialElementBoundaryLocation = av.GetSpatialElementBoundaryLocation(SpatialElementType.Room)
                Dim loops As IList(Of IList(Of BoundarySegment)) = room.GetBoundarySegments(options)
                If loops IsNot Nothing Then
                    For Each bs As BoundarySegment In loops(0)
                        ' GetBoundarySegmentElem resolves the element behind each segment.
                        ' Anything that is not a Wall, such as a room separation line, is ignored.
                        Dim e = RevitVersionClass.GetBoundarySegmentElem(m_doc, bs)
                        If e IsNot Nothing Then
                            If TypeOf (e) Is Wall Then
                                If Not Walls.Contains(e.Id.IntegerValue) Then
                                    Walls.Add(e.Id.IntegerValue)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' Joins at both ends of each collected wall are disallowed and committed before
            ' creation. A second transaction allows them again afterwards, so the walls return to
            ' joining once the finishes exist.
            For Each w In Walls
                WallUtils.DisallowWallJoinAtEnd(CType(m_doc.GetElement(New ElementId(w)), Wall), 0)
                WallUtils.DisallowWallJoinAtEnd(CType(m_doc.GetElement(New ElementId(w)), Wall), 1)
            Next
            Tran.Commit()
            ' Creation runs between the two join transactions, outside any transaction opened
            ' here.
            newElems = Decorate.NewDecorateElemForRoom(selectRoom, crs1)
            '调整回去
            RoomUpdater.m_bNewDreateForRoom = True
            Tran.Start()
            For Each w In Walls
                WallUtils.AllowWallJoinAtEnd(CType(m_doc.GetElement(New ElementId(w)), Wall), 0)
                WallUtils.AllowWallJoinAtEnd(CType(m_doc.GetElement(New ElementId(w)), Wall), 1)
            Next
            Tran.Commit()
            RoomUpdater.m_bNewDreateForRoom = False
        ElseIf Decorate.m_drawType = DrawType.PickFace Then
            Dim newSection As Boolean = False
            ' Face picking repeats until PickObject throws, which it does when the user cancels.
            ' The throw exits the method, so the validity check, preview and error form below are
            ' never reached in this mode.
            Do Until newSection = True
                Try
                    Dim face = m_uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Face)
                    If face IsNot Nothing Then
                        Decorate.NewDecorateElemForFace(face)
                    End If
                Catch ex As Exception
                    newSection = True
                    Exit Sub
                End Try
            Loop
        ElseIf Decorate.m_drawType = DrawType.ForLevelAndType Then
            Dim form As New AutoDecorateForm
            ' Same dialog flow as in DecorateQQ, with 内墙面 as the dialog's type.
            form.m_zsType = "内墙面"
            Dim types As New List(Of Element)
            Dim types1 = CType(ZsForm.GridControl1.DataSource, List(Of DecoratrRowClass))
            For Each n In types1
                Dim ei As New ElementId(n.Id)
                Dim e = m_doc.GetElement(ei)
                types.Add(e)
            Next
            form.types = types
            form.Init(m_doc, m_uiapp)
            form.ShowDialog()
            If form.resultList.Count <> 0 Then
                Dim view_Check As New MisplacementForm
                view_Check.InitTreeView(m_uiapp.ActiveUIDocument, form.resultList)
                Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                view_Check.Show(Control.FromHandle(p))
            End If
        End If
        Dim newElems1 = New List(Of Element)
        For Each e As Element In newElems
            If e.IsValidObject Then
                newElems1.Add(e)
            End If
        Next
        If newElems.Count <> newElems1.Count Then
            MsgBox("请检查是否有多余或未闭合的房间！",, "提示")
        End If
        If newFace = True AndAlso newElems1.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newElems1, 1)
            End If
        End If
        '错误表单
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub
    '踢脚线
    Public Sub DecorateTJX()
        ' Same modes and flow as DecorateQQ for the tjx class, passing 踢脚线 as the dialog's type.
        Dim crs1 As New List(Of CheckResult)
        Dim newFace = False
        Dim newElems As New List(Of Element)

        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
        ElseIf Decorate.m_drawType = DrawType.PickRoom Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Dim activeView As ViewPlan = CType(m_doc.ActiveView, ViewPlan)
            Dim sRange As String = RevitDBOClass.GetPropertyValue(activeView, "门窗范围", m_doc)
            If sRange <> "" Then
                Dim tran As New Transaction(m_doc, "SetView")
                tran.Start()
                Dim t_topOff As Integer = CInt(sRange.Split(";")(0))
                Dim t_botOff As Integer = CInt(sRange.Split(";")(1))
                Dim c_topOff As Integer = CInt(sRange.Split(";")(2))
                Dim c_botOff As Integer = CInt(sRange.Split(";")(3))
                Dim vRange As PlanViewRange = (activeView.GetViewRange)
                vRange.SetLevelId(PlanViewPlane.TopClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.TopClipPlane, t_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.CutPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.CutPlane, t_botOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.ViewDepthPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.ViewDepthPlane, c_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.BottomClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.BottomClipPlane, c_botOff / 304.8)
                activeView.SetViewRange(vRange)
                tran.Commit()
            End If
            newFace = True
            ZsForm.WindowState = FormWindowState.Minimized
            Dim selectRoom = Decorate.SelectRooms()
            ZsForm.WindowState = FormWindowState.Normal
            newElems = Decorate.NewDecorateElemForRoom(selectRoom, crs1)
        ElseIf Decorate.m_drawType = DrawType.ForLevelAndType Then
            Dim form As New AutoDecorateForm
            form.m_zsType = "踢脚线"
            Dim types As New List(Of Element)
            Dim types1 = CType(ZsForm.GridControl1.DataSource, List(Of DecoratrRowClass))
            For Each n In types1
                Dim ei As New ElementId(n.Id)
                Dim e = m_doc.GetElement(ei)
                types.Add(e)
            Next
            form.types = types
            form.Init(m_doc, m_uiapp)
            form.ShowDialog()
            If form.resultList.Count <> 0 Then
                Dim view_Check As New MisplacementForm
                view_Check.InitTreeView(m_uiapp.ActiveUIDocument, form.resultList)
                Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                view_Check.Show(Control.FromHandle(p))
            End If
        End If

        Dim newElems1 = New List(Of Element)
        For Each e As Element In newElems
            If e.IsValidObject Then
                newElems1.Add(e)
            End If
        Next
        If newElems.Count <> newElems1.Count Then
            MsgBox("请检查是否有多余或未闭合的房间！",, "提示")
        End If
        If newFace = True AndAlso newElems1.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newElems1, 1)
            End If
        End If
        '错误表单
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub
    '楼地面
    Public Sub DecorateLDM()
        ' Floor finishes. Besides the DecorateNQM modes, manual and room modes refresh Decorate's
        ' floor data whenever the active view's level differs from the level last used.
        Dim crs1 As New List(Of CheckResult)
        Dim newFace = False
        Dim newElems As New List(Of Element)

        If Decorate.m_drawType = DrawType.Manual Then

            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If

            ' m_PlanViewGenLevel remembers the level of the last refresh. refreshFloor runs when
            ' it is unset or different: last level id 311 and current 694 triggers a refresh, 694
            ' again does not.
            If ZsForm.m_PlanViewGenLevel Is Nothing OrElse Not m_uiapp.ActiveUIDocument.Document.ActiveView.GenLevel.Id.IntegerValue = ZsForm.m_PlanViewGenLevel.IntegerValue Then
                ZsForm.m_PlanViewGenLevel = m_uiapp.ActiveUIDocument.Document.ActiveView.GenLevel.Id
                Decorate.refreshFloor()
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)

        ElseIf Decorate.m_drawType = DrawType.PickRoom Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Dim activeView As ViewPlan = CType(m_doc.ActiveView, ViewPlan)
            Dim sRange As String = RevitDBOClass.GetPropertyValue(activeView, "门窗范围", m_doc)
            If sRange <> "" Then
                Dim tran As New Transaction(m_doc, "SetView")
                tran.Start()
                Dim t_topOff As Integer = CInt(sRange.Split(";")(0))
                Dim t_botOff As Integer = CInt(sRange.Split(";")(1))
                Dim c_topOff As Integer = CInt(sRange.Split(";")(2))
                Dim c_botOff As Integer = CInt(sRange.Split(";")(3))
                Dim vRange As PlanViewRange = (activeView.GetViewRange)
                vRange.SetLevelId(PlanViewPlane.TopClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.TopClipPlane, t_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.CutPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.CutPlane, t_botOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.ViewDepthPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.ViewDepthPlane, c_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.BottomClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.BottomClipPlane, c_botOff / 304.8)
                activeView.SetViewRange(vRange)
                tran.Commit()
            End If
            ' The level refresh here runs after the view range has been applied and before rooms
            ' are picked.
            If ZsForm.m_PlanViewGenLevel Is Nothing OrElse Not m_uiapp.ActiveUIDocument.Document.ActiveView.GenLevel.Id.IntegerValue = ZsForm.m_PlanViewGenLevel.IntegerValue Then
                ZsForm.m_PlanViewGenLevel = m_uiapp.ActiveUIDocument.Document.ActiveView.GenLevel.Id
                Decorate.refreshFloor()
            End If

            newFace = True
            ZsForm.WindowState = FormWindowState.Minimized
            Dim selectRoom = Decorate.SelectRooms()
            ZsForm.WindowState = FormWindowState.Normal
            newElems = Decorate.NewDecorateElemForRoom(selectRoom, crs1)
        ElseIf Decorate.m_drawType = DrawType.PickFace Then
            Dim newSection As Boolean = False
            ' Unlike DecorateNQM, the form is minimized during face picking and restored when the
            ' cancel exception ends the method.
            ZsForm.WindowState = FormWindowState.Minimized
            Do Until newSection = True
                Try
                    Dim face = m_uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Face)
                    If face IsNot Nothing Then
                        Decorate.NewFloorDecorateElemForFace(face, m_uiapp.ActiveUIDocument.Document)
                    End If
                Catch ex As Exception
                    newSection = True
                    ZsForm.WindowState = FormWindowState.Normal
                    Exit Sub
                End Try
            Loop
            ZsForm.WindowState = FormWindowState.Normal
        ElseIf Decorate.m_drawType = DrawType.ForLevelAndType Then
            Dim form As New AutoDecorateForm
            ' Same dialog flow as in DecorateQQ, with 楼地面 as the dialog's type.
            form.m_zsType = "楼地面"
            Dim types As New List(Of Element)
            Dim types1 = CType(ZsForm.GridControl1.DataSource, List(Of DecoratrRowClass))
            For Each n In types1
                Dim ei As New ElementId(n.Id)
                Dim e = m_doc.GetElement(ei)
                types.Add(e)
            Next
            form.types = types
            form.Init(m_doc, m_uiapp)
            form.ShowDialog()
            If form.resultList.Count <> 0 Then
                Dim view_Check As New MisplacementForm
                view_Check.InitTreeView(m_uiapp.ActiveUIDocument, form.resultList)
                Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                view_Check.Show(Control.FromHandle(p))
            End If
        End If
        Dim newElems1 = New List(Of Element)
        For Each e As Element In newElems
            If e.IsValidObject Then
                newElems1.Add(e)
            End If
        Next
        If newElems.Count <> newElems1.Count Then
            MsgBox("请检查是否有多余或未闭合的房间！",, "提示")
        End If
        If newFace = True AndAlso newElems1.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newElems1, 2)
            End If
        End If
        '错误表单
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub
    '天棚处理
    Public Sub DecorateTP()
        ' Ceiling finishes. After manual drawing, room picking and, on plan views, the
        ' level-and-type dialog, OverCreate applies the 梁板范围 range and hides 现浇板 elements.
        Dim crs1 As New List(Of CheckResult)
        Dim newFace = False
        Dim newElems As New List(Of Element)

        If Decorate.m_drawType = DrawType.Manual Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            If ZsForm.m_PlanViewGenLevel Is Nothing OrElse Not m_uiapp.ActiveUIDocument.Document.ActiveView.GenLevel.Id.IntegerValue = ZsForm.m_PlanViewGenLevel.IntegerValue Then
                ZsForm.m_PlanViewGenLevel = m_uiapp.ActiveUIDocument.Document.ActiveView.GenLevel.Id
                Decorate.refreshFloor()
            End If
            Decorate.crs = New List(Of CheckResult)
            Decorate.NewLines(True)
            OverCreate()

        ElseIf Decorate.m_drawType = DrawType.PickRoom Then
            If Not Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) Then
                Exit Sub
            End If
            Dim activeView As ViewPlan = CType(m_doc.ActiveView, ViewPlan)
            Dim sRange As String = RevitDBOClass.GetPropertyValue(activeView, "门窗范围", m_doc)
            If sRange <> "" Then
                Dim tran As New Transaction(m_doc, "SetView")
                tran.Start()
                Dim t_topOff As Integer = CInt(sRange.Split(";")(0))
                Dim t_botOff As Integer = CInt(sRange.Split(";")(1))
                Dim c_topOff As Integer = CInt(sRange.Split(";")(2))
                Dim c_botOff As Integer = CInt(sRange.Split(";")(3))
                Dim vRange As PlanViewRange = (activeView.GetViewRange)
                vRange.SetLevelId(PlanViewPlane.TopClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.TopClipPlane, t_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.CutPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.CutPlane, t_botOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.ViewDepthPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.ViewDepthPlane, c_topOff / 304.8)
                vRange.SetLevelId(PlanViewPlane.BottomClipPlane, activeView.GenLevel.Id)
                vRange.SetOffset(PlanViewPlane.BottomClipPlane, c_botOff / 304.8)
                activeView.SetViewRange(vRange)
                ' Room picking also hides the elements of class 现浇板 in the active view, inside the
                ' same SetView transaction as the range change.
                Dim s = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(m_doc, "现浇板")
                If s IsNot Nothing AndAlso s.Count > 0 Then
                    RevitClass.HideElements(m_doc, activeView, s.ToList)
                End If
                tran.Commit()
            End If
            If ZsForm.m_PlanViewGenLevel Is Nothing OrElse Not m_uiapp.ActiveUIDocument.Document.ActiveView.GenLevel.Id.IntegerValue = ZsForm.m_PlanViewGenLevel.IntegerValue Then
                ZsForm.m_PlanViewGenLevel = m_uiapp.ActiveUIDocument.Document.ActiveView.GenLevel.Id
                Decorate.refreshFloor()
            End If

            newFace = True
            ZsForm.WindowState = FormWindowState.Minimized
            Dim selectRoom = Decorate.SelectRooms()
            ZsForm.WindowState = FormWindowState.Normal
            newElems = Decorate.NewDecorateElemForRoom(selectRoom, crs1)
            ' OverCreate runs after room placement. When 梁板范围 is set, it replaces the 门窗范围 range
            ' applied above.
            OverCreate()
        ElseIf Decorate.m_drawType = DrawType.PickFace Then
            Dim newSection As Boolean = False
            ZsForm.WindowState = FormWindowState.Minimized
            ' Only the PickObject call is guarded, so an exception from
            ' NewFloorDecorateElemForFace is not caught by this loop.
            Do Until newSection = True
                Dim face As Reference = Nothing
                Try
                    face = m_uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Face)
                Catch ex As Exception
                    newSection = True
                    ZsForm.WindowState = FormWindowState.Normal
                    Exit Sub
                End Try
                If face IsNot Nothing Then
                    Decorate.NewFloorDecorateElemForFace(face, m_uiapp.ActiveUIDocument.Document)
                End If
            Loop
            ZsForm.WindowState = FormWindowState.Normal
        ElseIf Decorate.m_drawType = DrawType.ForLevelAndType Then
            Dim form As New AutoDecorateForm
            form.m_zsType = "天棚"
            Dim types As New List(Of Element)
            Dim types1 = CType(ZsForm.GridControl1.DataSource, List(Of DecoratrRowClass))
            For Each n In types1
                Dim ei As New ElementId(n.Id)
                Dim e = m_doc.GetElement(ei)
                types.Add(e)
            Next
            form.types = types
            form.Init(m_doc, m_uiapp)
            form.ShowDialog()
            If form.resultList.Count <> 0 Then
                Dim view_Check As New MisplacementForm
                view_Check.InitTreeView(m_uiapp.ActiveUIDocument, form.resultList)
                Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                view_Check.Show(Control.FromHandle(p))
            End If
            ' OverCreate casts the active view to ViewPlan, so it is called here only after the
            ' view type is checked.
            If TypeOf m_doc.ActiveView Is ViewPlan Then
                OverCreate()
            End If
        End If
        Dim newElems1 = New List(Of Element)
        For Each e As Element In newElems
            If e.IsValidObject Then
                newElems1.Add(e)
            End If
        Next
        ' Unlike the other routines, the warning appears only when every returned element became
        ' invalid, and it ends the method before the preview and error form. For example 3
        ' returned with 2 valid gives no warning.
        If newElems.Count <> 0 AndAlso newElems1.Count = 0 Then
            MsgBox("请检查是否有多余或未闭合的房间！",, "提示")
            Exit Sub
        End If
        If newFace = True AndAlso newElems1.Count <> 0 Then
            Dim result = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes)
            If result = TaskDialogResult.Yes Then
                Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, newElems1, 2)
            End If
        End If
        '错误表单
        If crs1.Count <> 0 Then
            Dim view_Check As New MisplacementForm
            view_Check.InitTreeView(m_uiapp.ActiveUIDocument, crs1)
            Dim p = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            view_Check.Show(Control.FromHandle(p))
        End If
    End Sub
    '构造梁板范围屏蔽视图
    Public Sub OverCreate()
        ' Applies the 梁板范围 property to the active plan view the same way as the 门窗范围 step. It then
        ' writes the four values back joined by semicolons, so " 3000;1200;0;-300" is stored as
        ' "3000;1200;0;-300", and hides 现浇板 elements. An empty property changes nothing and starts
        ' no transaction.
        Dim tran = New Transaction(m_doc, "SetView")
        Dim activeView As ViewPlan = CType(m_doc.ActiveView, ViewPlan)
        Dim sRange As String = RevitDBOClass.GetPropertyValue(activeView, "梁板范围", m_doc)
        If sRange <> "" Then
            tran.Start()
            Dim t_topOff As Integer = CInt(sRange.Split(";")(0))
            Dim t_botOff As Integer = CInt(sRange.Split(";")(1))
            Dim c_topOff As Integer = CInt(sRange.Split(";")(2))
            Dim c_botOff As Integer = CInt(sRange.Split(";")(3))
            Dim vRange As PlanViewRange = (activeView.GetViewRange)
            vRange.SetLevelId(PlanViewPlane.TopClipPlane, activeView.GenLevel.Id)
            vRange.SetOffset(PlanViewPlane.TopClipPlane, t_topOff / 304.8)
            vRange.SetLevelId(PlanViewPlane.CutPlane, activeView.GenLevel.Id)
            vRange.SetOffset(PlanViewPlane.CutPlane, t_botOff / 304.8)
            vRange.SetLevelId(PlanViewPlane.ViewDepthPlane, activeView.GenLevel.Id)
            vRange.SetOffset(PlanViewPlane.ViewDepthPlane, c_topOff / 304.8)
            vRange.SetLevelId(PlanViewPlane.BottomClipPlane, activeView.GenLevel.Id)
            vRange.SetOffset(PlanViewPlane.BottomClipPlane, c_botOff / 304.8)
            activeView.SetViewRange(vRange)
            RevitDBOClass.SetPropertyValue(activeView, "梁板范围", t_topOff & ";" & t_botOff & ";" & c_topOff & ";" & c_botOff, m_doc)
            Dim s = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(m_doc, "现浇板")
            If s IsNot Nothing AndAlso s.Count > 0 Then
                RevitClass.HideElements(m_doc, activeView, s.ToList)
            End If
            tran.Commit()
        End If
    End Sub

    ''' <summary>
    ''' Name Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "err"
    End Function

End Class
