' Hosts a Revit dockable pane that shows calculated rebar results for one selected host element
' and lets its WPF view drive selection and deletion in the model. GetPickEleResult reads the
' current selection. It either focuses a single picked rebar in the view or builds a CalBase for a
' single valid host element and loads it. View events come back to this class: deletion requests
' are stored in GjResultDel and run through an ExternalEvent, which is where Revit allows document
' changes. Show requests set the Revit selection, and property requests resolve which element ids
' the view should query.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitGeometryLib

Imports RebarEngine
Imports RebarEngine.Command
Imports RebarEngine.Calculate

Imports RebarFunc

Imports RegexLib
Imports DevExpress.XtraEditors
Imports System.IO

Imports Func
Imports CadLib
Imports DataStructureLib
Imports BaseControlLib
Imports RebarUseControl
Imports System.Security.Cryptography
Public Class GJResultDlg
    Implements IDockablePaneProvider
    Public Gj_Eeve As ExternalEvent
    Public GjDel As New GjResultDel
    Public dialog As New NewGJResultDlgWpf
    Public Shared UIdoc As UIDocument = Nothing
    Private Shared mGJResultDlg As GJResultDlg
    ''' <summary>
    ''' GjDel is replaced before the event is created, so the event is bound to the same instance
    ''' that RaiseGjResultDel later fills. Both must exist before the view can raise DeleteObj.
    ''' </summary>
    Public Sub SetupDockablePane(ByVal data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane
        GjDel = New GjResultDel
        Gj_Eeve = ExternalEvent.Create(GjDel)
        data.FrameworkElement = dialog
        data.InitialState = New DockablePaneState
        AddHandler dialog.DeleteObj, AddressOf RaiseGjResultDel
        AddHandler dialog.ShowRebar, AddressOf RaiseShowRebar
        AddHandler dialog.GetPropertyValue, AddressOf RaiseGetPropertyValue
    End Sub

    ''' <summary>
    ''' Does nothing until GetPickEleResult has stored an instance in mGJResultDlg.
    ''' </summary>
    Public Shared Sub ClearData()
        If GJResultDlg.mGJResultDlg Is Nothing Then
            Return
        End If
        GJResultDlg.mGJResultDlg.dialog.mCalBase = Nothing
        GJResultDlg.mGJResultDlg.dialog.grid.ItemsSource = Nothing
    End Sub
    Public Shared Sub GetPickEleResult(app As UIApplication, ByVal dialog1 As GJResultDlg)
        GJResultDlg.mGJResultDlg = dialog1
        Dim id As DockablePaneId = New DockablePaneId(New Guid("{562576D1-EC7C-4F5C-BDF2-B0E056E57160}"))
        Dim pane As DockablePane = app.GetDockablePane(id) 'getnewdock
        ' A missing or hidden pane drops the view's data instead of loading new results into it.
        If pane Is Nothing OrElse Not pane.IsShown() OrElse dialog1 Is Nothing Then
            If dialog1 IsNot Nothing Then
                dialog1.dialog.mCalBase = Nothing
                dialog1.dialog.grid.ItemsSource = Nothing
            End If
            Return
        End If
        Dim selectedElements As List(Of ElementId) = app.ActiveUIDocument.Selection.GetElementIds().ToList()
        If selectedElements.Count = 0 Then Return
        UIdoc = app.ActiveUIDocument
        '获取当前选择的Element
        Dim ListHostElems As New List(Of Element)
        Dim ListRebarIds As New List(Of Integer)
        ' Rebars are kept only as integer ids. Other elements are kept only if BoolIsEffectiveType
        ' accepts them, and ids that no longer resolve are skipped.
        For Each elemId As ElementId In selectedElements
            Dim elem As Element = RebarFunc.PubModule.m_doc.GetElement(elemId)
            If elem Is Nothing Then Continue For
            If TypeOf elem Is Rebar Then
                ListRebarIds.Add(elem.Id.IntegerValue)
            Else
                If GraphyTransFormClass.BoolIsEffectiveType(elem) = False Then Continue For
                ListHostElems.Add(elem)
            End If
        Next

        ' A single picked rebar that the view can focus ends the call without reloading the host.
        If ListRebarIds.Count = 1 AndAlso dialog1.dialog.FocusedRebarId(ListRebarIds(0)) = True Then
            Return
        End If

        '在此只处理1个构件的情况
        If ListHostElems.Count <> 1 Then Return
        Dim hostElement As Element = ListHostElems(0)
        ' Picking the host that is already loaded returns before a new CalBase is built.
        If dialog1.dialog.mCalBase IsNot Nothing AndAlso dialog1.dialog.mCalBase.Id = hostElement.Id.IntegerValue Then Return
        Dim mCalBase As CalBase = RebarEngine.PubModule.CalDoc.CreateCalBase2(hostElement.Id.IntegerValue)
        If mCalBase Is Nothing Then Return
        dialog1.dialog.InitWPFDrawing()
        Try
            ' This repeats the check against the CalBase's own Id, and a negative TypeId leaves
            ' the view as it is.
            If dialog1.dialog.mCalBase IsNot Nothing AndAlso dialog1.dialog.mCalBase.Id = mCalBase.Id Then Return
            If mCalBase.TypeId < 0 Then Return
            dialog1.dialog.customPara = New CustomPrjParamBase
            dialog1.dialog.LoadData(mCalBase, RebarFunc.PubModule.m_doc.PathName)

        Catch ex As Exception
            ' If loading fails, the view is cleared so a partly loaded result is not kept, and the
            ' message is then shown.
            dialog1.dialog.mCalBase = Nothing
            dialog1.dialog.grid.ItemsSource = Nothing
            TaskDialog.Show("GJResult", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Execute reads whatever list is stored when Revit later runs the handler, not at the moment
    ''' Raise is called.
    ''' </summary>
    Public Sub RaiseGjResultDel(ByVal list As List(Of String))
        GjDel.list = list
        Gj_Eeve.Raise()

    End Sub
    ''' <summary>
    ''' An isAdd of 1 clears the selection by selecting id -1. Otherwise a string such as
    ''' "12,,ab,34" selects elements 12 and 34 if they exist, skipping empty and non-numeric parts.
    ''' </summary>
    Public Sub RaiseShowRebar(ByVal isAdd As Integer, ByVal rebarIdStr As String)
        If isAdd = 1 Then
            RevitLib.RevitVersionClass.SetSelectElemId(UIdoc, New ElementId(-1))
        Else
            Dim rebarIdList As List(Of String) = rebarIdStr.Split(","c).ToList()
            Dim selIds As New List(Of ElementId)
            For i = 0 To rebarIdList.Count - 1
                If rebarIdList(i) Is Nothing OrElse rebarIdList(i) = "" Then Continue For
                If Not IsNumeric(rebarIdList(i)) Then Continue For
                Dim curRebar As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(rebarIdList(i))))
                If curRebar Is Nothing Then Continue For
                selIds.Add(curRebar.Id)
            Next
            RevitLib.RevitVersionClass.SetSelectElemIds(UIdoc, selIds)
        End If
    End Sub


    ''' <summary>
    ''' For a Fabric type with the list "5;7,9" and hostId "7", listEle gets 5, 7 and 9, and fidStr
    ''' becomes "'5','7','9'". With hostId "8", listEle gets 5, 7, 9 and 8, and fidStr falls back to
    ''' "'8'".
    ''' </summary>
    Public Sub RaiseGetPropertyValue(ByVal hostId As String, ByVal typename As String, ByRef listEle As List(Of Integer), ByRef fidStr As String)
        Dim hostEle As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(hostId)))
        fidStr = ""
        If typename.Contains("Fabric") = True Then
            Dim fids As String = RevitLib.RevitDBOClass.GetPropertyValue(hostEle, "钢筋网片图号列表", RebarFunc.PubModule.m_doc)
            Dim spliArray() As Char = {","c, ";"c}
            If Not String.IsNullOrWhiteSpace(fids) Then
                Dim sameBool As Boolean = False
                Dim tempFid As String = ""
                For Each fidT In fids.Split(spliArray).ToList
                    If String.IsNullOrWhiteSpace(fidT) OrElse Not IsNumeric(fidT) Then Continue For
                    If sameBool = False AndAlso hostId.Equals(fidT) = True Then
                        sameBool = True
                    End If
                    tempFid &= "'" & fidT & "',"
                    listEle.Add(CInt(fidT))
                Next
                If sameBool = True Then fidStr = tempFid
            End If
        End If
        If String.IsNullOrWhiteSpace(fidStr) Then
            listEle.Add(CInt(hostId))
            fidStr = "'" & hostId & "'"
        End If
        ' Removes the comma left after the last quoted id in the built list.
        fidStr = fidStr.TrimEnd(","c)
    End Sub
End Class
Public Class GjResultDel
    Implements IExternalEventHandler
    Public list As New List(Of String)
    ''' <summary>
    ''' Deletes each listed id that is a Rebar, using its own start and commit on the reused
    ''' transaction. Ids that are missing or are not rebars are skipped.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim curElem As Element
        Dim tranSdelete1 As Transaction = New Transaction(RebarFunc.PubModule.m_doc)
        For Each S As String In list
            curElem = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(S)))
            If curElem Is Nothing Then Continue For
            If Not TypeOf curElem Is Rebar Then Continue For
            tranSdelete1.Start("检验删除")
            RebarFunc.PubModule.m_doc.Delete(New ElementId(CInt(S)))
            tranSdelete1.Commit()
        Next
    End Sub
    ''' <summary>
    ''' The name Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "GjDeleteCADID"
    End Function

End Class
