' Dockable WPF pane that hosts a WinForms result form inside WindowsFormsHost1. GetPickEleResult
' reads the current Revit selection and splits it into rebar ids and other elements that pass
' BoolIsEffectiveType. It then focuses a single rebar, shows a multi-element notice, or loads one
' element into the form. Loading an element runs rebar extraction first and then calls init, which
' builds a fresh form. The fields isFirstOpen, isMoreOne and InsElm remember what the pane
' currently shows, so repeated calls with an unchanged selection return early.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports RebarLib.CommandInitialize
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RebarFunc
Imports System.Windows.Forms

Imports RebarLib.RevitElementEx
Imports CxGeometryLib
Imports RevitLib.ExtractRevitGeometry
Imports RebarEngine
Imports RevitLib

Public Class Revit_Rebar_Result_Wpf
    Inherits System.Windows.Controls.UserControl
    Implements Autodesk.Revit.UI.IDockablePaneProvider


    Public doc As Document = Nothing
    Public uidoc As UIDocument = Nothing
    Public InsElm As Element = Nothing
    Public application As UIControlledApplication = Nothing
    Public isFirstOpen As Boolean = True
    Public isMoreOne As Boolean = False

    Public dialog As New Revit_Rebar_ResultForm

    ''' <summary>
    ''' Revit calls this when the pane is registered; the pane's content is this control, docked at
    ''' the top at first.
    ''' </summary>
    Public Sub SetupDockablePane(data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane
        data.FrameworkElement = CType(Me, System.Windows.FrameworkElement)

        data.InitialState = New DockablePaneState
        data.InitialState.DockPosition = DockPosition.Top
    End Sub

    ''' <summary>
    ''' 采集选择的元素
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="doc"></param>
    Public Shared Sub GetPickEleResult(app As UIApplication, doc As Document, ByVal dialog1 As RebarLib.Revit_Rebar_Result_Wpf)

        Dim paneId = New DockablePaneId(New Guid("{A03B928F-4395-40DC-AF48-62A39662D98D}"))
        Dim paneCurve As DockablePane = app.GetDockablePane(paneId)

        ' This branch runs when the pane is missing or hidden, or when no dialog is passed. The
        ' selection is ignored here, and the form is only reset to empty when the flags require
        ' it.
        If CType(paneCurve IsNot Nothing AndAlso paneCurve.IsShown(), Boolean) = False OrElse dialog1 Is Nothing Then
            If dialog1 Is Nothing Then Return
            If dialog1.isFirstOpen Then
                dialog1.isFirstOpen = False
                dialog1.InsElm = Nothing
                dialog1.init(app, doc, Nothing)
            End If
            If dialog1.isMoreOne Then
                dialog1.isMoreOne = False
                dialog1.InsElm = Nothing
                dialog1.init(app, doc, Nothing)
            End If


            ' Clears a loaded element while the pane is hidden, so the next selection after
            ' reopening rebuilds the form.
            If CType((paneCurve IsNot Nothing AndAlso paneCurve.IsShown() = False) AndAlso dialog1.InsElm IsNot Nothing, Boolean) Then
                dialog1.InsElm = Nothing
                dialog1.init(app, doc, Nothing)
            End If

            Return
        End If

        '检测当前选中的图元数量
        Dim lst = app.ActiveUIDocument.Selection.GetElementIds.ToList
        If lst.Count = 0 Then

            Return
        End If

        '当前选择的数量
        Dim lst1 = app.ActiveUIDocument.Selection.GetElementIds.ToList


        Dim ListI = New List(Of Element)
        Dim ListInt = New List(Of Integer)
        For Each objectid1 As ElementId In lst1
            ' Elements are resolved through RebarFunc.PubModule.m_doc rather than the doc
            ' argument.
            Dim m_curEle As Element = RebarFunc.PubModule.m_doc.GetElement(objectid1)

            If m_curEle Is Nothing Then
                Continue For
            End If
            ' Rebar ids are collected separately and never reach ListI.
            If TypeOf (m_curEle) Is Autodesk.Revit.DB.Structure.Rebar Then
                ListInt.Add(m_curEle.Id.IntegerValue)
                Continue For
            End If


            If RebarFunc.GraphyTransFormClass.BoolIsEffectiveType(m_curEle) = False Then

                Continue For
            End If
            ListI.Add(m_curEle)

        Next

        ' With exactly one rebar selected, the form is asked to focus it; if that returns False,
        ' processing continues with the other elements.
        If ListInt.Count = 1 Then

            '勾选当前选择
            If dialog1.dialog.FocusedRebarId(ListInt(0)) Then

                Return
            End If
        End If


        ' With several effective elements, the notice is shown once; isMoreOne suppresses repeats
        ' until a single element is loaded or a reset clears it.
        If ListI.Count > 1 Then

            If dialog1.isMoreOne Then
                Return
            End If
            dialog1.isMoreOne = True

            dialog1.InsElm = Nothing
            dialog1.init(app, doc, Nothing, "选择的图元是多图元")

            Return


        End If
        If ListI.Count = 0 Then

            Return
        End If

        Dim iDsb As Element = ListI(0)

        Try
            ' Reselecting the element that is already loaded skips the costly rebuild.
            If dialog1.InsElm IsNot Nothing Then
                If dialog1.InsElm.Id = iDsb.Id Then
                    Return
                End If

            End If

            ' InsElm is set before extraction, so it stays recorded even if extraction throws.
            dialog1.isMoreOne = False
            dialog1.InsElm = iDsb

            Dim ForcConVerrify As MenberVerfy = New MenberVerfy(doc)
            ForcConVerrify.eles = {iDsb}
            ForcConVerrify.doc = doc
            ForcConVerrify.app = app.Application
            ForcConVerrify.RebarDetailsOfRevitExtraction()
            ' Elements with a negative type id return without init, so the previous form stays
            ' visible.
            If iDsb.GetTypeId.IntegerValue < 0 Then
                Return
            End If
            If dialog1.init(app, doc, iDsb) = False Then
                Return
            End If


        Catch ex As Exception
            dialog1.InsElm = iDsb
            If dialog1.init(app, doc, iDsb) = False Then
                Return
            End If
        End Try



    End Sub


    Function init(app As UIApplication, doc As Document, insEle As Element, Optional textValue As String = "") As Boolean

        ' The old form is disposed only after the new one replaces it as the host's child.
        Dim oldDialog As Revit_Rebar_ResultForm = dialog
        dialog = New Revit_Rebar_ResultForm
        If textValue.Length > 0 Then
            dialog.CurEleLabel.Text = textValue
        End If

        dialog.PromoteText.Visible = False
        dialog.host = insEle
        If insEle Is Nothing Then
            dialog.ToolStrip1.Enabled = False
        Else
            dialog.ToolStrip1.Enabled = True
        End If

        dialog.m_doc = app.ActiveUIDocument.Document
        dialog.m_app = app.Application
        dialog.UIdoc = app.ActiveUIDocument
        ' A non-top-level, borderless form is required to embed it as a child control.
        dialog.TopLevel = False

        dialog.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None

        WindowsFormsHost1.Child = dialog
        If oldDialog IsNot Nothing Then oldDialog.Dispose()
        Return True
    End Function

End Class
