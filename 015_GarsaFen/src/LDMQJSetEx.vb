' Revit external-event handler behind ChangeQJHighForm, with the mode chosen by FunName. In the
' "选择" mode it lets the user pick floors or roll-up walls, keeps those whose "构件类型" property
' matches, and lists their distinct names in the form. Any other mode sets the user height of the
' kept elements to High in one transaction. SelElems carries the selection from a pick run to a
' later height run, so picking must come first.
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitLibIxreVik.RevitDBOClass
Imports System.Windows.Forms
Imports RevitLibIxreVik
Imports GraphicsMathLib
Public Class LDMQJSetEx
    Implements IExternalEventHandler
    Public ZsForm As ChangeQJHighForm
    Public SelElems As New List(Of Element)
    Public CheckType As String = ""
    ''' <summary>
    ''' High is held in feet; this default equals 300 mm.
    ''' </summary>
    Public High As Double = 300 / 304.8
    Public FunName As String = ""
    Public doc As Document
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        If FunName = "选择" Then
            ' Each pick replaces the previous selection, even if the user cancels.
            SelElems.Clear()
            If CheckType = "floor" Then
                Dim refList As IList(Of Reference) = Nothing
                ZsForm.WindowState = FormWindowState.Minimized
                ' The filter reads the document from a shared field, so it is set before the
                ' filter is created.
                LDMSelectFilter.FilDoc = doc
                Try
                    refList = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New LDMSelectFilter, "选择板")
                Catch ex As Exception
                End Try
                ZsForm.WindowState = FormWindowState.Normal
                If refList Is Nothing Then
                    ZsForm.TextBox2.Text = ""
                    ZsForm.ToolTip1.SetToolTip(ZsForm.TextBox2, ZsForm.TextBox2.Text)
                    Exit Sub
                End If
                For Each ref As Reference In refList
                    Dim bEle As Element = doc.GetElement(ref.ElementId)
                    Dim sType = GetProperValue(bEle, doc, "构件类型")
                    If sType = "楼地面" Then SelElems.Add(bEle)
                Next
            Else
                Dim refList As IList(Of Reference) = Nothing
                ZsForm.WindowState = FormWindowState.Minimized
                LDMQJSelectFilter.FilDoc = doc
                Try
                    refList = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New LDMQJSelectFilter, "选择起卷")
                Catch ex As Exception
                End Try
                ZsForm.WindowState = FormWindowState.Normal
                If refList Is Nothing Then
                    ZsForm.TextBox2.Text = ""
                    ZsForm.ToolTip1.SetToolTip(ZsForm.TextBox2, ZsForm.TextBox2.Text)
                    Exit Sub
                End If
                For Each ref As Reference In refList
                    Dim bEle As Element = doc.GetElement(ref.ElementId)
                    Dim sType = GetProperValue(bEle, doc, "构件类型")
                    If sType = "楼地面起卷" Then SelElems.Add(bEle)
                Next
            End If
            ' Names are de-duplicated and joined with "、", so picks named A, B, A show as "A、B".
            ' The tooltip repeats the text for long lists.
            Dim NameList = New List(Of String)
            For Each SelElem In SelElems
                If Not NameList.Contains(SelElem.Name) Then NameList.Add(SelElem.Name)
            Next
            Dim Str = ""
            For i = 0 To NameList.Count - 1
                If i = NameList.Count - 1 Then
                    Str += NameList(i)
                Else
                    Str += NameList(i) + "、"
                End If
            Next
            ZsForm.TextBox2.Text = Str
            ZsForm.ToolTip1.SetToolTip(ZsForm.TextBox2, ZsForm.TextBox2.Text)

        Else
            ' The transaction is opened and committed even when SelElems is empty; in that case
            ' nothing changes.
            Dim SetHighTran As New Transaction(doc, "SetQjHigh")
            SetHighTran.Start()
            If SelElems.Count <> 0 Then
                ' Only the first element's exact runtime type decides the branch, and every kept
                ' element is then treated like it.
                If SelElems(0).GetType = GetType(Wall) Then
                    For Each SelElem In SelElems
                        ' Elements deleted since picking are no longer valid and are skipped.
                        If Not SelElem.IsValidObject Then Continue For
                        SelElem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(High)
                    Next
                Else
                    ' For floors, the height is not set on the floor itself but on the roll-up
                    ' elements found around it.
                    Dim NewList = New List(Of Element)
                    For Each SelElem In SelElems
                        If Not SelElem.IsValidObject Then Continue For
                        Dim RbEnBy As CadLib.GraphicsBlock = Nothing
                        Graphics2DLib.Graphics2D.GetBoardGraphy(doc, doc.Application, SelElem, RbEnBy)
                        Dim box As BoundingBoxXYZ = SelElem.BoundingBox(doc.GetElement(SelElem.OwnerViewId))
                        ' The box is widened by 60 mm (≈0.197 ft) on both Y sides and raised by
                        ' 600 mm (≈1.969 ft) at the top, with X left unchanged.
                        box.Max = New XYZ(box.Max.X, box.Max.Y + 60 / 304.8, box.Max.Z + 600 / 304.8)
                        box.Min = New XYZ(box.Min.X, box.Min.Y - 60 / 304.8, box.Min.Z)
                        Dim pkColler As IList(Of Element) = RevitIntersectClass.GetElementByBox(doc, box)
                        For Each Ele As Element In pkColler
                            Dim sType As String = GetPropertyValue(Ele, "构件类型", doc)
                            Dim RbGirder As CadLib.GraphicsBlock = GeometryClass.ConstructGirder(doc, doc.Application, Ele, 0)
                            Dim ppptsy() As CadLib.UnionBlock = Nothing
                            Select Case sType
                                Case "楼地面起卷"
                                    ' A roll-up element is kept only when its girder outline
                                    ' overlaps the floor outline, that is, when OverlayClass
                                    ' returns a result other than Nothing.
                                    OverlayClass.GetOverGraphy(PubModule.CadObj, RbEnBy, RbGirder, ppptsy)
                                    If ppptsy IsNot Nothing Then
                                        NewList.Add(Ele)
                                    End If
                            End Select
                        Next
                    Next
                    If NewList.Count > 0 Then
                        ' An element that overlaps several selected floors is listed more than
                        ' once and simply receives the same height again.
                        For Each Ele In NewList
                            Ele.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(High)
                        Next
                    Else
                        MsgBox("请先布置楼地面起卷，才可设置高度", , "提示")
                    End If
                End If
            End If
            SetHighTran.Commit()
        End If

    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "qjset"
    End Function
End Class
