' Runs the same single-element classification command as ChangeElemTypeClass, but gates categories
' with PubModule.JZElem and tags the form with funName "家装" before initialising it. Execute takes
' one preselected element or loops over interactive picks until one passes both checks or the user
' cancels. It then makes that element the UI selection, reads its "构件类型" value and type, and opens
' ChangeElemTypeFrm without blocking Revit. GetAllElemCol independently groups the elements of a
' temporary 3D view by type id into m_AllElems, which is the collection handed to the form.
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Microsoft.VisualBasic
Imports NewUserControlProjectGongJinag
Imports RevitLibIxreVik

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ChangeElemTypeJZClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Public app As UIApplication = Nothing
    Private m_activeDoc As Document
    ''' <summary>
    ''' Maps a type id string to a nested Collection of the elements of that type. It is only ever
    ''' appended to, so repeated GetAllElemCol calls add duplicates.
    ''' </summary>
    Public m_AllElems As New Microsoft.VisualBasic.Collection()
    Public name As String
    Public Material As String
    Public WallT As String = ""
    ''' <summary>
    ''' Set only by PickObject. It remains Nothing for a preselected element and is still passed to
    ''' init.
    ''' </summary>
    Public obj As Reference = Nothing

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData,
      ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) _
      As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        app = commandData.Application
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim changeParaFormd As New NewUserControlProjectGongJinag.ChangeElemTypeFrm

        If GeometryClass.IsFromOpen(changeParaFormd) = True Then
            Return Result.Succeeded
        End If
        ' The form receives JZElem, the same list that decides below which categories are
        ' accepted.
        changeParaFormd.ints = PubModule.JZElem
        Dim elems = RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        Dim meelemds As New List(Of ElementId)
        Dim el As Element


        Dim type As String
        ' The pick loop runs whenever b is still True. That covers no preselection, several
        ' preselected elements, an element without a category, or one rejected by either check.
        Dim b = True
        If elems.Count = 1 Then
            '如果先选择构件，则直接定位到Part构件
            el = elems(0)
            If Not el.Category Is Nothing Then
                ' Elements whose "构件类型" value appears in PubModule.strs are refused before the
                ' category id is compared with JZElem.
                If PubModule.strs.Contains(RevitDBOClass.GetProperValue(el, m_activeDoc, "构件类型")) Then
                    MsgBox("土方，后浇带，电梯井壁，脚手架，屋面起卷，楼地面起卷，施工段未开放构件分类和调整。" & vbCrLf &
                           "请重新选择构件。", MsgBoxStyle.OkOnly, "提示")
                Else
                    If Not PubModule.JZElem.Contains(el.Category.Id.IntegerValue) Then
                        MsgBox("不支持该构件类别进行分类：" & el.Category.Name & vbCr &
                               "支持以下构件类别进行分类：墙，常规模型，幕墙系统，柱，栏杆扶手，楼板，天花板，屋顶，楼梯，窗，结构基础，结构柱，结构框架、结构梁系统、门、坡道，墙饰条和条形基础。" & vbCrLf &
                               "请重新选择构件。", MsgBoxStyle.OkOnly, "提示")
                    Else
                        meelemds.Add(el.Id)
                        b = False
                    End If
                End If

            End If
        ElseIf elems.Count > 1 Then
            MsgBox("一次仅选择一个构件，请重新选择构件。", MsgBoxStyle.OkOnly, "提示")
        End If

        Do While b
            Try
                ' Picks go through a TJSelectFilter, while acceptance here depends on JZElem.
                ' Cancelling throws, and the Catch ends the command with Succeeded.
                obj = m_revit.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New ComponentFunctionLib.TJSelectFilter(), "选择构件")
            Catch ex As Exception
                Return Result.Succeeded
            End Try

            If obj Is Nothing Then
                Return Result.Succeeded
            Else
                el = m_activeDoc.GetElement(obj.ElementId)
                If PubModule.strs.Contains(RevitDBOClass.GetProperValue(el, m_activeDoc, "构件类型")) Then
                    MsgBox("土方，后浇带，电梯井壁，脚手架，屋面起卷，楼地面起卷，施工段未开放构件分类和调整。" & vbCrLf &
                           "请重新选择构件。", MsgBoxStyle.OkOnly, "提示")
                Else
                    If Not PubModule.JZElem.Contains(el.Category.Id.IntegerValue) Then
                        MsgBox("不支持该构件类别进行分类：" & el.Category.Name & vbCr &
                               "支持以下构件类别进行分类：墙，常规模型，幕墙系统，柱，栏杆扶手，楼板，天花板，屋顶，楼梯，窗，结构基础，结构柱，结构框架、结构梁系统、门、坡道，墙饰条，分隔条，条形基础，家具，机械设备和卫浴装置。" & vbCrLf &
                               "请重新选择构件。", MsgBoxStyle.OkOnly, "提示")
                    Else
                        meelemds.Add(el.Id)
                        b = False
                    End If
                End If
            End If
        Loop
        ' The accepted element id is made the active UI selection before the form opens.
        Dim t As New Transaction(m_activeDoc, "selected")
        t.Start()
        m_revit.Application.ActiveUIDocument.Selection.SetElementIds(meelemds)
        t.Commit()

        type = RevitDBOClass.GetProperValue(el, m_activeDoc, "构件类型")
        ' For an element with no type this yields Nothing, and Label6 then shows the element's own
        ' name.
        Dim pp As ElementType = m_activeDoc.GetElement(el.GetTypeId)
        '获取族
        Dim l_name = NewUserControlProjectGongJinag.ChangeElemTypeFrm.GetTypeName(type)
        Dim hwnd2 As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle

        If Not pp Is Nothing Then
            changeParaFormd.Label6.Text = pp.Name
        Else
            changeParaFormd.Label6.Text = el.Name
        End If
        ' funName is the one setting that distinguishes this command's form from the one opened by
        ' ChangeElemTypeClass.
        changeParaFormd.funName = "家装"
        changeParaFormd.init(l_name, m_activeDoc, type, el, m_AllElems, obj, m_revit, pp, app)
        ' The form is modeless and owned by the Revit main window handle, so Execute returns
        ' Succeeded while it stays open.
        changeParaFormd.Show(System.Windows.Forms.Control.FromHandle(hwnd2))

        Return Result.Succeeded

    End Function

    ''' <summary>
    ''' Builds a temporary 3D view, groups every element collected from it under its type id string,
    ''' and deletes the view afterwards. For example, two floors with type id 678 become a
    ''' Collection of two elements under the key "678". If the view is Nothing, a message is shown
    ''' and m_AllElems is returned as it was.
    ''' </summary>
    Public Function GetAllElemCol(ByVal doc As Document) As Microsoft.VisualBasic.Collection
        Dim view3d As View3D = Part3DViewClass.Create3DView(doc, "临时三维视图", True)
        If view3d Is Nothing Then
            MsgBox("数据获取发生异常！", MsgBoxStyle.OkOnly, "提示：")
            Return m_AllElems
        End If
        Dim l_el = New FilteredElementCollector(doc, view3d.Id).ToElements
        For Each el In l_el
            Dim e1 = el.GetTypeId
            If e1 Is Nothing Then
                Continue For
            End If
            ' An element without a type has id -1 and is skipped.
            If e1 = New ElementId(-1) Then
                Continue For
            End If
            '如果没有找到集合类型则放入集合类型集合中，如果找到则将构件放在相应构件后面
            If m_AllElems.Contains(e1.ToString) Then
                Dim n_cc As Microsoft.VisualBasic.Collection = m_AllElems(e1.ToString)
                n_cc.Add(el) '判断一下不可少
            Else
                Dim tag As New Microsoft.VisualBasic.Collection()
                tag.Add(el)
                m_AllElems.Add(tag, e1.ToString())
            End If
        Next

        ' Removing the view needs its own transaction because the command runs in manual
        ' transaction mode.
        Using t As New Transaction(doc, "Delete")
            Try
                t.Start()
                doc.Delete(view3d.Id)
            Catch ex As Exception

            Finally
                t.Commit()
            End Try
        End Using
        Return m_AllElems
    End Function
End Class
