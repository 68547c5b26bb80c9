' Does work for the LDM settings form inside Revit's external-event context: it either picks and
' refreshes the form's elements or writes parameters in bulk. The form sets the public m_ fields
' and raises the event. Execute sends m_FunName "Pick" to PickElems. Otherwise it writes the 垫层
' and 回填土 parameters in one transaction, and UpdateText then rebinds the form to the selected tree
' node. PickElems applies the view range stored on m_ViewPlan, checks that candidates exist, and
' fills the form's first tree node. For rooms it then raises the form's hide-range event.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLibIxreVik
Imports ComponentFunctionLib

Public Class LDMEventHandler
    Implements IExternalEventHandler

    ''' <summary>
    ''' Set by UpdateText from whether the selected node is a leaf, so each write uses the mode from
    ''' the most recent refresh.
    ''' </summary>
    Public m_isSingleChange As Boolean
    ''' <summary>
    ''' A value is written only if it is numeric or equals the literal "随附加尺寸". Otherwise that
    ''' parameter is left untouched. m_txtHtt follows the same rule.
    ''' </summary>
    Public m_txtDc As String
    Public m_txtHtt As String
    Public m_elem As Element
    Public m_listElem As List(Of Element)
    Public m_SetView As Boolean = False
    Public m_ViewPlan As ViewPlan
    Public ldmFrm As LDMSettingFrm
    Public doc As Document
    Public m_app As UIApplication
    Public m_FunName As String = ""

    Public Sub Execute(ByVal app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        m_app = app
        Me.doc = app.ActiveUIDocument.Document
        If m_FunName = "Pick" Then
            PickElems()
            Return
        End If
        Dim tran = New Transaction(doc, "ModifyAddValue")
        tran.Start()
        Try
            ' Both single-mode branches write only to list elements whose Name matches
            ' m_elem.Name. With names A, A, B and m_elem named A, two elements are written.
            ' Nothing is written when m_elem is Nothing.
            If m_isSingleChange Then
                If m_elem IsNot Nothing Then
                    For Each elem In m_listElem
                        If elem.Name = m_elem.Name Then
                            If IsNumeric(m_txtDc) OrElse m_txtDc = "随附加尺寸" Then
                                RevitDBOClass.SetPropertyValue(elem, "垫层", m_txtDc, doc)
                            End If
                            If IsNumeric(m_txtHtt) OrElse m_txtHtt = "随附加尺寸" Then
                                RevitDBOClass.SetPropertyValue(elem, "回填土", m_txtHtt, doc)
                            End If
                        End If
                    Next

                Else
                    If IsNumeric(m_txtDc) OrElse m_txtDc = "随附加尺寸" Then
                        For Each oldElem In m_listElem
                            If m_elem IsNot Nothing AndAlso oldElem.Name = m_elem.Name Then
                                RevitDBOClass.SetPropertyValue(oldElem, "垫层", m_txtDc, doc)
                            End If
                        Next
                    End If
                    If IsNumeric(m_txtHtt) OrElse m_txtHtt = "随附加尺寸" Then
                        For Each oldElem In m_listElem
                            If m_elem IsNot Nothing AndAlso oldElem.Name = m_elem.Name Then
                                RevitDBOClass.SetPropertyValue(oldElem, "回填土", m_txtHtt, doc)
                            End If
                        Next
                    End If

                End If
            Else
                ' In group mode every element in m_listElem receives the values, whatever its
                ' name.
                If IsNumeric(m_txtDc) OrElse m_txtDc = "随附加尺寸" Then
                    For Each elem In m_listElem
                        RevitDBOClass.SetPropertyValue(elem, "垫层", m_txtDc, doc)
                    Next
                End If
                If IsNumeric(m_txtHtt) OrElse m_txtHtt = "随附加尺寸" Then
                    For Each elem In m_listElem
                        RevitDBOClass.SetPropertyValue(elem, "回填土", m_txtHtt, doc)
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
        ' The commit runs even if a write threw partway, so the writes made before the exception
        ' are kept.
        tran.Commit()

        ' Runs after the commit so the form rebinds from the stored values.
        UpdateText()

    End Sub

    Public Sub UpdateText()
        ' m_clickNode stays True only while the tree is recoloured and rebound, then it is reset.
        ' PickElems brackets its own rebind the same way.
        ldmFrm.m_clickNode = True
        Dim selectedNode As TreeNode = ldmFrm.tvRoomName.SelectedNode
        For Each node As TreeNode In ldmFrm.tvRoomName.Nodes
            ' Nodes are compared by text and only two tree levels are visited. Any node whose text
            ' equals the selected node's text keeps its current colour.
            If node.Text <> selectedNode.Text Then
                node.BackColor = System.Drawing.Color.White
            End If
            If node.Nodes.Count > 0 Then
                For Each subnode As TreeNode In node.Nodes
                    If subnode.Text <> selectedNode.Text Then
                        subnode.BackColor = System.Drawing.Color.White
                    End If
                Next
            End If
        Next
        ' A leaf is rebound as one element through m_elem, and a node with children as a list
        ' through m_listElem.
        If selectedNode.Nodes.Count = 0 Then
            m_isSingleChange = True
        Else
            m_isSingleChange = False
        End If
        If m_isSingleChange Then
            ldmFrm.BindLDMData(doc, m_app.Application, selectedNode, m_elem)
        Else
            ldmFrm.BindLDMDataList(doc, m_app.Application, selectedNode, m_listElem)
        End If
        ldmFrm.m_clickNode = False
    End Sub

    Public Sub PickElems()
        ldmFrm.WindowState = FormWindowState.Minimized
        ' "门窗范围" holds four integers separated by ";", in top, cut, bottom and depth order, in
        ' millimetres. Dividing by 304.8 gives feet, so "2300;1200;0;0" yields a top offset of
        ' about 7.55. Fewer than four parts, or a part that is not an integer, throws here without
        ' being caught.
        Dim rangeInfo As String = RevitDBOClass.GetPropertyValue(m_ViewPlan, "门窗范围", doc)
        Dim reg As New Transaction(doc, "SetView")
        ' An empty value skips the view-range change entirely and leaves the view's display style
        ' as it is.
        If rangeInfo <> "" Then
            reg.Start()
            Dim offset1, offset2, offset3, offset4 As Integer
            offset1 = CType(rangeInfo.Split(";"c)(0), Integer)
            offset2 = CType(rangeInfo.Split(";"c)(1), Integer)
            offset3 = CType(rangeInfo.Split(";"c)(2), Integer)
            offset4 = CType(rangeInfo.Split(";"c)(3), Integer)
            Dim plvr As PlanViewRange = m_ViewPlan.GetViewRange()
            plvr.SetLevelId(PlanViewPlane.TopClipPlane, m_ViewPlan.GenLevel.Id)
            plvr.SetOffset(PlanViewPlane.TopClipPlane, offset1 / 304.8)
            plvr.SetLevelId(PlanViewPlane.CutPlane, m_ViewPlan.GenLevel.Id)
            plvr.SetOffset(PlanViewPlane.CutPlane, offset2 / 304.8)
            plvr.SetLevelId(PlanViewPlane.BottomClipPlane, m_ViewPlan.GenLevel.Id)
            plvr.SetOffset(PlanViewPlane.BottomClipPlane, offset3 / 304.8)
            plvr.SetLevelId(PlanViewPlane.ViewDepthPlane, m_ViewPlan.GenLevel.Id)
            plvr.SetOffset(PlanViewPlane.ViewDepthPlane, offset4 / 304.8)
            m_ViewPlan.SetViewRange(plvr)
            ' The same four values are written back in the same format, and shading with edges is
            ' applied in the same transaction.
            RevitDBOClass.SetPropertyValue(m_ViewPlan, "门窗范围", offset1 & ";" & offset2 & ";" & offset3 & ";" & offset4, doc)
            m_ViewPlan.DisplayStyle = DisplayStyle.ShadingWithEdges
            reg.Commit()
        End If
        Dim floorType As Element = Nothing
        Dim type As String = String.Empty
        ' Floor mode collects floors whose "构件类型" is "楼地面" only to confirm that at least one
        ' exists. If none does, it shows a message, restores the form and stops.
        If ldmFrm.m_selectedType = "楼地面" Then

            Dim lFloors As New List(Of Element)
            '楼地板
            Dim clLevel As FilteredElementCollector = New FilteredElementCollector(doc) _
            .OfClass(GetType(Floor)) _
            .OfCategory(BuiltInCategory.OST_Floors)
            For Each elem In clLevel
                type = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
                If type Is Nothing OrElse type <> "楼地面" Then
                    Continue For
                End If
                lFloors.Add(elem)
            Next
            If lFloors.Count = 0 Then
                TaskDialog.Show("提示", "图形中没有定义楼地面，请先绘制楼地面构件")
                ldmFrm.WindowState = FormWindowState.Normal
                Exit Sub
            End If
        Else
            ' Other modes need at least one name from GeometryClass.GetRoomNames. Otherwise the
            ' form is restored and the method stops without a message.
            Dim roomNames As List(Of String) = GeometryClass.GetRoomNames(doc, True)
            If roomNames.Count = 0 Then
                ldmFrm.WindowState = FormWindowState.Normal
                Exit Sub
            End If
        End If
        ' The tree's first node is the root that AddLDMNode or AddRoomNode fills.
        Dim preNode As TreeNode = ldmFrm.tvRoomName.Nodes(0)
        If ldmFrm.m_selectedType = "楼地面" Then
            ldmFrm.AddLDMNode(preNode)
        Else
            ldmFrm.AddRoomNode(preNode)
        End If

        preNode.ExpandAll()
        ' When the root gets no children, both combo boxes fall back to their first item, which
        ' assumes each has at least one item.
        If preNode.Nodes.Count = 0 Then
            ldmFrm.cbDc.Text = ldmFrm.cbDc.Items(0).ToString()
            ldmFrm.cbHtt.Text = ldmFrm.cbHtt.Items(0).ToString()
        End If
        ldmFrm.m_clickNode = True
        ldmFrm.BindLDMDataList(doc, m_app.Application, preNode, m_listElem)
        ldmFrm.m_listElem = m_listElem
        ldmFrm.m_clickNode = False
        ldmFrm.WindowState = FormWindowState.Normal
        If ldmFrm.m_selectedType = "房间" Then
            ' The Integer 2 converts to the String "2". The hide handler therefore unhides its
            ' hide list and hides its unhide list. Raise only queues that handler, which runs
            ' after this Execute returns.
            ldmFrm.m_hideRangeHandler.type = 2
            ldmFrm.m_hideRangeEvent.Raise()
        End If
    End Sub
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "LDM Setting Event"
    End Function
End Class
