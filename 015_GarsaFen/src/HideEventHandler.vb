' Revit external-event handler that carries out view and visibility changes on the Revit API
' thread. The caller fills the public fields and sets m_Event. Execute then does one of four
' things: sets the active view's display style, hides or unhides the elements behind a tree node,
' rebuilds the element list form at a saved location, size and tab, or restores the display style
' on close. Element ids come from col, which maps a key to a list of ids. GetAllElems gathers the
' lists of a node's leaves, and GetAllElem gathers every list whose key is not an integer.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.Attributes
Imports System.Collections.ObjectModel
Imports System.Linq
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI.Selection

Public Class HideEventHandler
    Implements IExternalEventHandler

    '------------------------设置当前视图的显示模式（线框，隐藏线，着色...）或者隐藏当前视图-------
    Public m_Event As EnumResultEvent_ESH

    '------------------------------用于在刷新窗体时保证界面一致--------------------------------
    Public formpt As System.Drawing.Point
    Public size As System.Drawing.Size

    ''' <summary>
    ''' Applied to the active view by both ChangeTab and Colsed.
    ''' </summary>
    Public m_DisplayStyle As Autodesk.Revit.DB.DisplayStyle = DisplayStyle.Undefined
    Public m_Tab As String = "" '在关闭窗体时用于保证切换模式后界面不发生改变

    ''------------------------构件的集合----------------------------------------
    Public m_TJCol As Collection = Nothing
    Public m_RebarCol As Collection = Nothing
    Public m_FimalyinstanceCol As Collection = Nothing

    Public m_GroupIds As List(Of ElementId) = Nothing
    Public TjElemNameList As New List(Of String)  '土建构件的名称集合
    ''' <summary>
    ''' Keys are tree node texts or tags; every leaf reached by GetAllElems must have its key here,
    ''' because the dictionary indexer throws otherwise.
    ''' </summary>
    Public col As New Dictionary(Of String, List(Of ElementId))
    '-----------------------------------------------------------
    Public funName As String = ""
    Public m_node As System.Windows.Forms.TreeNode
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        ' A value that matches no case leaves the document untouched.
        Select Case m_Event
            Case EnumResultEvent_ESH.ChangeTab
                Using t As New Transaction(doc, "Other")
                    t.Start()
                    doc.ActiveView.DisplayStyle = m_DisplayStyle
                    t.Commit()
                End Using
            Case EnumResultEvent_ESH.ShowHide
                Dim elemIds As New List(Of ElementId)
                Dim t As New Transaction(doc, "Elem Show or Hide")
                ''先获取隐藏的所有族实例，结合树节点和所有族实例名称筛选
                If m_node.ImageIndex = 0 Then   '显示
                    t.Start()
                    ''获取整个图元中的隐藏图元
                    doc.ActiveView.EnableRevealHiddenMode()
                    If m_node.Text = "全部" Then
                        elemIds.AddRange(GetAllElem(doc))
                    End If

                    GetAllElems(m_node, elemIds)
                    t.RollBack()

                    If elemIds IsNot Nothing Then
                        ' With no ids nothing is started, so no empty transaction is committed.
                        If elemIds.Count <> 0 Then
                            t.Start()
                            ' If the call throws, the transaction is rolled back and the
                            ' exception is passed on.
                            Try
                                RevitLibIxreVik.RevitClass.UnhideElements(doc, doc.ActiveView, elemIds)
                                t.Commit()
                            Catch ex As Exception
                                '方法执行之前已经启动事务
                                t.RollBack()
                                Throw
                            End Try

                        End If
                    End If
                Else
                    ''先获取条件下的所有图元（树节点和所有族实例名称）
                    If m_node.Text = "全部" OrElse m_node.Text = "未分类构件" Then

                        elemIds.AddRange(GetAllElem(doc))
                    End If
                    GetAllElems(m_node, elemIds)
                    If elemIds IsNot Nothing Then
                        If elemIds.Count <> 0 Then
                            t.Start()
                            Try
                                RevitLibIxreVik.RevitClass.HideElements(doc, doc.ActiveView, elemIds)
                                t.Commit()
                            Catch ex As Exception
                                '方法执行之前已经启动事务
                                t.RollBack()
                                Throw
                            End Try

                        End If
                    End If
                End If
            Case EnumResultEvent_ESH.Refresh
                Dim elemForm As New ElemListForm
                elemForm.funName = funName
                elemForm.Init_TJ(app.ActiveUIDocument)
                Dim ownerWindow As IWin32Window = New PeltaTia.WindowsHandler()
                elemForm.Show(ownerWindow)
                ' Location and Size are set after Show, so the saved values replace whatever
                ' position the form opened with.
                elemForm.Location = formpt
                elemForm.Size = size
                ' Any m_Tab other than the civil-components title, including an empty one, selects
                ' the second tab.
                If m_Tab = "土建构件" Then
                    elemForm.TabControl1.SelectedIndex = 0
                Else
                    elemForm.TabControl1.SelectedIndex = 1
                End If


            Case EnumResultEvent_ESH.Colsed
                Using t As New Transaction(doc, "Other")
                    t.Start()
                    doc.ActiveView.DisplayStyle = m_DisplayStyle
                    t.Commit()
                End Using
        End Select

    End Sub
    Public Sub GetAllElems(node As Windows.Forms.TreeNode, ByRef elemIds As List(Of Autodesk.Revit.DB.ElementId))
        ' A node with no children is a leaf: its Tag, when set, is the col key, otherwise its Text
        ' is.
        If node.Nodes Is Nothing OrElse node.Nodes.Count = 0 Then
            Dim tempElemIds As New List(Of ElementId)
            If node.Tag Is Nothing Then
                tempElemIds = col(node.Text)
            Else
                tempElemIds = col(CStr(node.Tag))
            End If
            If tempElemIds.Count > 0 Then
                elemIds.AddRange(tempElemIds)
            End If
        Else
            ' Inner nodes only recurse, so ids are gathered from leaves alone, in tree order.
            For Each Tnode As System.Windows.Forms.TreeNode In node.Nodes
                GetAllElems(Tnode, elemIds)
            Next

        End If
    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

    Public Function GetAllElem(doc As Document) As List(Of ElementId)
        Dim elemIds As New List(Of ElementId)
        Dim x As Integer = 0
        ' Keys that parse as Int32 are skipped: with keys "Wall" and "101", only the ids listed
        ' under "Wall" are returned.
        elemIds = (From c In col Where Not Int32.TryParse(c.Key, x)).SelectMany(Function(p) p.Value).ToList()
        Return elemIds
    End Function

End Class
