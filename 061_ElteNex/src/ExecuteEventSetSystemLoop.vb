' Writes the key/value pairs of SystemLoopDic onto each element in UpdataElemList that already
' carries a non-blank specialty system id, all inside one transaction. It then reports how many
' elements were written. The caller fills UpdataElemList and SystemLoopDic before raising the
' event. The private helpers gather an element together with everything reachable from it through
' connectors in the given categories.
Imports System.Reflection.Emit
Imports System.Windows.Documents
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports AZCommInit
Imports PeltaTia
Imports RaldaZa.Az3D.Base

Public Class ExecuteEventSetSystemLoop
    Implements IExternalEventHandler
    Public Property CrruFrm As SpecialtySystemSetFrm
    Public Property SystemId As String = ""
    Public Property SystemLoopDic As New Dictionary(Of String, String)
    Public Property UpdataElemList As New List(Of Element)
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc = app.ActiveUIDocument.Document
        Dim uIDoc = app.ActiveUIDocument
        ' An empty element list exits silently, with no transaction and no message.
        If UpdataElemList.Count = 0 Then Exit Sub
        Dim iCount = 0
        Dim sysStatus As TransactionStatus
        Using trans As New Transaction(doc, "系统回路线")
            trans.Start()
            Dim pro() = {"系统名称", SpecialtySystemName, ConduitSystemName, "参照楼层", "系统类型", ConnectSystemGroupName, PreReserveDiam, BaseLevelOffsetProp}
            ' The same copy of SystemLoopDic is passed to SetCoverPropertyValue for every element.
            Dim exp As New Dictionary(Of String, String)
            For Each pair In SystemLoopDic
                exp.Add(pair.Key, pair.Value)
            Next
            Dim revitSysId = ""
            For Each elem In UpdataElemList
                revitSysId = CommInit.PropertyOperate.GetPropertyValue(elem, SpecialtySystemId)
                ' Elements without a system id are skipped and not counted: with 5 elements of
                ' which 2 have a blank id, the message reports 3.
                If String.IsNullOrWhiteSpace(revitSysId) Then Continue For
                CommInit.PropertyOperate.SetCoverPropertyValue(elem, exp)
                iCount += 1
            Next
            sysStatus = trans.Commit()
        End Using
        If sysStatus = TransactionStatus.Committed Then
            MessageBox.Show($"成功对{iCount}个构件进行系统回路设置")
        Else
            MessageBox.Show("电系统回路设置失败/或您没有进行任何系统回路线的设置，没有可设置的对象")
        End If

    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "系统线属性回写"
    End Function

    ''' <summary>
    ''' The starting element is placed in the list first, and the recursive walk appends to that
    ''' same list. Distinct then removes any element that was added more than once.
    ''' </summary>
    Private Function LoopConnectorElements(doc As Document, elem As Element, cateList As List(Of BuiltInCategory)) As List(Of Element)
        Dim list As New List(Of Element)
        list.Add(elem)
        ConnectorBoundingBoxElements(list, doc, elem, cateList, elem)
        list = list.Distinct.ToList
        Return list
    End Function
    ''' <summary>
    ''' Neighbours are found through connectors filtered by cateList. Only those whose id is not yet
    ''' in the list are kept. Because that set is fixed before recursing, an element added deeper in
    ''' the walk can be added again here, which is why the caller applies Distinct.
    ''' </summary>
    Private Sub ConnectorBoundingBoxElements(ByRef list As List(Of Element), doc As Document, elem As Element, cateList As List(Of BuiltInCategory), oElem As Element)
        Dim tmpList As New List(Of Element)
        Dim rst = PipeElemCommonClass.ConnectorWhereCategoryList(elem, cateList)
        For Each i In rst
            If list.Any(Function(u) u.Id.IntegerValue = i.Id.IntegerValue) Then
            Else
                tmpList.Add(i)
            End If
        Next
        If tmpList.Count > 0 Then
            For Each i In tmpList
                ' oElem is the element the walk came from, so stepping back to it is skipped. Each
                ' recursive call passes the current element as the next oElem.
                If i.Id.IntegerValue = oElem.Id.IntegerValue Then
                Else
                    list.Add(i)
                    ConnectorBoundingBoxElements(list, doc, i, cateList, elem)
                End If
            Next
        End If
    End Sub
End Class
