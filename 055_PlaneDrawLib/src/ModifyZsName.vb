' Revit external-event handler: the caller fills the public fields, then raises the event, and
' Execute acts on them according to isModify. Mode 2 only selects the listid elements in a 3D
' view. Any other mode runs one transaction: mode 0 writes listName values to each element's
' "类型标记" parameter, while other modes write ele_NewInfo values to "备注". Every non-2 mode then
' fills blank "类型标记" values from the four NameClass lists.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Imports RevitLibIxreVik
Imports System.Drawing
Public Class ModifyZsName
    Implements IExternalEventHandler
    Public modifyEle As List(Of Element)
    Public listName As Dictionary(Of Element, String)
    Public doc As Document
    Public isModify As Integer = 0
    Public ele_NewInfo As Dictionary(Of Element, String)
    Public ele_GjNewInfo As Dictionary(Of String, String)
    Public colZsInfo As New List(Of PlotSettingFrm.NameClass)
    Public wallZsInfo As New List(Of PlotSettingFrm.NameClass)
    Public ArcZsInfo As New List(Of PlotSettingFrm.NameClass)
    Public FounInfo As New List(Of PlotSettingFrm.NameClass)
    Public isBeamSim As Integer
    Public listid As List(Of ElementId)
    Public uidoc As UIDocument
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' Mode 2 changes only the view and selection, so it returns before any transaction is
        ' opened.
        If isModify = 2 Then
            If RebarFunc.PubModule.m_doc.ActiveView.ViewType = ViewType.ThreeD Then
                RevitVersionClass.SetSelectElemIds(uidoc, listid)
                Return
            Else
                ' The active view is not 3D, so a 3D view is created and activated first, letting
                ' the selection show in it.
                Dim view3D = RevitClass.Create3DView(doc, "出图三维视图")
                uidoc.ActiveView = view3D
                RevitVersionClass.SetSelectElemIds(uidoc, listid)
                Return
            End If
        End If
        ' All parameter writes below are committed together at the end; if one throws before
        ' Commit, nothing is committed.
        Using tran As New Transaction(doc, "whether")
        tran.Start()
        If isModify = 0 Then
            For Each ele In listName.Keys
                ' Taking index 0 requires each element to have at least one parameter with this
                ' name.
                ele.GetParameters("类型标记")(0).Set(listName(ele))
            Next
        Else
            ' ele_NewInfo must be set whenever isModify is neither 0 nor 2.
            If ele_NewInfo.Count > 0 Then
                For Each ele In ele_NewInfo.Keys
                    RevitDBOClass.SetPropertyValue(ele, "备注", ele_NewInfo(ele), doc)
                    Dim styleName = ele_NewInfo(ele)
                    Dim strList = styleName.Split(","c).ToList
                    Dim r As System.Drawing.Color = System.Drawing.Color.FromArgb(CInt(strList(0)))
                Next
            End If
        End If
        ' Only blank marks are filled. A mark of "KZ1" is kept, while an empty one takes
        ' NotesName, so values written in mode 0 above are not overwritten.
        For Each name In colZsInfo
            Dim ele = doc.GetElement(name.Id)
            Dim first = ele.GetParameters("类型标记")(0).AsString()
            If first <> "" Then Continue For
            ele.GetParameters("类型标记")(0).Set(name.NotesName)
        Next

        For Each name In FounInfo
            Dim ele = doc.GetElement(name.Id)
            Dim first = ele.GetParameters("类型标记")(0).AsString()
            If first <> "" Then Continue For
            ele.GetParameters("类型标记")(0).Set(name.NotesName)
        Next
        For Each name In wallZsInfo
            Dim ele = doc.GetElement(name.Id)
            Dim first = ele.GetParameters("类型标记")(0).AsString()
            If first <> "" Then Continue For
            ele.GetParameters("类型标记")(0).Set(name.NotesName)
        Next
        For Each name In ArcZsInfo
            Dim gj = doc.GetElement(name.Id)
            Dim first = gj.GetParameters("类型标记")(0).AsString()
            If first <> "" Then Continue For
            gj.GetParameters("类型标记")(0).Set(name.NotesName)
        Next
        tran.Commit()
        End Using
    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "name"
    End Function
End Class
