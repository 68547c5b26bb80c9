Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLibIxreVik
''' <summary>
''' Callers fill these fields before raising the external event, and Execute reads them inside a
''' valid Revit API context.
''' </summary>
Public Class HideCADs
    Implements IExternalEventHandler

    ''' <summary>
    ''' Used only in "SX" mode, where it is applied as the list window's location right after the
    ''' window is shown.
    ''' </summary>
    Public formpt As System.Drawing.Point
    Public size As System.Drawing.Size
    Public m_HideOrShow As Boolean = False '显隐标记，True为隐藏；False为显示
    ''' <summary>
    ''' Ids handed to RevitClass.HideElements or UnhideElements in "TZ" mode; "TC" mode also unhides
    ''' them when showing.
    ''' </summary>
    Public m_CadElem As New List(Of ElementId)
    ''' <summary>
    ''' Ids are resolved with Category.GetCategory and their categories are toggled in the active
    ''' view; "TC" mode reads only the first entry, so it needs at least one.
    ''' </summary>
    Public m_TcElem As New List(Of ElementId)
    Public m_TZorTC As String = "" '图元或图层
    Public elems As New List(Of Element)

    Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
        Dim uidoc As UIDocument = app.ActiveUIDocument
        Dim doc As Document = uidoc.Document

        ' Any mode other than "TZ", "TC" or "SX" does nothing.
        If m_TZorTC = "TZ" Then
            If m_HideOrShow = False Then
                Dim t As New Transaction(doc, "Elem Show or Hide")
                t.Start()
                Try

                    ' Showing unhides the elements first, then makes each listed category visible
                    ' again.
                    RevitClass.UnhideElements(doc, doc.ActiveView, m_CadElem)
                    For Each elemid As ElementId In m_TcElem
                        ' An exception here, such as a null category, ends the loop; the Catch
                        ' swallows it and the Finally still commits the categories already
                        ' changed.
                        Dim ctg As Category = Category.GetCategory(doc, elemid)
                        ctg.Visible(doc.ActiveView) = True
                    Next
                Catch ex As Exception

                Finally
                    ' Commit runs even after an error, so changes made before the failure are
                    ' kept.
                    t.Commit()
                End Try

            Else

                Dim t As New Transaction(doc, "Elem Show or Hide")

                t.Start()
                Try
                    RevitClass.HideElements(doc, doc.ActiveView, m_CadElem)
                    For Each elemid As ElementId In m_TcElem
                        Dim ctg As Category = Category.GetCategory(doc, elemid)
                        ctg.Visible(doc.ActiveView) = False
                    Next
                Catch ex As Exception

                Finally
                    t.Commit()
                End Try

            End If

        ElseIf m_TZorTC = "TC" Then

            Dim t As New Transaction(doc, "Elem Show or Hide")
            ' The transaction starts before the template prompt, so a template change and the
            ' visibility change commit or roll back together.
            t.Start()

            '先检查当前视图是否使用了样板
            If doc.ActiveView.ViewTemplateId.IntegerValue <> -1 Then
                ' A view template controls category visibility, so the user decides whether to
                ' drop it before the layer toggle.
                If MsgBox("当前视图样板：" & doc.GetElement(doc.ActiveView.ViewTemplateId).Name &
                       "，导致无法对图层显隐，是否修改视图样板？" & vbCrLf &
                       "点击【是】：视图样板修改为<无>，执行图层显隐；" & vbCrLf &
                       "点击【否】：不修改当前视图样板，不执行图层显隐；", vbYesNo, "提示") = MsgBoxResult.Yes Then
                    ' Id -1 means no template, which frees the view's own category visibility.
                    doc.ActiveView.ViewTemplateId = New ElementId(-1)
                Else
                    ' Nothing has been changed yet, so rolling back closes the open transaction
                    ' before leaving.
                    t.RollBack()
                    Exit Sub
                End If
            End If

            '执行图层显隐
            Dim ctg As Category = Category.GetCategory(doc, m_TcElem(0))
            If m_HideOrShow = False Then
                ' Showing also unhides m_CadElem, while hiding changes only the category.
                RevitClass.UnhideElements(doc, doc.ActiveView, m_CadElem)
                ctg.Visible(doc.ActiveView) = True
            Else
                ctg.Visible(doc.ActiveView) = False
            End If

            t.Commit()

        ElseIf m_TZorTC = "SX" Then

            ' The list window is opened modeless and initialised with the active document.
            Dim frm As New CADListForm
            frm.Init(app.ActiveUIDocument)
            ' Owning the list window by the Revit main window keeps it in front.
            frm.Show(New PeltaTia.WindowsHandler())
            frm.Location = formpt
            ' Placement is applied after Show, overriding where the window first opened.
            frm.Size = size
        End If


    End Sub
    Function GetName() As String Implements IExternalEventHandler.GetName
        ' Revit uses this label to identify the handler.
        Return "Dialog Event"
    End Function

End Class
