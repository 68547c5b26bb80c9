' Handles a Revit external event raised from a form: the caller sets FuncName, elems and sef, then
' Execute runs inside Revit's API context and branches on FuncName. One branch selects elems and
' another isolates them in a newly created 3D view. The third calls GetZsElem, which collects
' elements from a temporary 3D view, filters them by the form's categories and levels, and groups
' them by description parameter and type into sef.cnts. It then deletes that view and rebuilds the
' form's TreeView. Execute then expands and checks the tree.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System.Math
Imports System.Net.Sockets
Imports ComponentFunctionLib
Imports System.Windows.Forms
Imports RevitLibIxreVik

Public Class SelectElemsFormEx
    Implements IExternalEventHandler
    Public doc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' Elements used by the select and isolate branches; the caller fills this list before raising
    ''' the event.
    ''' </summary>
    Public elems As New List(Of Element)
    ''' <summary>
    ''' Picks the branch in Execute; a value matching none of the three strings does nothing.
    ''' </summary>
    Public FuncName As String = ""
    ''' <summary>
    ''' Form whose TJElem, m_levels, m_selectLevelIds, cnts and TreeView1 are read and written by
    ''' GetZsElem, so it must be set before the tree branch runs.
    ''' </summary>
    Public sef As SelectElemsForm
    Public Sub Execute(ByVal app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        m_app = app.Application
        m_uiapp = app
        If FuncName = "选中" Then
            Dim eids As New List(Of ElementId)
            For Each e As Element In elems
                eids.Add(e.Id)
            Next
            Dim tran As New Transaction(doc, "xz")
            tran.Start()
            RevitVersionClass.SetSelectElemIds(app.ActiveUIDocument, eids)
            tran.Commit()
        ElseIf FuncName = "隔离" Then
            Dim fView As View3D = RevitClass.Create3DView(doc, "隔离图元")
            Dim tran As Transaction = New Transaction(doc, "gl")
            ' The view is switched before the transaction starts, so the later doc.ActiveView
            ' calls act on the new 3D view.
            app.ActiveUIDocument.ActiveView = fView
            tran.Start()
            ' Clears any existing temporary hide/isolate state before applying the new isolation.
            doc.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate)
            tran.Commit()

            tran.Start()
            app.ActiveUIDocument.ActiveView.DisplayStyle = DisplayStyle.ShadingWithEdges
            Dim ids As List(Of ElementId) = New List(Of ElementId)
            For Each e As Element In elems
                ids.Add(e.Id)
            Next
            doc.ActiveView.IsolateElementsTemporary(ids)
            tran.Commit()
        ElseIf FuncName = "获取注释" Then
            GetZsElem()
            For Each n As System.Windows.Forms.TreeNode In sef.TreeView1.Nodes
                n.Expand()
            Next
            ' After GetZsElem the tree has a single root node, so this scrolls to that root, and
            ' the loop below checks only the root, not its children.
            sef.TreeView1.TopNode = sef.TreeView1.Nodes(0)
            For Each n As System.Windows.Forms.TreeNode In sef.TreeView1.Nodes
                n.Checked = True
            Next
        End If
    End Sub

    Private Sub GetZsElem()
        Dim view As View3D
        view = Part3DViewClass.Create3DView(doc, "临时三维视图", True)
        Dim t1 As New Autodesk.Revit.DB.Transaction(doc, "ChangePhase")
        t1.Start()
        Dim paraPhase As Parameter = view.Parameter(Autodesk.Revit.DB.BuiltInParameter.VIEW_PHASE_FILTER)
        ' The phase filter is set to the invalid id -1 before collecting, committed in its own
        ' transaction.
        paraPhase.Set(New ElementId(-1))
        t1.Commit()
        ' Collects only elements visible in the temporary view.
        Dim eles = (New Autodesk.Revit.DB.FilteredElementCollector(doc, view.Id)).ToElements()
        For Each element In eles
            Dim typeId As ElementId
            typeId = element.GetTypeId()
            If typeId Is Nothing OrElse typeId = New ElementId(-1) Then
                Continue For
            End If
            '如果图元类型不属于计算范围，跳出本次循环
            If Not sef.TJElem.Contains(element.Category.Id.IntegerValue) Then
                Continue For
            End If
            ' The level comes from the element's bounding box and is mapped to a floor level;
            ' elements with no level, or whose level is not selected on the form, are skipped.
            Dim level As Level = RevitElemParamClass.GetElemLevelWithBox(doc, element, sef.m_levels)
            level = RevitFloorClass.GetFloorLevel(doc, level, sef.m_levels)
            If level Is Nothing Then
                Continue For
            End If
            If sef.m_selectLevelIds.Contains(level.Id.IntegerValue) = False Then
                Continue For
            End If
            Dim pa As Parameter = element.Parameter(BuiltInParameter.ALL_MODEL_DESCRIPTION)
            If pa Is Nothing Then
                Continue For
            End If
            Dim className As String = element.Parameter(BuiltInParameter.ALL_MODEL_DESCRIPTION).AsString
            ' Elements with an empty description are left out. The rest are grouped as class name,
            ' then type id, then element ids. For example, two elements of type 1001 and one of
            ' type 1002, all described "A", give one entry "A" with lists of 2 and 1.
            If className <> "" Then
                Dim exi As Boolean = False
                For Each cnt As SelectElemsForm.ClassNameAndType In sef.cnts
                    If cnt.ClassName = className Then
                        exi = True
                        Dim texi As Boolean = False
                        For Each ty As SelectElemsForm.TypeAndELems In cnt.TypeList
                            If ty.TypeID = typeId.IntegerValue.ToString Then
                                texi = True
                                ' sef.cnts is not cleared here, so repeated runs add to earlier
                                ' groups; this check keeps an element from being counted twice.
                                If Not ty.ElemList.Contains(element.Id.IntegerValue) Then
                                    ty.ElemList.Add(element.Id.IntegerValue)
                                End If
                                Exit For
                            End If
                        Next
                        If Not texi Then
                            Dim ty As New SelectElemsForm.TypeAndELems
                            ty.TypeID = typeId.IntegerValue.ToString
                            ty.ElemList.Add(element.Id.IntegerValue)
                            cnt.TypeList.Add(ty)
                        End If
                        Exit For
                    End If
                Next
                If Not exi Then
                    Dim cnt As New SelectElemsForm.ClassNameAndType
                    cnt.ClassName = className
                    Dim ty As New SelectElemsForm.TypeAndELems
                    ty.TypeID = typeId.IntegerValue.ToString
                    ty.ElemList.Add(element.Id.IntegerValue)
                    cnt.TypeList.Add(ty)
                    sef.cnts.Add(cnt)
                End If
            End If
        Next
        ' Any exception from deleting the temporary view is swallowed, and the transaction is
        ' still committed in Finally.
        Dim t As New Transaction(doc, "Delete")
        Try
            t.Start()
            doc.Delete(view.Id)
        Catch ex As Exception

        Finally
            t.Commit()
        End Try
        sef.TreeView1.Nodes.Clear()
        sef.TreeView1.Nodes.Add("全部")
        For Each cnt In sef.cnts
            If cnt.TypeList.Count > 0 Then
                Dim n As TreeNode
                ' Class nodes hang under the root; a class with an empty type list gets no node.
                n = sef.TreeView1.Nodes.Item(0).Nodes.Add(cnt.ClassName)
                For Each ty As SelectElemsForm.TypeAndELems In cnt.TypeList
                    Dim e As Element = doc.GetElement(New ElementId(CInt(ty.TypeID)))
                    ' The label is the type name plus the element count, e.g. "TypeName(2)". Node
                    ' Name holds the type id string.
                    Dim n1 As TreeNode = n.Nodes.Add(e.Name & "(" & ty.ElemList.Count.ToString & ")")
                    n1.Name = ty.TypeID
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns a fixed handler name.
    ''' </summary>
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "zzz"
    End Function
End Class
