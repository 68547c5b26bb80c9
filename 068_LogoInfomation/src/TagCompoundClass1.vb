' Tags elements picked in a 3D view together with their rebar. It sets the shared document field,
' hides the view's rebar while the user picks elements from eight categories, then shows that
' rebar again. The picked ids feed GetRebarData and CreateIntag, and the view is centred on the
' first picked element. One Transaction object is started and committed three times in turn, once
' for each visibility change.
Imports System
Imports System.Collections.Generic
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports LockClass
Imports Microsoft.VisualBasic
Imports RevitDevHelper
Imports RevitExtension
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)>
Public Class TagCompoundClass1
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument     ' 当前文档
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document    ' 项目文程
        ' Sets the shared document field so that helpers reading FuncIxreVik.PubModule.doc see this
        ' document.
        FuncIxreVik.PubModule.doc = doc
        '转到三维
        If TryCast(uiDoc.ActiveView, View3D) Is Nothing Then
            MsgBox("请先转到三维视图", MsgBoxStyle.OkOnly, "提示")
            Return Result.Failed
        End If

        '收集所有的钢筋
        Dim rebarList As List(Of ElementId) = New FilteredElementCollector(doc, DirectCast(doc, Document).ActiveView.Id).OfClass(GetType(Rebar)).ToElementIds().ToList()
        Dim tran As Transaction = New Transaction(doc, "hideRebar")
        Try
            tran.Start()
            doc.ActiveView.HideElements(rebarList)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try

        '选构件
        Dim rebarCategoryList As List(Of Integer) = New List(Of Integer)
        rebarCategoryList.Add(BuiltInCategory.OST_StructuralFraming.GetHashCode())
        rebarCategoryList.Add(BuiltInCategory.OST_StructuralColumns.GetHashCode())
        rebarCategoryList.Add(BuiltInCategory.OST_StructuralFoundation.GetHashCode())
        rebarCategoryList.Add(BuiltInCategory.OST_Walls.GetHashCode())
        rebarCategoryList.Add(BuiltInCategory.OST_Floors.GetHashCode())
        rebarCategoryList.Add(BuiltInCategory.OST_StructConnections.GetHashCode())
        rebarCategoryList.Add(BuiltInCategory.OST_GenericModel.GetHashCode())
        rebarCategoryList.Add(BuiltInCategory.OST_StructuralFramingSystem.GetHashCode())

        ' SelectEleType receives the category ids and serves as the selection filter for
        ' PickObjects.
        Dim slt As New SelectEleType
        slt.CategoryIdList = rebarCategoryList
        Dim refList As List(Of Reference) = New List(Of Reference)
        Try
            ' Cancelling the pick throws; the exception is swallowed so refList stays empty, and
            ' the rebar is still shown again below.
            refList = uiDoc.Selection.PickObjects(ObjectType.Element, slt, "选构件")
        Catch ex1 As Exception
        End Try


        '显示钢筋
        Try
            tran.Start()

            doc.ActiveView.UnhideElements(rebarList)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try
        ' When nothing was picked, a prompt appears and the command ends as Failed, after the
        ' rebar is visible again.
        If refList.Count = 0 OrElse refList Is Nothing Then
            MsgBox("请需要选择标注的构件", MsgBoxStyle.OkOnly, "提示")
            Return Result.Failed
        End If
        Dim eleIds As List(Of ElementId) = New List(Of ElementId)
        Dim el As Element = doc.GetElement(refList(0))
        Dim eleList As List(Of Element) = New List(Of Element)
        For Each refItem As Reference In refList
            eleIds.Add(refItem.ElementId)
            eleList.Add(doc.GetElement(refItem.ElementId))
        Next

        '隐藏目标钢筋
        Dim allrebarList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).ToElements()
        Dim hidden As New List(Of ElementId)
        For Each ab As Element In allrebarList
            Dim rebarItem As Rebar = ab
            Dim eleid As ElementId = rebarItem.GetHostId
            If eleIds.Contains(eleid) Then
                hidden.Add(rebarItem.Id)
            End If
        Next
        Try
            tran.Start()
            doc.ActiveView.UnhideElements(hidden)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try

        PublicClass.GetRebarData(eleList, PublicClass.ThreeDViewData)
        PublicClass.CreateIntag(commandData.Application.ActiveUIDocument.Document, uiDoc, eleIds, False, "", 0)
        ' The view is centred on the first picked element, with 5 passed through to CenterInView1.
        RebarTable.CenterInView1(commandData.Application.ActiveUIDocument, el, 5)

        Return Result.Succeeded
    End Function
End Class
