' Runs as a Revit external event handler for NQMSettingFrm, so document changes happen inside
' Revit's API context. Callers set the public fields first, above all m_FunName, and then raise
' the event. Execute either runs PickElems or writes m_txtDc into the "天棚吊顶高度" parameter of the
' elements in m_listElem, inside one transaction. PickElems sets the plan view range of m_ViewPlan
' from a semicolon string stored on the view and checks that the needed elements exist. It then
' fills the form's tree and lists and restores the window.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports RevitLibIxreVik
Public Class NQMEventHandler
    Implements IExternalEventHandler
    ''' <summary>
    ''' When True, only elements in m_listElem whose Name equals m_elem's Name are updated;
    ''' otherwise every element in the list is.
    ''' </summary>
    Public m_isSingleChange As Boolean
    ''' <summary>
    ''' Value written to the parameter; an empty value writes nothing, and any other value is
    ''' written only when numeric or one of the two literals checked in Execute.
    ''' </summary>
    Public m_txtDc As String
    Public m_elem As Element
    Public m_listElem As List(Of Element)
    Public m_colNQM As Collection
    Public m_SetView As Boolean = False
    Public m_ViewPlan As ViewPlan
    Public qnmFrm As NQMSettingFrm
    Public doc As Document
    Public m_app As UIApplication
    ''' <summary>
    ''' "Pick" runs PickElems; any other value runs the parameter update.
    ''' </summary>
    Public m_FunName As String = ""
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' This local and the doc field both refer to the active document; PickElems uses the
        ' field.
        Dim doc As Document = app.ActiveUIDocument.Document
        Me.m_app = app
        Me.doc = app.ActiveUIDocument.Document
        If Me.m_FunName = "Pick" Then
            PickElems()
        Else
            Dim tr As Transaction = New Transaction(doc, "ModifyAddValue")
            tr.Start()
            ' An exception ends the loop early and is caught silently, and the transaction is
            ' still committed, so values set before it are kept.
            Try
                If Me.m_isSingleChange Then
                    If m_txtDc <> "" Then
                        For Each elem As Element In m_listElem
                            If Not elem Is Nothing AndAlso elem.Name = Me.m_elem.Name Then
                                ' For example, "2800" passes IsNumeric and is written, while "abc"
                                ' is skipped for every element.
                                If IsNumeric(m_txtDc) OrElse m_txtDc = "同板底" OrElse m_txtDc = "随板底" Then
                                    RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elem, "天棚吊顶高度", m_txtDc, doc)
                                End If
                            End If
                        Next
                    End If
                Else '批量处理
                    If m_txtDc <> "" Then
                        For Each elem As Element In m_listElem
                            If IsNumeric(m_txtDc) OrElse m_txtDc = "同板底" OrElse m_txtDc = "随板底" Then
                                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elem, "天棚吊顶高度", m_txtDc, doc)
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
            End Try
            tr.Commit()
        End If
    End Sub
    Sub PickElems()
        qnmFrm.WindowState = FormWindowState.Minimized
        '设置视图显示范围
        Dim str As String = RevitDBOClass.GetPropertyValue(m_ViewPlan, "门窗范围", doc)
        '保存视图的范围
        Dim tran As New Transaction(doc, "SetView")
        If qnmFrm.m_selectedType = "房间" Then
            ' Without a stored range the view is left unchanged, but the ceiling check and tree
            ' filling still run.
            If str <> "" Then
                tran.Start()
                Dim shang As Integer = str.Split(";")(0)
                Dim xia As Integer = str.Split(";")(1)
                Dim shangjie As Integer = str.Split(";")(2)
                Dim xiajie As Integer = str.Split(";")(3)
                Dim pvr As PlanViewRange = m_ViewPlan.GetViewRange()
                pvr.SetLevelId(PlanViewPlane.CutPlane, m_ViewPlan.GenLevel.Id)
                ' Dividing by 304.8 converts millimetres to Revit's internal feet, so 1200 gives
                ' about 3.94 ft above the view's level.
                pvr.SetOffset(PlanViewPlane.CutPlane, shang / 304.8)
                pvr.SetLevelId(PlanViewPlane.TopClipPlane, m_ViewPlan.GenLevel.Id)
                pvr.SetOffset(PlanViewPlane.TopClipPlane, xia / 304.8)
                pvr.SetLevelId(PlanViewPlane.BottomClipPlane, m_ViewPlan.GenLevel.Id)
                pvr.SetOffset(PlanViewPlane.BottomClipPlane, shangjie / 304.8)
                pvr.SetLevelId(PlanViewPlane.ViewDepthPlane, m_ViewPlan.GenLevel.Id)
                pvr.SetOffset(PlanViewPlane.ViewDepthPlane, xiajie / 304.8)
                m_ViewPlan.SetViewRange(pvr)
                ' Writes back the parsed integers, so a stored "1200.4" is saved as "1200".
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(m_ViewPlan, "门窗范围", shang & ";" & xia & ";" & shangjie & ";" & xiajie, doc)
                m_ViewPlan.DisplayStyle = DisplayStyle.ShadingWithEdges
                tran.Commit()
            End If
            Dim elem As Element = Nothing
            Dim strType As String = String.Empty
            Dim lstElem As List(Of Element) = New List(Of Element)
            Dim fc As FilteredElementCollector
            ' Keeps only the floors whose "构件类型" value is "天棚"; the list is used only to confirm
            ' that at least one exists.
            fc = New FilteredElementCollector(doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors)
            For Each elem In fc
                strType = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
                If strType <> Nothing AndAlso strType = "天棚" Then
                    lstElem.Add(elem)
                End If
            Next
            If lstElem.Count = 0 Then
                TaskDialog.Show("提示", "图形中没有定义天棚，请先绘制天棚构件")
                qnmFrm.WindowState = FormWindowState.Normal
                Exit Sub
            End If
        Else
            '设置视图显示范围
            tran.Start()
            ' This string is parsed without an emptiness check, so it must hold four parts.
            Dim strRange As String = RevitDBOClass.GetPropertyValue(m_ViewPlan, "梁板范围", doc)
            '保存视图的范围
            Dim shang As Integer = strRange.Split(";")(0)
            Dim xia As Integer = strRange.Split(";")(1)
            Dim shangjie As Integer = strRange.Split(";")(2)
            Dim xiajie As Integer = strRange.Split(";")(3)
            Dim pvr As PlanViewRange = m_ViewPlan.GetViewRange()
            pvr.SetLevelId(PlanViewPlane.CutPlane, m_ViewPlan.GenLevel.Id)
            pvr.SetOffset(PlanViewPlane.CutPlane, shang / 304.8)
            pvr.SetLevelId(PlanViewPlane.TopClipPlane, m_ViewPlan.GenLevel.Id)
            pvr.SetOffset(PlanViewPlane.TopClipPlane, xia / 304.8)
            pvr.SetLevelId(PlanViewPlane.BottomClipPlane, m_ViewPlan.GenLevel.Id)
            pvr.SetOffset(PlanViewPlane.BottomClipPlane, shangjie / 304.8)
            pvr.SetLevelId(PlanViewPlane.ViewDepthPlane, m_ViewPlan.GenLevel.Id)
            pvr.SetOffset(PlanViewPlane.ViewDepthPlane, xiajie / 304.8)
            m_ViewPlan.SetViewRange(pvr)
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(m_ViewPlan, "梁板范围", shang & ";" & xia & ";" & shangjie & ";" & xiajie, doc)
            ' A Nothing result skips the hiding step.
            Dim levelset As ICollection(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, "现浇板")
            If Not levelset Is Nothing Then
                RevitClass.HideElements(doc, m_ViewPlan, levelset.ToList)
            End If
            m_ViewPlan.DisplayStyle = DisplayStyle.ShadingWithEdges
            tran.Commit()
            '得到所有的房间
            Dim roomnames As List(Of String) = ComponentFunctionLib.GeometryClass.GetRoomNames(doc, True)
            ' With no rooms, the form is restored and the method returns without a message.
            If roomnames.Count = 0 Then
                qnmFrm.WindowState = FormWindowState.Normal
                Exit Sub
            End If
        End If
        ' The first root node gets room nodes or TP nodes, depending on m_selectedType.
        Dim treeNode0 As TreeNode = qnmFrm.tvRoomName.Nodes(0)
        If qnmFrm.m_selectedType = "房间" Then
            qnmFrm.AddRoomNode(treeNode0)
        Else
            qnmFrm.AddTPNode(treeNode0)
        End If
        treeNode0.ExpandAll()
        ' When no child nodes were added, the combo box falls back to its first item, so cbDc
        ' needs at least one item.
        If treeNode0.Nodes.Count = 0 Then
            qnmFrm.cbDc.Text = qnmFrm.cbDc.Items(0).ToString()
        End If
        ' m_clickNode stays True only while BindLDMDataList1 runs; afterwards the form receives
        ' this handler's element list.
        qnmFrm.m_clickNode = True
        qnmFrm.BindLDMDataList1(doc, m_app.Application, treeNode0, Me.m_listElem, Me.m_elem, Me.m_colNQM)
        qnmFrm.m_listElem = m_listElem
        qnmFrm.m_clickNode = False
        qnmFrm.WindowState = FormWindowState.Normal
        If qnmFrm.m_selectedType = "房间" Then
            ' Raise only queues the second external event, which runs after this handler returns.
            qnmFrm.m_hideRangeHandler.type = 2
            qnmFrm.m_hideRangeEvent.Raise()
        End If
        qnmFrm.isInit = False
    End Sub
    ''' <summary>
    ''' Revit uses this name to identify the handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "LDM Setting Event"
    End Function
End Class
